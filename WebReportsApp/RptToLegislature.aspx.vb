Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl

Imports System.IO
Imports System.Web.Configuration


Partial Class RptToLegislature
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Sort when initially loading the page
        If (Page.IsPostBack = False) Then
            ' Sort only on first load: postbacks keep the user's chosen sort, and calling this on
            ' every load would reset it.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim report As New Webreports()
        lblDateTime.Text = report.DateTime()

        ' Sets the value for the SessionTitle Label using AppSettings from web.config
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Reports to the Legislature"

    End Sub
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        If (e.CommandName.CompareTo("pdfLink") = 0) Then
            ' CommandArgument holds the row index, which picks that row's data key, the bill ID. A
            ' non-numeric argument makes Convert.ToInt32 throw.
            Dim billID As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim oReports As New Webreports()
            oReports.SetFilename(billID)
            ' The URL is three settings plus the file name joined as-is, with no separator added,
            ' so each setting must carry its own slashes.
            Dim pdfFile As String = oReports.PdfFileName
            ' Uses AppSettings from the web.config file to set the webLink, SessionLink and html link folder location
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & pdfFile)
        End If


        ' Response.Redirect ends the response, so this runs only when the command was not pdfLink.
        If (e.CommandName.CompareTo("htmlLink") = 0) Then
            Dim billID As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim oReports As New Webreports()
            oReports.SetFilename(billID)
            Dim htmlFile As String = oReports.HtmlFileName
            ' Uses AppSettings from the web.config file to set the webLink, SessionLink and html link folder location
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & htmlFile)
        End If
    End Sub
    ' Exports filtered dataset to excel
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("ReportLegislature.xls", ReportGridView)
    End Sub

    ' Exports filtered dataset to csv
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("ReportLegislature.csv", ReportGridView)
    End Sub

End Class
