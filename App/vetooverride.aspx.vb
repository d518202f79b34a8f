' Runs the veto override report page. Page_Load sets the grid's first sort and the header labels,
' and the handlers respond to grid row buttons, export requests and a stylesheet toggle. A row
' command turns the clicked row into a measure key through the grid's DataKeys. Webreports then
' resolves the PDF or HTML file name for that key, and the page redirects to it under the
' configured site prefixes. Exports pass the grid to GridViewExportUtil with a fixed file name.
Imports Reporting
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class vetooverride
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Default Sort order when page loads for the report
        ' --------------------------------------------------
        If Not Page.IsPostBack Then
            ' Sorting only on the first request keeps any sort the user picks on a postback; the
            ' expression sorts by type, then number.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim web As New Webreports()
        ' The timestamp and titles are reset on every request, postbacks included.
        Me.lblDateTime.Text = web.DateTime()

        ' Get the global web context and set properties
        ' ---------------------------------------------
        SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Veto Override Measures"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        'pdfLink   Button to open the PDF file
        ' -----------------------------------------------
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim billsFilename As String
            Dim billsDetail As Webreports
            ' The command argument is read as a row index, so DataKeys(lineNumber) must match the
            ' rows of the current page; the key's value is the measure identifier given to
            ' SetFilename before the file name is read.
            Dim lineNumber As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(lineNumber).Value)

            billsDetail = New Webreports()
            billsDetail.SetFilename(measureKey)
            ' Build complete filepath for pdf and redirect
            billsFilename = billsDetail.PdfFileName
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & billsFilename)

        End If

        'htmlLink   Button to open the html file
        ' -----------------------------------------------
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim billsFilename As String
            Dim billsDetail As Webreports
            Dim lineNumber As Integer = Convert.ToInt32(e.CommandArgument)
            ' The HTML branch repeats the same row-to-key steps; the two If blocks are separate
            ' and at most one matches a given command name.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(lineNumber).Value)

            billsDetail = New Webreports()
            billsDetail.SetFilename(measureKey)
            ' Build complete filepath for html and redirect
            billsFilename = billsDetail.HtmlFileName
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & billsFilename)

        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        ' The two exports pass the same grid and differ only in file name and exporter method.
        GridViewExportUtil.Export("VetoOverride.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("VetoOverride.csv", ReportGridView)
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' Any value other than Show or Hide leaves the current stylesheet unchanged.
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then stylesheet.Href = "reports_style.css"
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then stylesheet.Href = "hidedesc.css"
    End Sub
End Class
