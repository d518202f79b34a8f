' Builds the constitutional-amendment report page: Page_Load fills the titles, lblDateTime's Load
' handler shows a Webreports timestamp, and grid row commands turn a row's data key into a bill
' document link. Button handlers run on postback after Page_Load, so ReportTitle is already set
' when the export reads it.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration


Partial Class More_Reports_conam_rpt
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ReportTitle.Text = "Constitutional Amendment Bills that Passed in Final Form"
        ' A missing SessionTitle key leaves the label empty.
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
    End Sub

    Protected Sub lblDateTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateTime.Load
        Dim report As New Webreports
        lblDateTime.Text = report.DateTime
    End Sub

    Protected Sub ButtonHome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonHome.Click
        Response.Redirect("~/")
    End Sub
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        If e.CommandName.CompareTo("pdfLink") = 0 Then

            Dim pdffilename As String
            Dim measureKey As Integer
            Dim report As Webreports
            ' Get measure id
            measureKey = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            report = New Webreports
            ' The key is the DataKeys value of the row whose index arrives as CommandArgument,
            ' e.g. "2" reads DataKeys(2); SetFilename runs before PdfFileName is read.
            report.SetFilename(measureKey)
            pdffilename = report.PdfFileName

            ' Settings and file name are joined with no separator added, so the configured values
            ' must carry their own slashes; Redirect ends the response, so the htmlLink test is
            ' not reached.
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
            htmlfilename = report.HtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + htmlfilename)
        End If

    End Sub
    
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click

        ' Yields e.g. "Constitutional Amendment Bills that Passed in Final Form.xls".
        GridViewExportUtil.Export(ReportTitle.Text + ".xls", ReportGridView)

    End Sub
    
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        ' Any other value keeps the current stylesheet.
        If (RadioButtonListChangeCSS.SelectedValue = "Show") Then
            stylesheet.Href = "reports_style.css"
        End If
        If (RadioButtonListChangeCSS.SelectedValue = "Hide") Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
