' Backs a report page that lists Senate resolutions in a grid and links each row to its PDF or
' HTML file. Page_Load fills the titles and applies the first sort. A row command maps the row's
' data key to a file name through Webreports and redirects there. The two export buttons hand the
' grid to GridViewExportUtil under fixed file names.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration

Partial Class SRreport
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The sort is applied only on the first load, so it does not replace the grid's sort on
        ' later postbacks.
        If Not(Page.IsPostBack) Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If
        Dim rep As New Webreports
        lblDateTime.Text = rep.DateTime

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Senate Resolutions Offered"

    End Sub  'Page_Load

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        'this routine runs when a lnklink control is clicked
        'from either type of viewport
        Dim fileName As String
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' The command argument is the row index, so "1" reads the second row's key from
            ' DataKeys. A non-numeric argument throws during conversion.
            Dim measureKey As Integer = Convert.ToInt32(Me.ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(measureKey)
            fileName = report.PdfFileName
            ' Any slashes must already be in the three settings, since the URL parts are joined as
            ' they are. Redirect ends the response at this point.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If 'PdfLink

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim measureKey As Integer = Convert.ToInt32(Me.ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(measureKey)
            fileName = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If 'HtmlLink

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("SR.xls", Me.ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("SR.csv", Me.ReportGridView)
    End Sub

End Class
