' Renders the Senate Bills Introduced report page around a grid. Every load fills the header
' labels from Webreports and app settings, but the default sort is applied only on the first
' request. Row commands turn a row index into a measure key, ask Webreports for the matching file
' name and redirect to it. The other handlers export the grid or swap the stylesheet.
Imports System.Web.Configuration

Partial Class RptIntroSB
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' Sorting only when not a postback gives a default order of type, then number;
            ' repeating it on postbacks would override any sort the user picked.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim wrGetDate As New Webreports
        lblDateTime.Text = wrGetDate.DateTime

        'session title
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")

        'report title
        ReportTitle.Text = "Senate Bills Introduced"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        'pdf link in grid
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' CommandArgument holds the clicked row's index, which selects that row's data key.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim wr As New Webreports
            ' The key is passed to SetFilename first, and the file name is then read from the same
            ' instance.
            wr.SetFilename(measureKey)
            Dim filename = wr.PdfFileName
            ' The URL is the WebsiteLink, SessionLink and BillsLink settings joined with the file
            ' name, with no separators added between them.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & filename)
        End If

        'HTML link in grid
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim wr As New Webreports
            wr.SetFilename(measureKey)
            Dim filename = wr.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & filename)
        End If


    End Sub

    Protected Sub ExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        'export to *.xls
        GridViewExportUtil.Export("IntroSB.xls", Me.ReportGridView)
    End Sub
    Protected Sub ExportButtonCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        'export to *.csv
        GridViewExportUtil.ExportCsv("IntroSB.csv", Me.ReportGridView)
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            ' Values other than "Show" or "Hide" leave the current stylesheet unchanged.
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub


End Class
