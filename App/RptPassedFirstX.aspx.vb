' Code-behind for a report page that lists measures which passed first crossover in a sortable
' grid. Page_Load sets the default sort and fills the timestamp and titles. Row commands map the
' clicked row to a bill ID and redirect to that bill's PDF or HTML file. Other handlers export the
' grid to Excel or CSV and swap the page stylesheet.
Imports System.Web.Configuration
Imports System.Web.UI.WebControls

Partial Class RptPassedFirstX
    Inherits System.Web.UI.Page

    ' =================================================
    '  Description:  Reports All Measures that Passed First Crossover
    '  Created:      Sprint 33 06032009
    ' =================================================

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sorting only on the first request sets the default order of type, then number. On
        ' postbacks the grid keeps whatever sort the user has chosen.
        If Not Page.IsPostBack Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim report As Webreports = New Webreports()

        lblDateTime.Text = report.DateTime()

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "All Measures that Passed First Crossover"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' CommandArgument holds the clicked row's index as text, so "3" selects the fourth
            ' entry of DataKeys, whose key value is used as the bill ID.
            Dim rowIndex As Integer = Convert.ToInt32(e.CommandArgument)
            Dim billID As Integer = Convert.ToInt32(ReportGridView.DataKeys(rowIndex).Value)

            Dim report As Webreports = New Webreports()
            report.SetFilename(billID)
            Dim pdfname As String = report.PdfFileName
            ' The three settings and the file name are joined with no separators, so the settings
            ' must supply any slashes. Redirect ends the response, so the htmlLink check below
            ' does not run afterwards.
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
        GridViewExportUtil.Export("PassedFirstX.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("PassedFirstX.csv", ReportGridView)
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' Values other than Show or Hide leave the stylesheet unchanged.
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
