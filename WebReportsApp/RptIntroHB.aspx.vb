' Shows a sortable grid of House bills introduced and turns its row commands into redirects to a
' bill's PDF or HTML file. Page_Load sets the initial sort once and refreshes the labels on every
' request. RowCommand maps the clicked row to its data key, gets a file name from a Webreports
' instance, and builds the link from three app settings.
Imports WebShared
Imports System.Web.Configuration
Imports System.Web.UI.WebControls

Partial Public Class RptIntroHB
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The sort expression names two fields, so rows are ordered by type and then by number
        ' within each type.
        If Not Page.IsPostBack Then
            ' To support persisting sorted column and order through viewstate, init GridView Sort:
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        ' Display current time
        Dim report As New Webreports
        ' This runs on postbacks as well, so the timestamp is renewed on each request.
        lblDateTime.Text = report.DateTime()

        ' Display current session
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")

        'Report title
        ReportTitle.Text = "House Bills Introduced"
    End Sub

    Protected Sub ReportGridView_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        If e.CommandName.CompareTo("pdfLink") = 0 Then

            Dim index As Integer
            Dim id As Integer
            ' CommandArgument holds the row's position among the displayed rows and is used only
            ' to index DataKeys; a non-numeric value makes Convert.ToInt32 throw.
            index = Convert.ToInt32(e.CommandArgument)

            ' Retrieve the row index stored in the 
            ' CommandArgument property.
            id = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            ' PdfFileName is read only after SetFilename has been given this id.
            report.SetFilename(id)
            Dim pdfname As String
            pdfname = report.PdfFileName
            ' The parts are joined with no separators, so any slashes must already be in the
            ' settings: "a/" + "b/" + "c/" + "x.pdf" gives "a/b/c/x.pdf". A one-argument Redirect
            ' ends the response, so the htmlLink check below is not reached.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + pdfname)
        End If
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim index As Integer
            Dim id As Integer
            index = Convert.ToInt32(e.CommandArgument)
            id = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            report.SetFilename(id)
            Dim htmlname As String
            htmlname = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + htmlname)
        End If
    End Sub
    Protected Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("IntroHB.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(sender As Object, e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("IntroHB.csv", ReportGridView)
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' Any value other than "Show" or "Hide" leaves the current stylesheet in place.
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub


End Class
