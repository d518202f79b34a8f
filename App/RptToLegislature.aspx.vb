' Code-behind for the Reports to the Legislature page, which shows a grid sorted by type, then
' number, on first load. Each request refreshes the timestamp and titles. The pdfLink and htmlLink
' row commands use the grid's data keys to map the clicked row index to a bill ID. Webreports then
' sets its file names from that ID, and the page redirects to the joined website, session and
' bills links plus the file name. The export buttons pass the grid to GridViewExportUtil for an
' Excel or CSV download.
Imports System.Web.Configuration
Imports System.Web.UI.WebControls

Partial Class RptToLegislature
    Inherits System.Web.UI.Page

    ' =================================================
    '  Description:  Reports to the Legislature
    '  Created:      Sprint 30 10292008
    ' =================================================

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim report As Webreports = New Webreports()

        lblDateTime.Text = report.DateTime()

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Reports to the Legislature"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        ' CompareTo returns 0 only when the command name matches, case-sensitively, so any other
        ' command falls through both checks.
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim rowIndex As Integer = Convert.ToInt32(e.CommandArgument)
            Dim billID As Integer = Convert.ToInt32(ReportGridView.DataKeys(rowIndex).Value)

            Dim report As Webreports = New Webreports()
            ' The file name is read only after SetFilename has been given the bill ID.
            report.SetFilename(billID)
            Dim pdfname As String = report.PdfFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & pdfname)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim rowIndex As Integer = Convert.ToInt32(e.CommandArgument)
            Dim billID As Integer = Convert.ToInt32(ReportGridView.DataKeys(rowIndex).Value)

            Dim report As Webreports = New Webreports()
            report.SetFilename(billID)
            Dim htmlname As String = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & htmlname)
        End If
    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("ReportLegislature.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("ReportLegislature.csv", ReportGridView)
    End Sub

End Class
