' Serves the vetoed-measures page. It sets the time stamp and titles, opens a row's PDF or HTML
' file by redirect, exports the grid to Excel or CSV and switches the stylesheet. The first
' request sorts the grid by type then number, and later postbacks keep whatever sort the grid
' carries in its state. Link commands turn the clicked row's data key into a file number, hand it
' to Webreports.SetFilename, and read the file name back from that instance before redirecting.
Imports System.Web.UI.WebControls.Expressions
Imports System.Web.Configuration
Imports System.Data.SqlClient

Imports System.Security.Principal
Imports System.Security.Permissions

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class veto
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sorting only on the first request sets the default order once, so a sort changed on a
        ' later postback is not reset.
        If Not Page.IsPostBack Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim wr As New Webreports
        lblDateTime.Text = wr.DateTime

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "List of Vetoed Measures"
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, _
                                    ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) _
            Handles ReportGridView.RowCommand

        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim pdfname As String
            Dim filenumber As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim wr As New Webreports
            wr.SetFilename(filenumber)
            pdfname = wr.PdfFileName
            ' Redirect stops processing of the page, so only one of the two commands runs per
            ' click; the settings and file name are concatenated with no separator added.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & pdfname)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim filename As String
            Dim filenumber As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim wr As New Webreports
            wr.SetFilename(filenumber)
            filename = wr.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & filename)

        End If
    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("Veto.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("Veto.csv", ReportGridView)
    End Sub

    ''' <summary>
    ''' Any value other than Show or Hide keeps the stylesheet already set.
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
