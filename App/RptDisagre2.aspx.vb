' Backs a report grid of Senate measures with House drafts the Senate disagreed to: Page_Load
' sorts the grid on first display and refreshes the timestamp and titles, row commands turn a
' row's data key into a bill document URL, and two handlers export the grid as .xls or .csv.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration


Partial Class RptDisagreeS
    Inherits System.Web.UI.Page

  
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sorting only on the first request leaves a sort the user picks later in place across
        ' postbacks; rows order by type, then number.
        If Not Page.IsPostBack Then
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If
        Dim report As New Webreports
        lblDateTime.Text = report.DateTime

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Senate Measures with a House Draft Disagreed to by the Senate"
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        If e.CommandName.CompareTo("pdfLink") = 0 Then

            Dim pdffilename As String
            Dim measureKey As Integer
            Dim report As Webreports
            ' Get measure id
            measureKey = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            ' CommandArgument carries the row index, so "0" reads the first row's data key;
            ' SetFilename runs before PdfFileName is read.
            report = New Webreports
            report.SetFilename(measureKey)
            pdffilename = report.PdfFileName

            ' Settings and file name are concatenated as is, so separators must live in the
            ' settings; Redirect ends the response, so the htmlLink test is skipped.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + pdffilename)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim htmlfilename As String
            Dim measureKey As Integer
            Dim report As Webreports
            ' Get measure id
            measureKey = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            report = New Webreports
            report.SetFilename(measureKey)
            ' Same lookup as the PDF branch, reading the HTML name instead.
            htmlfilename = report.HtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + htmlfilename)
        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click

        ' Both exports share the fixed name SenateDisagree, differing only in extension.
        GridViewExportUtil.Export("SenateDisagree.xls", ReportGridView)

    End Sub
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click

        GridViewExportUtil.ExportCsv("SenateDisagree.csv", ReportGridView)

    End Sub


    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' Other values leave the stylesheet unchanged.
        If (RadioButtonListChangeCSS.SelectedValue = "Show") Then
            stylesheet.Href = "reports_style.css"
        End If
        If (RadioButtonListChangeCSS.SelectedValue = "Hide") Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
