' Shows the resolutions-adopted report: on first load the grid is sorted by type, then number, and
' each load sets the date-time label and the titles. Row commands redirect to a PDF or HTML file
' derived from the row's data key, and two buttons export the grid to fixed-named Excel and CSV
' files.
Imports System.Web.Configuration
Imports System.Web.UI.WebControls

Partial Public Class RptResosAdopted
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sorting only on the first request lets a user's later sort choice, which the grid keeps
        ' across postbacks, stay in effect.
        If Not Page.IsPostBack Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim report As Webreports = New Webreports
        lblDateTime.Text = report.DateTime()

        ' retrieve Web.config params for display
        SessionTitle.Text = WebConfigurationManager.AppSettings.Item("SessionTitle")

        ReportTitle.Text = "Resolutions Adopted"

    End Sub

    Protected Sub ReportGridView_RowCommand(sender As Object, e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        ' process pdf and html type report
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' The row index in CommandArgument selects that row's data key, which SetFilename
            ' turns into the file name read below.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As Webreports = New Webreports
            report.SetFilename(measureKey)
            Dim pdfToLoad As String
            pdfToLoad = report.PdfFileName
            ' The redirect URL joins the WebsiteLink, SessionLink and BillsLink settings and the
            ' file name, with no separators added.
            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") & WebConfigurationManager.AppSettings.Item("SessionLink") & WebConfigurationManager.AppSettings.Item("BillsLink") & pdfToLoad)

        End If
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As Webreports = New Webreports
            report.SetFilename(measureKey)
            Dim htmlToLoad As String
            htmlToLoad = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") & WebConfigurationManager.AppSettings.Item("SessionLink") & WebConfigurationManager.AppSettings.Item("BillsLink") & htmlToLoad)
        End If
    End Sub

    Protected Sub ExportButton_Click(sender As Object, e As System.EventArgs) Handles ExportButton.Click

        GridViewExportUtil.Export("ResosAdopted.xls", ReportGridView)

    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click

        GridViewExportUtil.ExportCsv("ResosAdopted.csv", ReportGridView)

    End Sub
End Class
