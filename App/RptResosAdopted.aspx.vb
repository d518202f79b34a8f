' Serves the resolutions-adopted report page. The grid is sorted by type and then number on first
' load, and the labels are filled from Webreports and configuration on every request. A row
' command redirects to the row's PDF or HTML file, and the export buttons send the grid to
' GridViewExportUtil as a spreadsheet or CSV.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Class RptResosAdopted
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The sort runs only on the first load. On postbacks the grid keeps the sort it restored,
        ' so a sort chosen later is not overwritten.
        If Not Page.IsPostBack() Then
            ' The expression names two fields, so rows are ordered by type and, within one type,
            ' by number, both ascending.
            Me.ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim report As New Webreports
        lblDateTime.Text = report.DateTime()

        SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings.Item("SessionTitle")
        ReportTitle.Text = "Resolutions Adopted"

    End Sub

    ''' <summary>
    ''' CommandArgument is read as a row index, and an invalid value throws. The URL is the three
    ''' configured links followed by the file name that Webreports gives for the row's key.
    ''' </summary>
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim intKey As Integer = Convert.ToInt32(Me.ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(intKey)
            Dim fname As String = report.PdfFileName
            ' Redirect ends the response by default, so the htmlLink branch is not reached after
            ' this call.
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings.Item("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings.Item("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings.Item("BillsLink") & fname)
        End If
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim intKey As Integer = Convert.ToInt32(Me.ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(intKey)
            Dim fname As String = report.HtmlFileName
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings.Item("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings.Item("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings.Item("BillsLink") & fname)
        End If

    End Sub
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("ResosAdopted.xls", Me.ReportGridView)
    End Sub
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("ResosAdopted.csv", Me.ReportGridView)
    End Sub

End Class
