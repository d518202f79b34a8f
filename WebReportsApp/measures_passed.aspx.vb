' Lists measures that passed the legislature in a grid with a timestamp and configured session
' title. Clicking a row's link redirects to that measure's PDF or HTML file, and buttons export
' the grid to spreadsheet or CSV. A row's data key goes to Webreports, whose file name is appended
' to three configured URL parts. A radio list switches between two stylesheets.
Imports System.Web.Configuration
Imports System.Web.UI.WebControls

Partial Public Class measurespassed
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'sort the gridview
        If Not Page.IsPostBack Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim report As New Webreports
        lblDateTime.Text = report.DateTime()


        'this is to mark that this report is from this session
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        'set the report title
        ReportTitle.Text = "Measures that Passed Legislature"

    End Sub

    Protected Sub ReportGridView_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            ' The row index from CommandArgument picks the row's first data key, which must
            ' convert to an integer.
            Dim filenumber As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim report As New Webreports
            report.SetFilename(filenumber)
            Dim pdffilename As String = report.PdfFileName

            ' No slash is inserted between the configured parts and the file name, so the settings
            ' must supply them. By default the redirect ends the request, so the second branch
            ' never runs for a pdfLink command.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + pdffilename)
        End If
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim filenumber As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim report As New Webreports
            report.SetFilename(filenumber)
            Dim htmlfilename As String = report.HtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + htmlfilename)
        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click

        GridViewExportUtil.Export("MeasuresPassed.xls", Me.ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click

        ' Same grid as the spreadsheet export, written under a CSV file name.
        GridViewExportUtil.ExportCsv("MeasuresPassed.csv", Me.ReportGridView)

    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If (RadioButtonListChangeCSS.SelectedValue = "Show") Then
            stylesheet.Href = "reports_style.css"
        End If

        ' Selecting Hide loads an alternate stylesheet in place of the default one.
        If (RadioButtonListChangeCSS.SelectedValue = "Hide") Then
            stylesheet.Href = "hidedesc.css"
        End If

    End Sub
End Class
