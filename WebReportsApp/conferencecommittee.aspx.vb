' Code-behind for the conference committee reports page. Each load sets the date, session and
' report titles, and the first load sorts the grid by report number. While rows bind, report
' numbers above 20000 are shown in a shortened form. Row link commands turn the row's measure key
' into a PDF or HTML file name through Webreports and redirect to it under the configured site,
' session and bills links. Buttons export the grid as Excel or CSV, and a radio list swaps the
' stylesheet and rebinds the grid.
Option Strict On


Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls


Imports System.Web.Configuration

Partial Public Class conferencecommittee
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim webr As New Webreports

        lblDateTime.Text = webr.DateTime()

        SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings().Item("SessionTitle")

        ReportTitle.Text = "Conference Committee Reports"

        ' Sorting only on the first request means postbacks keep whatever sort the user picked
        ' instead of resetting to report number.
        If Not Page.IsPostBack Then

            ReportGridView.Sort("rpt_no", Web.UI.WebControls.SortDirection.Ascending)

        End If

    End Sub


    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        Dim pFileName As String

        If (e.CommandName.CompareTo("pdfLink") = 0) Then
            ' The command argument is the row index into DataKeys; its value is the measure key
            ' passed to SetFilename.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim webr As New Webreports

            webr.SetFilename(measureKey)

            pFileName = webr.PdfFileName

            ' This redirect ends the response, so a pdfLink command never falls through to the
            ' htmlLink check.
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
        GridViewExportUtil.Export("ConferenceCommittee.xls", Me.ReportGridView)

    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        ' Same grid as the Excel export, written through the CSV path of the same utility.
        GridViewExportUtil.ExportCsv("ConferenceCommittee.csv", Me.ReportGridView)
    End Sub


    Public Sub ReportGridView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportGridView.RowDataBound

        ' Only data rows carry a DataItem with rpt_no; header and footer rows are skipped.
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim rpt_no As Integer = Convert.ToInt32(DataBinder.Eval(e.Row.DataItem, "rpt_no"))

            ' Numbers above 20000 are shown as the remainder followed by "-10", so 20015 displays
            ' as "15-10"; 20000 and below keep the hyperlink's bound text.
            If rpt_no > 20000 Then
                Dim HyperLinkRptno As HyperLink = CType(e.Row.FindControl("HyperLinkRptno"), HyperLink)
                HyperLinkRptno.Text = CStr(rpt_no - 20000) + "-10"
            End If
        End If
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged

        If (RadioButtonListChangeCSS.SelectedValue = "Show") Then
            stylesheet.Href = "reports_style.css"
            ' Rebinding runs RowDataBound again for every row, so the reformatted report numbers
            ' are applied to the rebuilt rows.
            ReportGridView.DataBind()
        End If

        If (RadioButtonListChangeCSS.SelectedValue = "Hide") Then
            stylesheet.Href = "hidedesc.css"
            ReportGridView.DataBind()
        End If
    End Sub
End Class
