Option Strict On
Option Explicit On

Imports Reporting
Imports System.Web.Configuration
Imports System.Web.UI.WebControls

Public Partial Class RptIntroHB
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sort only on the first request. On postbacks the grid keeps the sort the user chose, and
        ' calling this again would reset it.
        If (Not Page.IsPostBack) Then
            ' The expression sorts by type first, then by number within each type.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If
        Dim rptDateTime As New Webreports
        lblDateTime.Text = rptDateTime.DateTime()
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "House Bills Introduced"
    End Sub
    '**************************************************************************************************
    'Commands other part of the pdflink  (Redirect)
    '**************************************************************************************************
    Protected Sub ReportGridView_RowCommand(sender As Object, e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        ' The comparison is case-sensitive, so the name must match the CommandName in the markup
        ' exactly.
        If (e.CommandName.CompareTo("pdfLink") = 0) Then
            ' Convert the row index stored in the CommandArgument
            ' property to an Integer.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer
            ' CommandArgument is a row index into the rows now shown, and DataKeys must hold the
            ' measure key for that row.
            measureKey = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            Dim myRptFile As String
            report.SetFilename(measureKey)
            myRptFile = report.PdfFileName
            ' The URL is the three configured path settings followed by the file name Webreports
            ' derives from the key.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + myRptFile)
        End If
        If (e.CommandName.CompareTo("htmlLink") = 0) Then
            ' Convert the row index stored in the CommandArgument
            ' property to an Integer.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer
            measureKey = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            Dim myRptFile As String
            report.SetFilename(measureKey)
            myRptFile = report.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + myRptFile)
        End If
    End Sub

    Protected Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("IntroHB.xls", Me.ReportGridView)
    End Sub
    Protected Sub ExportButtonCSV_Click(sender As Object, e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("IntroHB.csv", Me.ReportGridView)
    End Sub

    ''' <summary>
    ''' Any value other than Show or Hide leaves the current style sheet in place.
    ''' </summary>
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
