' Serves the Senate Resolutions report page and works like the concurrent resolutions page, except
' for its title and export names. The grid is sorted once on first load. Clicking a row's link
' looks up the document's PDF or HTML file name through Webreports and redirects to it. The export
' buttons pass the grid to GridViewExportUtil.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration

Partial Public Class SRreport
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The sort runs only when the page is not a postback, so a sort the user chooses later is
        ' not overwritten.
        If Page.IsPostBack = False Then
            ' sort the data on page load
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        'get current date and time
        Dim webrep As New Webreports
        Me.lblDateTime.Text = webrep.DateTime()

        ' set session title
        Me.SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        Me.ReportTitle.Text = "Senate Resolutions Offered"
    End Sub

    ''' <summary>
    ''' The row index arrives as CommandArgument and picks the DataKeys value that holds the
    ''' document ID. Any other command name is ignored.
    ''' </summary>
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        'If the command is 'pdfLink'...
        If (e.CommandName.CompareTo("pdfLink") = 0) Then

            ' Find the ID of the document
            Dim id As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)

            ' Find the filename for this document
            Dim webrep As New Webreports
            ' The file name properties read from the ID set here, so this call must come first.
            webrep.SetFilename(id)
            Dim fname As String = webrep.PdfFileName

            ' The URL is plain concatenation, so the configured parts must carry their own
            ' slashes. Because Redirect ends the response, execution stops here for pdfLink.
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") + System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") + System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") + fname)

        End If

        'If the command is 'htmlLink'...
        If (e.CommandName.CompareTo("htmlLink") = 0) Then

            ' Find the ID of the document
            Dim id As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)

            ' Find the filename for this document
            Dim webrep As New Webreports
            webrep.SetFilename(id)
            Dim fname As String = webrep.HtmlFileName

            ' Only the file name differs from the PDF branch, so both file types share one
            ' configured location.
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") + System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") + System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") + fname)
        End If
    End Sub


    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        ' The .xls and .csv exports use fixed names and the same grid.
        GridViewExportUtil.Export("SR.xls", ReportGridView)
    End Sub


    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("SR.csv", ReportGridView)
    End Sub


End Class
