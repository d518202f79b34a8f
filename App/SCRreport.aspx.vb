' Lists offered Senate concurrent resolutions in a grid, first sorted by type and then by number,
' with buttons that export the grid to Excel or CSV. A row's pdfLink or htmlLink command maps the
' row's data key through Webreports to a file name and redirects to it under the website, session
' and bills links from app settings.
Imports System.Web.Configuration

Partial Class SCRreport
    Inherits System.Web.UI.Page

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property


    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
         If Not (Page.IsPostBack) Then
             ' The two-column sort expression orders by type, then by number within a type; it
             ' runs on the first request alone, so postbacks keep the user's sort.
             ReportGridView.Sort("type,number", SortDirection.Ascending)
         End If
         Dim wr As New Webreports
         lblDateTime.Text = wr.DateTime()
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
         ReportTitle.Text = "Senate Concurrent Resolutions Offered"
     End Sub


     Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles ReportGridView.RowCommand
         If e.CommandName.CompareTo("pdfLink") = 0 Then
             ' CommandArgument is the clicked row's index into DataKeys, giving the measure key
             ' passed to SetFilename.
             Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
             Dim wr As New Webreports
             wr.SetFilename(measureKey)
             Dim fileName As String = wr.PdfFileName
            ' The file name is appended directly to the joined settings, so each setting must end
            ' with its own separator.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If

         If e.CommandName.CompareTo("htmlLink") = 0 Then
             Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
             Dim wr As New Webreports
             wr.SetFilename(measureKey)
             Dim fileName As String = wr.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If

     End Sub


     Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
         GridViewExportUtil.Export("SCR.xls", ReportGridView)
     End Sub

     Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
         GridViewExportUtil.ExportCsv("SCR.csv", ReportGridView)
     End Sub

End Class
