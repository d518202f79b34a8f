' Serves the report of Senate measures with a House draft disagreed to by the Senate. The first
' request sorts the grid by type, then number, and every load sets the date/time text, the session
' title and the report title. The pdfLink and htmlLink row commands map the clicked row to a
' measure key and redirect to that measure's PDF or HTML file. The export buttons pass the grid to
' GridViewExportUtil, and a radio list swaps the page stylesheet.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class RptDisagreeS

    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The sort runs only on the first request, so on postbacks the grid keeps whatever sort it
        ' holds, including one the user picked; sorting on every load would reset it.
        If Not Page.IsPostBack Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        ' display current date/time
        Dim Report As New Webreports
        lblDateTime.Text = Report.DateTime

        SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings("SessionTitle")

        ReportTitle.Text = "Senate Measures with a House Draft Disagreed to by the Senate"
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        'Pdf LINK
        If e.CommandName.CompareTo("pdfLink") = 0 Then

            Dim index As Int32 = Convert.ToInt32(e.CommandArgument)
            ' DataKeys is indexed by the row position passed as CommandArgument, and its key value
            ' is taken as the integer measure key; a key that isn't numeric makes Convert.ToInt32
            ' throw.
            Dim measureKey As Int32 = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim PdfFileName As String
            Dim Report As New Webreports
            Report.SetFilename(measureKey)
            PdfFileName = Report.PdfFileName

            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & PdfFileName)
        End If

        'html LINK
        If e.CommandName.CompareTo("htmlLink") = 0 Then

            Dim index As Int32 = Convert.ToInt32(e.CommandArgument)
            Dim measureKey As Int32 = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim HtmlFileName As String
            Dim Report As New Webreports
            Report.SetFilename(measureKey)
            HtmlFileName = Report.HtmlFileName

            Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & HtmlFileName)
        End If
    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("SenateDisagree.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("SenateDisagree.csv", ReportGridView)
    End Sub

    ''' <summary>
    ''' Only the values Show and Hide change the linked stylesheet; any other selected value leaves
    ''' its current Href as it is.
    ''' </summary>
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If

        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub


End Class
