' Serves the daily documents report page. On load it turns off caching, shows the report time, the
' session title and the HTML-encoded "date" query value. Each grid command takes the clicked row's
' first data key and passes it to Webreports.SetFilenameDD before reading a file name property. It
' then redirects to WebsiteLink, SessionLink and a folder setting joined with that name.
' RowCreated hides the links of rows whose measure file or committee report number is null, and
' two buttons hand the grid to GridViewExportUtil for Excel or CSV output.
Imports System.Data.SqlClient
Imports System.Web.Configuration
Imports Reporting

Partial Class RptDailyDocs
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' NoCache marks the response as not reusable by browsers or proxies, so each request to
        ' this page is built fresh.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)

        Dim report As New Webreports

        lblDateTime.Text = report.DateTime

        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Daily Documents"
        ' The query value is user-supplied, so it is HTML-encoded before it goes into the label,
        ' and any markup in it shows as plain text.
        Labeldate.Text = Server.HtmlEncode(Request.QueryString("date"))
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        'LinkButtons and Pdf Events
        If e.CommandName.CompareTo("CommRptPDF") = 0 Then
            ' Retrieve the row that contains the selected button.
            Dim ImgButton As ImageButton = CType(e.CommandSource, ImageButton)
            ' For a button inside a template field, BindingContainer is the enclosing GridViewRow,
            ' so its RowIndex selects the matching entry in DataKeys without needing a
            ' CommandArgument.
            Dim row As GridViewRow = CType(ImgButton.BindingContainer, GridViewRow)
            ' Retrieve the value of the first cell of the row.
            Dim DailyDocReportNum As String = ReportGridView.DataKeys(row.RowIndex)(0).ToString()

            Dim report As New Webreports
            ' SetFilenameDD must run before the file name properties are read, because they are
            ' taken from the same Webreports instance straight after.
            report.SetFilenameDD(DailyDocReportNum)

            Dim Filename As String = report.CommrptPdfFileName
            Dim hfaType As String = "HFA"
            Dim sfaType As String = "SFA"
            ' The folder is chosen by the file name. A name containing "HFA" or "SFA" goes under
            ' BillsLink, and any other name goes under CommRptLink. The match is case-sensitive,
            ' so a name holding only "hfa" takes the CommRptLink path. Or is not short-circuited,
            ' so both Contains calls always run.
            If Filename.Contains(hfaType) Or Filename.Contains(sfaType) Then
                Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & _
                WebConfigurationManager.AppSettings("SessionLink") & _
                WebConfigurationManager.AppSettings("BillsLink") & _
                 Filename)
            Else
                Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & _
                                  WebConfigurationManager.AppSettings("SessionLink") & _
                                  WebConfigurationManager.AppSettings("CommRptLink") & _
                                   Filename)
            End If
        End If

        'LinkButtons and html Events
        If e.CommandName.CompareTo("CommRptHtml") = 0 Then
            ' Retrieve the row that contains the selected button.
            Dim LinkButton1 As LinkButton = CType(e.CommandSource, LinkButton)
            Dim row As GridViewRow = CType(LinkButton1.BindingContainer, GridViewRow)
            ' Retrieve the value of the first cell of the row.
            Dim DailyDocReportNum As String = ReportGridView.DataKeys(row.RowIndex)(0).ToString()

            Dim report As New Webreports
            report.SetFilenameDD(DailyDocReportNum)

            Dim CommrptHtmlFilename As String = report.CommrptHtmlFileName

            Dim hfaType As String = "HFA"
            Dim sfaType As String = "SFA"
            ' This uses the same HFA/SFA folder rule as the PDF branch, applied to the HTML file
            ' name.
            If CommrptHtmlFilename.Contains(hfaType) Or CommrptHtmlFilename.Contains(sfaType) Then
                Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & _
                WebConfigurationManager.AppSettings("SessionLink") & _
                WebConfigurationManager.AppSettings("BillsLink") & _
                CommrptHtmlFilename)
            Else
                Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & _
                                  WebConfigurationManager.AppSettings("SessionLink") & _
                                  WebConfigurationManager.AppSettings("CommRptLink") & _
                                  CommrptHtmlFilename)
            End If
        End If


        ' The measure branches skip the HFA/SFA test and always use the BillsLink folder.
        If e.CommandName.CompareTo("MeasurePDF") = 0 Then
            ' Retrieve the row that contains the selected button.
            Dim ImgButton As ImageButton = CType(e.CommandSource, ImageButton)
            Dim row As GridViewRow = CType(ImgButton.BindingContainer, GridViewRow)
            ' Retrieve the value of the first cell of the row.
            Dim DailyDocReportNum As String = ReportGridView.DataKeys(row.RowIndex)(0).ToString()

            Dim report As New Webreports

            report.SetFilenameDD(DailyDocReportNum)

            Dim MeasurePdfFileName As String = report.MeasurePdfFileName

            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & _
            WebConfigurationManager.AppSettings("SessionLink") & _
            WebConfigurationManager.AppSettings("BillsLink") & _
             MeasurePdfFileName)
        End If

        'LinkButtons and html Events
        If e.CommandName.CompareTo("MeasureHtml") = 0 Then
            ' Retrieve the row that contains the selected button.
            Dim LinkButton1 As LinkButton = CType(e.CommandSource, LinkButton)
            Dim row As GridViewRow = CType(LinkButton1.BindingContainer, GridViewRow)
            ' Retrieve the value of the first cell of the row.
            Dim DailyDocReportNum As String = ReportGridView.DataKeys(row.RowIndex)(0).ToString()

            Dim report As New Webreports
            report.SetFilenameDD(DailyDocReportNum)

            Dim MeasureHtmlFilename As String = report.MeasureHtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & _
            WebConfigurationManager.AppSettings("SessionLink") & _
            WebConfigurationManager.AppSettings("BillsLink") & _
              MeasureHtmlFilename)
        End If

    End Sub
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        ' The exported file names are fixed, so every download from this page gets the same name.
        GridViewExportUtil.Export("DailyDocs.xls", ReportGridView)
    End Sub
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("DailyDocs.csv", ReportGridView)
    End Sub
    Protected Sub ReportGridView_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles ReportGridView.RowCreated

        ' Header, footer and pager rows carry no data item, nor do data rows rebuilt from view state
        ' on a postback, so only data rows being bound are checked.
        If e.Row.RowType = DataControlRowType.DataRow AndAlso e.Row.DataItem IsNot Nothing Then
            ' DataBinder.Eval reads the named column from the row's data item, and a database null
            ' comes back as DBNull.Value rather than Nothing.
            Dim measure As Object = DataBinder.Eval(e.Row.DataItem, "measure_filename")
            Dim commrpt As Object = DataBinder.Eval(e.Row.DataItem, "commrpt_num")

            ' With no measure file there is nothing to link, so both the measure link and its PDF
            ' image button are hidden together.
            If measure Is DBNull.Value Then
                Dim ButtonMeasure As Control = e.Row.FindControl("LinkButtonMeasure")
                Dim ImagePdf As Control = e.Row.FindControl("ImageButtonPdf")
                ButtonMeasure.Visible = False
                ImagePdf.Visible = False
            End If


            ' A null committee report number hides only the LinkButtonCommRptPdf control in the
            ' row.
            If commrpt Is DBNull.Value Then

                Dim ButtonCommRpt As Control = e.Row.FindControl("LinkButtonCommRptPdf")
                ButtonCommRpt.Visible = False
            End If

        End If

    End Sub
End Class
