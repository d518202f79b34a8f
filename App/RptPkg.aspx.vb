' Shows a package report chosen by the "pkg" query string value. Page_Load hands that value to
' GetPackageRpt and then reads ReportTitle from the same Webreports instance. The timestamp is set
' in the label's own Load event. Row commands redirect to a bill's PDF or HTML file in the same
' way as the Senate bills report, and the export file is named after the page title.
Imports System.Web.Configuration
Imports Webreports

Partial Class RptPkg
    Inherits System.Web.UI.Page


    Protected Sub Page_load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim wrpkg As New Webreports
        wrpkg.GetPackageRpt(Request.QueryString("pkg"))

        'report title
        ReportTitle.Text = "Package : " & wrpkg.ReportTitle

        'session identification
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")

    End Sub

    Protected Sub lblDateTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateTime.Load
        Dim wrGetDate As New Webreports
        lblDateTime.Text = wrGetDate.DateTime
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        'pdf link in grid
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            ' The row index from CommandArgument picks that row's data key, which becomes the
            ' integer measure key.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim wr As New Webreports
            wr.SetFilename(measureKey)
            Dim filename = wr.PdfFileName
            ' Response.Redirect ends the response by default, so after a pdfLink redirect the
            ' htmlLink check below is not reached.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & filename)
        End If

        'HTML link in grid
        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim wr As New Webreports
            wr.SetFilename(measureKey)
            Dim filename = wr.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & filename)
        End If


    End Sub

    Protected Sub ExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        'export to excel
        GridViewExportUtil.Export(ReportTitle.Text & ".xls", Me.ReportGridView)
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
