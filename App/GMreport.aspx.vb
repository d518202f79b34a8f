' Serves the Governor's Messages report page. Each load sets the title labels from a literal and
' app settings, and fills the time label from Webreports. A pdfLink row command turns the clicked
' row's data key into a measure key and gives it to a new Webreports through SetFilename. It then
' redirects to a URL built from three app settings plus that instance's PdfFileName. Two buttons
' pass the grid to GridViewExportUtil for .xls or .csv output.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web.Configuration

Partial Public Class GMreport
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ReportTitle.Text = "Governor's Messages"
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")

        Dim Report As New Webreports
        lblDateTime.Text = Report.DateTime()
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        ' CompareTo returns 0 for a matching name, so any other row command does nothing here.
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim measureKey As Integer
            Dim Filename As String

            ' CommandArgument carries the row index. That row's data key is the measure key
            ' passed to SetFilename.
            measureKey = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim Report As New Webreports

            Report.SetFilename(measureKey)
            Filename = Report.PdfFileName

            ' The URL is plain concatenation of the WebsiteLink, SessionLink and BillsLink
            ' settings and the file name, with no separators added, so any slashes must already be
            ' in the settings values.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + Filename)
        End If
    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("GM.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("GM.csv", ReportGridView)
    End Sub

End Class
