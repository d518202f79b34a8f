' Shows a grid of Senate committee reports. It sorts the grid by report number on the first
' request only, and sets the date, session title and heading on every request. A row command maps
' the clicked row's data key to a PDF or HTML file name through Webreports and redirects to a URL
' joined from three app settings. Row binding rewrites large report numbers in the fourth cell,
' the export buttons hand the grid to GridViewExportUtil, and a radio list switches the stylesheet
' and rebinds.
Imports Microsoft.VisualBasic

Public Class RptStandingCommitteeS
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then
            ' sort the grid for the first time in ascending order by report number
            Me.ReportGridView.Sort("rpt_no", SortDirection.Ascending)
        End If

        ' display date time on webpage
        Dim report As Webreports = New Webreports  ' datetime form shared global library
        Me.lblDateTime.Text = report.DateTime()

        Me.SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings("SessionTitle")
        Me.ReportTitle.Text = "Senate Committee Reports"

    End Sub

    ''' <summary>
    ''' The two branches differ only in which file name property is read. Response.Redirect ends the
    ''' response by default, so a matched command never falls through to the second check.
    ''' </summary>
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        If (e.CommandName.CompareTo("pdfLink") = 0) Then

            Dim filenumber As Integer = 0
            Dim filename As String

            ' The command argument serves as the row index into DataKeys, so a value that is not a
            ' valid index throws.
            filenumber = Convert.ToInt32(Me.ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)

            ' look up the report file name
            Dim filenameRecord As Webreports = New Webreports
            filenameRecord.SetFilename(filenumber)

            filename = filenameRecord.PdfFileName

            ' The parts are joined with no separator added between them.
            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") + System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") + System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") + filename)
        End If

        If (e.CommandName.CompareTo("htmlLink") = 0) Then

            Dim filenumber As Integer = 0
            Dim filename As String

            filenumber = Convert.ToInt32(Me.ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)

            ' look up the report file name
            Dim filenameRecord As Webreports = New Webreports
            filenameRecord.SetFilename(filenumber)

            filename = filenameRecord.HtmlFileName

            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") + System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") + System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") + filename)
        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles ExportButton.Click
        GridViewExportUtil.Export("SenateStandComm.xls", Me.ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) _
            Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("SenateStandComm.csv", Me.ReportGridView)
    End Sub

    Public Sub ReportGridView_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportGridView.RowDataBound

        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Retrieve the system ID from the DataRow.
            Dim rptNo As Integer = Convert.ToInt32(DataBinder.Eval(e.Row.DataItem, "rpt_no"))

            ' A number above 20000 becomes its amount over 20000 plus "-10", so 20003 shows as
            ' "3-10". Writing Cells(3).Text replaces whatever the fourth column rendered for that
            ' row.
            If (rptNo > 20000) Then

                e.Row.Cells(3).Text = CStr(rptNo - 20000) + "-10"
            End If

        End If

    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' An unmatched value changes nothing. The rebind after each switch reruns RowDataBound so
        ' the rewritten numbers are kept.
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            Me.stylesheet.Href = "reports_style.css"
            Me.ReportGridView.DataBind()
        End If

        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            Me.stylesheet.Href = "hidedesc.css"
            Me.ReportGridView.DataBind()
        End If
    End Sub
End Class
