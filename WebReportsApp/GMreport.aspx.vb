' Renders the governor's messages report page and handles its grid actions. Each load fills the
' report title, the session title from app settings, and the date/time text from a new Webreports
' object. A pdfLink row command turns the clicked row into a measure key, gets that measure's PDF
' file name from Webreports and redirects to it. The two export buttons hand the grid to
' GridViewExportUtil as an .xls or a .csv file.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class GMreport

    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ReportTitle.Text = "Governor's Messages"

        SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings("SessionTitle")

        ' display current date/time
        Dim Report As New Webreports
        lblDateTime.Text = Report.DateTime

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        'Pdf LINK
        If e.CommandName.CompareTo("pdfLink") = 0 Then

            ' CommandArgument carries the clicked row's index within the rendered grid, so it
            ' indexes DataKeys, whose key value is read as the integer measure key.
            Dim index As Int32 = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Int32 = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim PdfFileName As String
            Dim Report As New Webreports
            Report.SetFilename(measureKey)
            PdfFileName = Report.PdfFileName

            ' The three app settings and the file name are joined with no separator added, so each
            ' setting must already end with any slash it needs.
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & PdfFileName)
        End If


    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("GM.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("GM.csv", ReportGridView)
    End Sub

End Class
