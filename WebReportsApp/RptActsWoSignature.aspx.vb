' Serves the report of measures that became acts without the governor's signature, with the same
' flow as the acts list. Load sets the date and titles, and a row's pdfLink or htmlLink command
' redirects to that measure's file. The export buttons pass the grid under their own file names,
' and the radio list switches stylesheets.
Imports System.Web.Configuration
Partial Class RptActsWoSignature
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'METHOD 1 - directly call the class and use the method
        Dim report As New Webreports
        ' Page_Load runs on every request, postbacks included, so the date and titles are set
        ' again each time.
        lblDateTime.Text = report.DateTime
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Measures That Became Acts Without The Governor's Signature"
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridview.RowCommand
        'When people click the title, we want to link to the indiv pdf page
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' CommandArgument "0", for example, selects DataKeys(0), the first row's key, which is
            ' converted to the integer ID that SetFilename takes.
            Dim ID As Integer = Convert.ToInt32(ReportGridview.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(ID)
            Dim Filename As String = report.PdfFileName
            ' WebsiteLink, SessionLink, BillsLink and the file name are concatenated as they
            ' stand. Redirect ends the response by default, so a matched pdfLink never reaches the
            ' htmlLink test.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & Filename)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim ID As Integer = Convert.ToInt32(ReportGridview.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(ID)
            ' HtmlFileName, like PdfFileName above, is read only once SetFilename(ID) has run on
            ' this instance.
            Dim Filename As String = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & Filename)
        End If


    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("ActsWoSignature.xls", Me.ReportGridview)

    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("ActsWoSignature.csv", Me.ReportGridview)

    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        'Reference:  http://www.codeproject.com/KB/aspnet/AspNet_20_Themes.aspx?print=true
        'And  Master Pages and Themes Reference:  http://www.codeproject.com/KB/aspnet/ASPNET_20_MP_Themes.aspx

        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            'use these rules to show description at all times
            stylesheet.Href = "reports_style.css"
        End If

        ' Any other selected value leaves the stylesheet href unchanged.
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            'use these rules to hide description and reveal on hover
            stylesheet.Href = "hidedesc.css"
        End If

    End Sub

End Class
