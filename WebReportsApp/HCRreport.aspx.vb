' Shows the House Concurrent Resolutions report as a grid and lets the user open a row's document
' or export the grid. Page_Load sorts the grid once on first load and refreshes the timestamp and
' titles on every request. Each row command turns the clicked row's data key into a file name
' through Webreports. It then redirects to a URL built from three app settings. The export buttons
' pass the grid to GridViewExportUtil under fixed file names.
Partial Public Class HCRreport
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'if this is the first time the page loads, sort the grid
        If Not Page.IsPostBack Then
            ' Sorting only when the request is not a postback leaves any sort the user picks later
            ' in place; rows are ordered by type, then by number.
            ReportGridView.Sort("type,number", SortDirection.Ascending)

        End If

        ' These labels are set on every request, postbacks included.
        Dim report As Webreports = New Webreports()
        lblDateTime.Text = report.DateTime
        SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "House Concurrent Resolutions Offered"

    End Sub


    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        If e.CommandName.CompareTo("pdfLink") = 0 Then

            ' CommandArgument carries the row index, which picks that row's data key, the measure
            ' key the file name is built from.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)


            Dim report As Webreports = New Webreports()
            report.SetFilename(measureKey)
            Dim FileName As String = report.PdfFileName

            ' The URL is WebsiteLink, SessionLink and BillsLink joined with no separator added,
            ' followed by the file name. Redirect ends the response, so the htmlLink check below
            ' is not reached after this branch runs.
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & FileName)

        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then

            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim report As Webreports = New Webreports()
            report.SetFilename(measureKey)
            Dim FileName As String = report.HtmlFileName

            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & FileName)
        End If
    End Sub


    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click

        GridViewExportUtil.Export("HCR.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click

        GridViewExportUtil.ExportCsv("HCR.csv", ReportGridView)
    End Sub

End Class
