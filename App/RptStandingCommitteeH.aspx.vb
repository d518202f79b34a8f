' Shows House committee reports in a sortable grid and lets the user open a row's document, export
' the grid, or switch stylesheets. Page_Load sets the first sort and the header labels, and
' RowDataBound relabels report numbers as the rows bind. RowCommand turns a clicked row's data key
' into a document file name through Webreports and redirects to it under links built from app
' settings.
Imports System.Data.SqlClient
Imports System.Web.UI.DataBinder
Imports System.Web.Configuration

Partial Class RptStandingCommitteeH
    Inherits System.Web.UI.Page

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property


    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (Page.IsPostBack) Then
            ' The sort runs on the first request alone and sets the initial order by rpt_no; on
            ' postbacks the grid keeps its current sort, so a column the user chose is not reset.
            ReportGridView.Sort("rpt_no", SortDirection.Ascending)
        End If
        Dim report As New Webreports
        lblDateTime.Text = report.DateTime()
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "House Committee Reports"
    End Sub
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' CommandArgument holds the clicked row's index, which picks that row's data key as
            ' the measure key.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim wr As New Webreports
            wr.SetFilename(measureKey)
            Dim fileName As String = wr.PdfFileName
            ' The URL joins three app settings and the file name with no separator added, so the
            ' settings must carry their own slashes.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim wr As New Webreports
            wr.SetFilename(measureKey)
            Dim fileName As String = wr.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("HouseStandComm.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("HouseStandComm.csv", ReportGridView)
    End Sub

    Public Sub ReportGridView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportGridView.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim num As Integer = Convert.ToInt32(DataBinder.Eval(e.Row.DataItem, "rpt_no"))
            ' Report numbers above 20000 show the amount over 20000 plus a -10 suffix, so 20015
            ' displays as 15-10; numbers up to 20000 keep their bound text.
            If num > 20000 Then
                Dim HyperLinkRptno As HyperLink = CType(e.Row.FindControl("HyperLinkRptno"), HyperLink)
                HyperLinkRptno.Text = CStr(num - 20000) & "-10"
            End If
        End If
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' Each choice swaps the page's stylesheet link and rebinds the grid; a value other than
        ' Show or Hide leaves both unchanged.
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
