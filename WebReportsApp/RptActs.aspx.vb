' Serves the "List of Acts" report page. Page load fills the date label and titles. A grid row
' command sends the visitor to that act's PDF or HTML file, two buttons export the grid, and a
' radio list swaps the stylesheet. Each row command builds its address from a Webreports instance
' set to the row's key, joined to three site settings.
Imports System.Web.Configuration
Partial Class acts
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'METHOD 1 - directly call the class and use the method
        Dim report As New Webreports
        ' Page_Load runs on every request, postbacks included, so these labels are set again each
        ' time.
        lblDateTime.Text = report.DateTime
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "List of Acts"
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridview.RowCommand
        'When people click the title, we want to link to the indiv pdf page
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' CommandArgument holds the clicked row's index: "3" picks DataKeys(3), and that key's
            ' value becomes the integer ID. A non-numeric key would make Convert.ToInt32 throw.
            Dim ID As Integer = Convert.ToInt32(ReportGridview.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(ID)
            ' PdfFileName is read only after SetFilename(ID) has run on this same instance.
            Dim Filename As String = report.PdfFileName
            ' The four parts are joined with no separator, so any slashes must already be in the
            ' settings. Redirect ends the response, so a matched pdfLink never reaches the
            ' htmlLink check below.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & Filename)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim ID As Integer = Convert.ToInt32(ReportGridview.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim report As New Webreports
            report.SetFilename(ID)
            Dim Filename As String = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & Filename)
        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("Acts.xls", Me.ReportGridview)

    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("Acts.csv", Me.ReportGridview)

    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        'Reference:  http://www.codeproject.com/KB/aspnet/AspNet_20_Themes.aspx?print=true
        'And  Master Pages and Themes Reference:  http://www.codeproject.com/KB/aspnet/ASPNET_20_MP_Themes.aspx

        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            'use these rules to show description at all times
            stylesheet.Href = "reports_style.css"
        End If

        ' A value other than Show or Hide leaves the current stylesheet in place.
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            'use these rules to hide description and reveal on hover
            stylesheet.Href = "hidedesc.css"
        End If

    End Sub

End Class
