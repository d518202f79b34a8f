' Shows conference committee reports in a grid, stamps the page with a date and time and a
' configured session title, and turns row link commands into redirects to a PDF or HTML file. A
' row command reads the row's data key, lets Webreports derive a file name from it, and prefixes
' three configured path settings. Rows with rpt_no above 20000 show a rewritten number in their
' link. Export buttons pass the grid to GridViewExportUtil, and the radio list swaps the
' stylesheet and rebinds.
Option Strict On
Option Explicit On

Imports Reporting
Imports System.Web.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Partial Class conferencecommittee
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included, so the labels are set each time, while the
    ''' initial sort by rpt_no is applied only on first load; later sorts come from the grid's own
    ''' state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim rptDateTime As New Webreports
        lblDateTime.Text = rptDateTime.DateTime()
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Conference Committee Reports"
        If (Not Page.IsPostBack) Then
            ReportGridView.Sort("rpt_no", SortDirection.Ascending)
        End If
    End Sub
    '**************************************************************************************************
    'Commands other part of the pdflink  (Redirect)
    '**************************************************************************************************
    Protected Sub ReportGridView_RowCommand(sender As Object, e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        ' The two branches differ only in which file name property is read; CompareTo returns 0
        ' only for an exact match.
        If (e.CommandName.CompareTo("pdfLink") = 0) Then
            ' Convert the row index stored in the CommandArgument
            ' property to an Integer.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Integer
            ' DataKeys holds the measure's p_key, so the redirect does not depend on the link text
            ' that RowDataBound may rewrite.
            measureKey = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            Dim myRptFile As String
            ' SetFilename is called before the file name property is read on the same instance.
            report.SetFilename(measureKey)
            myRptFile = report.PdfFileName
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
        GridViewExportUtil.Export("ConferenceCommittee.xls", Me.ReportGridView)
    End Sub
    Protected Sub ExportButtonCSV_Click(sender As Object, e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("ConferenceCommittee.csv", Me.ReportGridView)
    End Sub

    Public Sub ReportGridView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportGridView.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Example: rpt_no 20005 shows as "5-10", while 20000 and below keep their bound text;
            ' a null rpt_no would make Convert.ToInt32 throw.
            Dim rptNo As Integer = Convert.ToInt32(DataBinder.Eval(e.Row.DataItem, "rpt_no"))
            If rptNo > 20000 Then
                Dim hyperLinkRptno As HyperLink = CType(e.Row.FindControl("HyperLinkRptno"), HyperLink)
                ' Only the link text changes. The sort still uses the raw rpt_no,
                ' so these rows sort after all lower numbers.
                hyperLinkRptno.Text = CStr(rptNo - 20000) + "-10"
            End If
        End If
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
            ' Rebinding raises RowDataBound again for every row, so the rewritten link texts are
            ' applied again after the stylesheet changes.
            ReportGridView.DataBind()
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
            ReportGridView.DataBind()
        End If
    End Sub
End Class
