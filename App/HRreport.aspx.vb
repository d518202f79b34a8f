Imports System.Web.Configuration

Partial Class HRreport
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The grid is sorted only on the first load. On postback it keeps the order held in view
        ' state, including one the user picked.
        If Not Page.IsPostBack Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim report As New Webreports

        lblDateTime.Text = report.DateTime

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "House Resolutions Offered"
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        'LinkButtons and Pdf Events
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' Convert the row index stored in the CommandArgument
            ' property to an Integer.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            ' CommandArgument carries the clicked row's index, which selects that row's key in
            ' DataKeys. The key is the measure key passed to SetFilename.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim report As New Webreports

            report.SetFilename(measureKey)

            Dim Filename As String = report.PdfFileName
            ' Resolution files in both formats are always served from the bills path, and Redirect
            ' ends the response here.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & _
                            WebConfigurationManager.AppSettings("SessionLink") & _
                            WebConfigurationManager.AppSettings("BillsLink") & Filename)
        End If

        'LinkButtons and html Events
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            ' Convert the row index stored in the CommandArgument
            ' property to an Integer.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim report As New Webreports

            report.SetFilename(measureKey)


            Dim Filename As String = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & _
                             WebConfigurationManager.AppSettings("SessionLink") & _
                             WebConfigurationManager.AppSettings("BillsLink") & Filename)
        End If
    End Sub
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("HR.xls", ReportGridView)
    End Sub
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("HR.csv", ReportGridView)
    End Sub

End Class
