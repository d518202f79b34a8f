' Serves a page that lists acts in a grid. It stamps the page with the time from Webreports and
' the session title from configuration, turns row link commands into redirects to a bill file,
' exports the grid as Excel or CSV, and swaps the stylesheet to show or hide descriptions. Each
' link command maps the clicked row to its data key, passes that number to Webreports.SetFilename,
' then reads the PDF or HTML name from the same instance.
Imports System.Web.UI.WebControls.Expressions
Imports System.Web.Configuration
Imports System.Data.SqlClient
Imports System.Security.Principal
Imports System.Security.Permissions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class acts
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim wr As New Webreports
        lblDateTime.Text = wr.DateTime

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")

        ReportTitle.Text = "List of Acts"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, _
                                    ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) _
            Handles ReportGridview.RowCommand

        ' CommandArgument holds the row index, which selects the DataKeys entry whose value is the
        ' file number; a non-numeric argument or key makes Convert.ToInt32 throw.
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim pdfname As String

            Dim filenumber As Integer = Convert.ToInt32(ReportGridview.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim wr As New Webreports
            wr.SetFilename(filenumber)
            pdfname = wr.PdfFileName

            ' The URL is three settings and the name joined with nothing between them, so any
            ' slashes must come from the settings themselves. Redirect ends the response here, so
            ' the htmlLink check below is not reached for this command.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & pdfname)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim filename As String

            Dim filenumber As Integer = Convert.ToInt32(ReportGridview.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim wr As New Webreports
            wr.SetFilename(filenumber)
            filename = wr.HtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & filename)

        End If


    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("Acts.xls", ReportGridview)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("Acts.csv", ReportGridview)
    End Sub

    ''' <summary>
    ''' Values other than Show or Hide leave the current stylesheet in place.
    ''' </summary>
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If

    End Sub
End Class
