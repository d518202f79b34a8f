' Shows a sorted grid of bills for the Governor's intent-to-veto report, turns a row's PDF or HTML
' command into a redirect to that bill's file, exports the grid to Excel or CSV, and swaps the
' page stylesheet. The file name comes from a Webreports object that is given the bill id from the
' grid's data keys before it is asked for the name. The redirect URL joins three appSettings
' values and the file name, so those settings must carry their own separators.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports Reporting


Partial Class intenttoveto
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then
            ' Sorting only on the first request sets the starting order by type then number, and
            ' later postbacks keep whatever sort the user chose.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If
        Dim Report As New Webreports
        lblDateTime.Text = Report.DateTime()
        SessionTitle.Text = WebConfigurationManager.AppSettings.Item("SessionTitle")
        ReportTitle.Text = "Governor's Intent to Veto"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        'convert the row index stored in the CommandArgument 
        'property to an Integer.
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim pdffilename As String
            ' CommandArgument holds the row index on the grid's current page, and a non-numeric
            ' value makes Convert.ToInt32 throw.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim bill_id As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            ' The bill id must be set here before PdfFileName is read.
            report.SetFilename(bill_id)
            pdffilename = report.PdfFileName
            ' Response.Redirect ends the request, so the htmlLink check below is not reached after
            ' a PDF redirect.
            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") & WebConfigurationManager.AppSettings.Item("SessionLink") & WebConfigurationManager.AppSettings.Item("BillsLink") & pdffilename)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim htmlfilename As String
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim bill_id As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            report.SetFilename(bill_id)
            htmlfilename = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") & WebConfigurationManager.AppSettings.Item("SessionLink") & WebConfigurationManager.AppSettings.Item("BillsLink") & htmlfilename)
        End If

    End Sub

    'To export to Excel
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("VetoIntent.xls", Me.ReportGridView)
    End Sub

    'To export to CSV
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("vetoIntent.csv", Me.ReportGridView)
    End Sub

    'To change style sheet
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        ' Any value other than Show or Hide leaves the stylesheet unchanged.
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub

End Class
