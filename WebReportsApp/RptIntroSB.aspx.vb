' Lists Senate bills introduced in a grid whose row commands redirect to a bill's PDF or HTML
' file. The initial sort is applied only on the first load, while the date, session and title
' labels are rewritten on every request. A clicked row's index selects its data key, which
' Webreports turns into a file name that is appended to three configured URL parts.
Imports WebShared
Imports System.Web.Configuration
Imports System.Web.UI.WebControls

Partial Public Class RptIntroSB
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' On postbacks the sort is not reapplied, so a column sort chosen by the user is kept.
        If Not Page.IsPostBack Then
            ' To support persisting sorted column and order through viewstate, init GridView Sort:
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        ' Display current time
        Dim report As New Webreports
        lblDateTime.Text = report.DateTime()

        ' Display current session
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")

        'Report title
        ReportTitle.Text = "Senate Bills Introduced"

    End Sub

    Protected Sub ReportGridView_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        If e.CommandName.CompareTo("pdfLink") = 0 Then

            Dim index As Integer
            Dim id As Integer
            ' The index refers to the rows currently displayed, not to the whole data source.
            index = Convert.ToInt32(e.CommandArgument)

            ' Retrieve the row index stored in the 
            ' CommandArgument property.
            id = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            ' SetFilename runs before the name property is read, matching the order used for the
            ' PDF link.
            report.SetFilename(id)
            Dim pdfname As String
            pdfname = report.PdfFileName
            ' The URL is plain concatenation: with settings "a/", "b/", "c/" and file "y.pdf" it
            ' becomes "a/b/c/y.pdf".
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + pdfname)
        End If
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim index As Integer
            Dim id As Integer
            index = Convert.ToInt32(e.CommandArgument)
            id = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            report.SetFilename(id)
            Dim htmlname As String
            htmlname = report.HtmlFileName
            ' Same as the PDF branch except for reading HtmlFileName; only one of the two command
            ' names can match.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + htmlname)
        End If
    End Sub

    Protected Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        ' Only the download name differs between the two export handlers; both pass the grid
        ' itself.
        GridViewExportUtil.Export("IntroSB.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(sender As Object, e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("IntroSB.csv", ReportGridView)
    End Sub
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' The stylesheet link is switched only for these two values; otherwise its Href is left
        ' unchanged.
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
