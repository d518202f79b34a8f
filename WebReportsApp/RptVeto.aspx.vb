Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl

Imports System.IO
Imports System.Web.Configuration

Partial Class veto
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Sort when initially loading the page
        If (Page.IsPostBack = False) Then
            ' As on the other report page, sorting only on first load lets a user's later sort
            ' survive postbacks.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        ' Populate the DateTime Label with the DateTime from the database
        Dim report As New Webreports()
        ' This runs on every request, so each postback refreshes the label.
        lblDateTime.Text = report.DateTime()

        ' Sets the value for the SessionTitle Label using AppSettings from web.config
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "List of Vetoed Measures"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        ' CompareTo is case-sensitive, so the command names must match the markup exactly.
        If (e.CommandName.CompareTo("pdfLink") = 0) Then
            Dim billID As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim oReports As New Webreports()
            oReports.SetFilename(billID)
            ' A missing setting joins as an empty string, so a gap in configuration shows up only
            ' as a wrong link, not an error.
            Dim pdfFile As String = oReports.PdfFileName
            ' Uses AppSettings from the web.config file to set the webLink, SessionLink and html link folder location
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & pdfFile)
        End If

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
        GridViewExportUtil.Export("Veto.xls", ReportGridView)
    End Sub

    ' Exports filtered dataset to csv
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("Veto.csv", ReportGridView)
    End Sub

    ' Switches the stylesheet based on the selected option
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' Only "Show" and "Hide" change the stylesheet; any other value leaves the current one in
        ' place.
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If

        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
