' Serves the report page for measures that became acts without the governor's signature. Each load
' fills the date and title labels from Webreports and configuration. A row command turns the
' clicked row's data key into a PDF or HTML file name through Webreports, then redirects to that
' file under the configured site links. Two buttons hand the grid to GridViewExportUtil for a
' spreadsheet or CSV download, and a radio list swaps the page stylesheet.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class RptActsWoSignature
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included, so the labels are rebuilt each time.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim report As New Webreports
        lblDateTime.Text = report.DateTime()

        SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings.Item("SessionTitle")
        ReportTitle.Text = "Measures That Became Acts Without The Governor's Signature"

    End Sub

    ''' <summary>
    ''' Both branches build the URL from the WebsiteLink, SessionLink and BillsLink settings
    ''' followed by the file name. A missing setting adds nothing to the string. Command names are
    ''' compared case-sensitively, and any other name does nothing.
    ''' </summary>
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridview.RowCommand
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' CommandArgument must be a row index. A non-numeric value, or an index outside
            ' DataKeys, throws before any redirect.
            Dim intKey As Integer = Convert.ToInt32(Me.ReportGridview.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            ' The key is passed to SetFilename before PdfFileName is read from the same instance.
            report.SetFilename(intKey)
            Dim fname As String = report.PdfFileName
            ' Redirect ends the response by default, so the htmlLink check below is not reached
            ' after this call.
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings.Item("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings.Item("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings.Item("BillsLink") & fname)
        End If
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim intKey As Integer = Convert.ToInt32(Me.ReportGridview.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(intKey)
            Dim fname As String = report.HtmlFileName
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings.Item("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings.Item("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings.Item("BillsLink") & fname)
        End If

    End Sub
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("ActsWoSignature.xls", ReportGridview)
    End Sub
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("ActsWoSignature.csv", Me.ReportGridview)
    End Sub
    ''' <summary>
    ''' A value other than Show or Hide leaves the current stylesheet in place.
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
