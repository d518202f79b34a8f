' Serves the veto override report page: the grid of measures is sorted on first load and stamped
' with the current date and a configured session title. Clicking a row's link maps the row index
' to a measure key, builds a file name from it and redirects to the bill document. Two buttons
' export the grid to Excel or CSV through GridViewExportUtil. A radio list switches between two
' stylesheets to show or hide descriptions.
Imports System.Web.Configuration
Imports System.IO
Imports System.Web

Partial Public Class vetooverride
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack() Then
            ' The initial order is applied only when the page is first requested; postbacks such
            ' as paging or command clicks keep the grid's current sort.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        'put current DateTime in status strip
        Dim web As New WebReportsApp.Webreports
        ' Runs on postbacks too, so the status strip always shows the time of the latest request.
        lblDateTime.Text = web.DateTime()


        'Put SessionTitle into report title area from config file (cause it's easy to change there)
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")

        'Set ReportTitle
        ReportTitle.Text = "Veto Override Measures"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        If (e.CommandName.CompareTo("pdfLink") = 0) Then

            ' e.CommandArgument is the clicked row's index as text, converted and used to pick
            ' that row's data key, which becomes the measure key.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim web As New WebReportsApp.Webreports
            web.SetFilename(measureKey)
            Dim pdfName As String = web.PdfFileName
            ' WebsiteLink, SessionLink and BillsLink are joined as-is before the PDF name, so
            ' their slashes must come from configuration.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + pdfName)
        End If

        ' Only reached for non-PDF commands, because the redirect above stops further processing
        ' of the request.
        If (e.CommandName.CompareTo("htmlLink") = 0) Then
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim web As New WebReportsApp.Webreports
            web.SetFilename(measureKey)
            Dim htmlName As String = web.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + htmlName)
        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        ' The file name here is what the browser offers for the downloaded spreadsheet.
        GridViewExportUtil.Export("VetoOverride.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("VetoOverride.csv", ReportGridView)
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged

        ' Changing the Href on the stylesheet link changes which CSS the rendered page loads;
        ' "Hide" picks the stylesheet that hides descriptions.
        If (RadioButtonListChangeCSS.SelectedValue = "Show") Then
            stylesheet.Href = "reports_style.css"
        End If

        If (RadioButtonListChangeCSS.SelectedValue = "Hide") Then
            stylesheet.Href = "hidedesc.css"
        End If

    End Sub

End Class
