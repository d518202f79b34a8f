' Shows one package report: page load reads the pkg query value, has a Webreports instance prepare
' that package and displays its title. Row commands turn a grid row's data key into a PDF or HTML
' file name and redirect to it, the export button saves the grid as an Excel file, and a radio
' list swaps the stylesheet.
Imports System.Web.Configuration


Partial Public Class RptPkg
    Inherits System.Web.UI.Page

    Protected Sub Page_load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim Package As Webreports = New Webreports
        Dim pkg As Integer
        ' The query string value is converted implicitly to Integer, so a non-numeric pkg throws
        ' here.
        pkg = Request.QueryString("pkg")
        Package.GetPackageRpt(pkg)
        ' ReportTitle is read only after GetPackageRpt has run on the same instance.
        ReportTitle.Text = "Package : " & Package.ReportTitle

        SessionTitle.Text = WebConfigurationManager.AppSettings.Item("SessionTitle")

    End Sub

    Protected Sub lblDateTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateTime.Load
        ' control for displaying time
        Dim report As Webreports = New Webreports
        lblDateTime.Text = report.DateTime()
    End Sub

    Protected Sub ReportGridView_RowCommand(sender As Object, e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        ' process pdf and html type report
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' CommandArgument carries the clicked row's index, and the data key stored for that
            ' row is the measure key passed to SetFilename.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As Webreports = New Webreports
            report.SetFilename(measureKey)
            Dim pdfToLoad As String
            pdfToLoad = report.PdfFileName
            ' The target URL is the three configured path settings joined in order with the file
            ' name, with no separator added between them.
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
        ' The file name reuses the displayed title, which page load sets before this click handler
        ' runs, giving a name such as "Package : X.xls".
        GridViewExportUtil.Export(ReportTitle.Text & ".xls", ReportGridView)

    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        ' Any other selected value leaves the current stylesheet in place.
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If

    End Sub
End Class
