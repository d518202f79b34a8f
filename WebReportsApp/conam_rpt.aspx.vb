' Code-behind for the constitutional amendment report page. On load it sets the report title,
' reads the session title from app settings and fills the date label from a Webreports instance.
' Clicking a grid row link looks up that row's measure key and passes it to Webreports.SetFilename
' before reading the PDF or HTML file name. It then redirects to a URL made from three config
' links plus that name. Other handlers export the grid to Excel, return home, or swap the page
' stylesheet.
Option Strict On

Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.Configuration

Partial Public Class More_Reports_conam_rpt
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ReportTitle.Text = "Constitutional Amendment Bills that Passed in Final Form"

        SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings().Item("SessionTitle")


    End Sub
    Protected Sub lblDateTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateTime.Load
        Dim webr As New Webreports

        ' The timestamp comes from a new Webreports instance each time this label loads.
        lblDateTime.Text = webr.DateTime()

    End Sub

    Protected Sub ButtonHome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonHome.Click
        Response.Redirect("~/")
    End Sub
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        Dim pFileName As String

        If (e.CommandName.CompareTo("pdfLink") = 0) Then
            ' CommandArgument carries the clicked row's index, so "3" selects the fourth row's
            ' data key, which becomes the measure key; a non-numeric argument makes
            ' Convert.ToInt32 throw.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim webr As New Webreports

            ' SetFilename runs before PdfFileName is read, so the name reflects this measure.
            webr.SetFilename(measureKey)

            pFileName = webr.PdfFileName

            ' Response.Redirect(url) ends the response, so after a PDF redirect the htmlLink
            ' branch below is never reached.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + pFileName)
        End If

        Dim hFileName As String

        If (e.CommandName.CompareTo("htmlLink") = 0) Then
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim webr As New Webreports

            webr.SetFilename(measureKey)

            hFileName = webr.HtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + hFileName)
        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        ' The download name is the report title plus ".xls", so it changes whenever the title text
        ' does.
        GridViewExportUtil.Export(ReportTitle.Text & ".xls", Me.ReportGridView)
    End Sub
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged

        ' Only "Show" and "Hide" change the stylesheet; any other value keeps the current Href.
        If (RadioButtonListChangeCSS.SelectedValue = "Show") Then
            stylesheet.Href = "reports_style.css"
        End If

        If (RadioButtonListChangeCSS.SelectedValue = "Hide") Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
