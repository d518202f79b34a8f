' Backs a report page that lists judiciary, department and miscellaneous communications in a grid.
' Page_Load sets the titles and the first sort. The row command looks up the clicked row's key,
' asks Webreports for the matching PDF or HTML file name and redirects to it. The export buttons
' pass the grid to GridViewExportUtil, and a radio list swaps the page's stylesheet to show or
' hide descriptions.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration

Partial Class JCMCDCreport
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The initial "type,number" ascending sort is applied only when the page is first loaded,
        ' not on postbacks.
        If Not(Page.IsPostBack) Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If
        Dim rep As New Webreports
        lblDateTime.Text = rep.DateTime

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "All Judiciary, Department, and Miscellaneous Communications"

    End Sub  'Page_Load

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        'this routine runs when a lnklink control is clicked
        'from either type of viewport
        Dim fileName As String
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' CommandArgument is taken as the row's index in DataKeys: an argument of "0" gives
            ' the first row's key. Text that is not numeric makes the conversion throw.
            Dim measureKey As Integer = Convert.ToInt32(Me.ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(measureKey)
            fileName = report.PdfFileName
            ' The URL is built from the settings in this order with no separators added, then the
            ' file name. Redirect ends the request, so the HTML check below is not reached after
            ' it.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If 'PdfLink

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim measureKey As Integer = Convert.ToInt32(Me.ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(measureKey)
            fileName = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If 'HtmlLink

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("JCMCDC.xls", Me.ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("JCMCDC.csv", Me.ReportGridView)
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        'update(refresh) the stylesheet based on the radiolist control
        If Me.RadioButtonListChangeCSS.SelectedValue = "Show" Then
            Me.stylesheet.Href = "reports_style.css"
        End If
        If Me.RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            Me.stylesheet.Href = "hidedesc.css"
        End If
    End Sub

End Class
