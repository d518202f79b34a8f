' Shows the Senate committee report grid. It is sorted ascending by rpt_no on the first request,
' and the session title and time labels are set on every load. The pdfLink and htmlLink row
' commands both map the clicked row's data key to a measure key and redirect to the bills URL
' built from settings; they differ only in using PdfFileName or HtmlFileName. While rows bind,
' report numbers above 20000 are rewritten for display. A radio list swaps the stylesheet and
' rebinds, and the export buttons hand the grid to GridViewExportUtil.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web.Configuration

Partial Public Class RptStandingCommitteeS
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Sorting only on the first request keeps postbacks from resetting a sort chosen later.
        If Not Page.IsPostBack Then
            ReportGridView.Sort("rpt_no", SortDirection.Ascending)
        End If

        Dim Report As New Webreports
        lblDateTime.Text = Report.DateTime()

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Senate Committee Reports"
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim measureKey As Integer
            Dim Filename As String

            ' CommandArgument is the row index, and that row's data key is the measure key.
            measureKey = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)

            Dim Report As New Webreports
            Report.SetFilename(measureKey)
            Filename = Report.PdfFileName

            ' Response.Redirect ends the response by default, so after a pdfLink redirect the
            ' htmlLink check below is not reached.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + Filename)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim measureKey As Integer
            Dim Filename As String

            measureKey = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)

            Dim Report As New Webreports
            Report.SetFilename(measureKey)
            Filename = Report.HtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + Filename)
        End If
    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("SenateStandComm.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("SenateStandComm.csv", ReportGridView)
    End Sub

    Public Sub ReportGridView_RowDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportGridView.RowDataBound

        If (e.Row.RowType = DataControlRowType.DataRow) Then
            Dim rptNo As Integer

            ' A DBNull or non-numeric rpt_no makes Convert.ToInt32 throw while the row binds.
            rptNo = Convert.ToInt32(DataBinder.Eval(e.Row.DataItem, "rpt_no"))

            ' Numbers over 20000 are shown as the remainder with a -10 suffix, so 20015 becomes
            ' 15-10 in the fourth cell (index 3). Numbers up to 20000 keep the bound text.
            If rptNo > 20000 Then
                e.Row.Cells(3).Text = CStr(rptNo - 20000) + "-10"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only the values Show and Hide change anything. Each swaps the stylesheet link's Href and
    ''' rebinds the grid, so RowDataBound runs again for every row.
    ''' </summary>
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
            ReportGridView.DataBind()
        End If

        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
            ReportGridView.DataBind()
        End If

    End Sub
End Class
