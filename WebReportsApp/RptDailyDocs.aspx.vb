' Shows a daily documents grid and sends each row's document links to files on the configured
' website. On load it fills in the time stamp, the session title from app settings, a fixed report
' title and the date from the query string. A row command passes the row's first data key to
' Webreports.SetFilenameDD, reads a filename property, and redirects to app setting prefixes
' joined with that filename. The export buttons pass the grid to GridViewExportUtil, and
' RowCreated hides links when their source column is database NULL.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration

Partial Public Class RptDailyDocs
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Turning off caching makes the browser fetch the page again rather than show a stored
        ' copy with an old time stamp.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Dim report As Webreports = New Webreports
        lblDateTime.Text = report.DateTime()
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Daily Documents"
        ' Encoding makes characters such as < in the query value show as text instead of being
        ' read as markup.
        Labeldate.Text = HttpUtility.HtmlEncode(Request.QueryString("date"))

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        ' The checks are separate Ifs, not ElseIf. Response.Redirect with its default arguments
        ' ends the request, so once one branch redirects, the later checks do not run.
        If e.CommandName.CompareTo("CommRptPDF") = 0 Then
            ' The cast expects an ImageButton as the command source. Any other control raising
            ' this command name would throw InvalidCastException.
            Dim clickedImage As ImageButton = CType(e.CommandSource, ImageButton)

            ' Create a GridViewRow object from the cell in
            ' which the clicked image is contained. 
            Dim commRow As GridViewRow = _
                CType(clickedImage.BindingContainer, GridViewRow)

            ' The key is read through the row found from BindingContainer, not from
            ' CommandArgument. Item(0) is the first field listed in DataKeyNames, turned into a
            ' string for SetFilenameDD.
            Dim contentID As String = _
                ReportGridView.DataKeys(commRow.RowIndex).Item(0).ToString()

            Dim commPdfFilename As String
            Dim commReportObj As Webreports = New Webreports
            ' The filename properties read below come from this object after it has been given the
            ' row's key.
            commReportObj.SetFilenameDD(contentID)

            commPdfFilename = commReportObj.CommrptPdfFileName
            Dim hfatypeString As String = "HFA"
            Dim sfatypeString As String = "SFA"


            ' Contains is case sensitive. A name such as "HFA123.pdf" goes under BillsLink, while
            ' "hfa123.pdf" or "CR45.pdf" goes under CommRptLink. Or evaluates both tests, which
            ' only costs a second search.
            If commPdfFilename.Contains(hfatypeString) Or commPdfFilename.Contains(sfatypeString) Then
                ' The URL is plain concatenation with no separators added, so each setting must
                ' carry its own slashes.
                Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & commPdfFilename)
            Else
                Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("CommRptLink") & commPdfFilename)
            End If


        End If

        ' Follows the same path as the PDF branch, but the source is a LinkButton and the HTML
        ' filename is read instead.
        If e.CommandName.CompareTo("CommRptHtml") = 0 Then
            Dim clickedLink2 As LinkButton = CType(e.CommandSource, LinkButton)

            ' Create a GridViewRow object from the cell in
            ' which the clicked image is contained. 
            Dim commRow2 As GridViewRow = _
                CType(clickedLink2.BindingContainer, GridViewRow)

            Dim contentID2 As String = _
                ReportGridView.DataKeys(commRow2.RowIndex).Item(0).ToString()

            Dim commHtmlFilename2 As String
            Dim commHtmlReportObj As Webreports = New Webreports
            commHtmlReportObj.SetFilenameDD(contentID2)

            commHtmlFilename2 = commHtmlReportObj.CommrptHtmlFileName
            Dim hfatypeString2 As String = "HFA"
            Dim sfatypeString2 As String = "SFA"


            If commHtmlFilename2.Contains(hfatypeString2) Or commHtmlFilename2.Contains(sfatypeString2) Then
                Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & commHtmlFilename2)
            Else
                Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("CommRptLink") & commHtmlFilename2)
            End If


        End If

        ' Measure documents always go under BillsLink, with no HFA/SFA test.
        If e.CommandName.CompareTo("MeasurePDF") = 0 Then
            Dim clickedImage3 As ImageButton = CType(e.CommandSource, ImageButton)

            ' Create a GridViewRow object from the cell in
            ' which the clicked image is contained. 
            Dim measureRow As GridViewRow = _
                CType(clickedImage3.BindingContainer, GridViewRow)

            Dim contentID3 As String = _
                ReportGridView.DataKeys(measureRow.RowIndex).Item(0).ToString()

            Dim measurePdfFilename As String
            Dim measureReportObj As Webreports = New Webreports
            measureReportObj.SetFilenameDD(contentID3)

            measurePdfFilename = measureReportObj.MeasurePdfFileName


            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & measurePdfFilename)


        End If

        ' Same as the measure PDF branch, using the HTML filename.
        If e.CommandName.CompareTo("MeasureHtml") = 0 Then
            Dim clickedLink4 As LinkButton = CType(e.CommandSource, LinkButton)

            ' Create a GridViewRow object from the cell in
            ' which the clicked image is contained. 
            Dim measureRow4 As GridViewRow = _
                CType(clickedLink4.BindingContainer, GridViewRow)

            Dim contentID4 As String = _
                ReportGridView.DataKeys(measureRow4.RowIndex).Item(0).ToString()

            Dim measureHtmlFilename As String
            Dim measureReportObj As Webreports = New Webreports
            measureReportObj.SetFilenameDD(contentID4)

            measureHtmlFilename = measureReportObj.MeasureHtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & measureHtmlFilename)


        End If
    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        ' The export is built from the grid as it now stands. "DailyDocs.xls" is only the name
        ' offered for the downloaded file.
        GridViewExportUtil.Export("DailyDocs.xls", Me.ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("DailyDocs.csv", Me.ReportGridView)
    End Sub

    ''' <summary>
    ''' This hides links for rows that have nothing to link to. Only a database NULL counts as
    ''' missing, so an empty string still shows the link. Rows rebuilt from view state on a postback
    ''' carry no data item and are left as they are.
    ''' </summary>
    Protected Sub ReportGridView_RowCreated(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles ReportGridView.RowCreated
        If e.Row.RowType = DataControlRowType.DataRow AndAlso e.Row.DataItem IsNot Nothing Then
            ' DataBinder.Eval returns DBNull.Value for a NULL column, which the Is tests below
            ' compare by reference.
            Dim filename = DataBinder.Eval(e.Row.DataItem, "measure_filename")
            Dim commrpt = DataBinder.Eval(e.Row.DataItem, "commrpt_num")
            If filename Is DBNull.Value Then
                ' FindControl returns Nothing if the row template has no control with this ID, and
                ' setting Visible would then throw.
                Dim lbtnMeasure = e.Row.FindControl("LinkButtonMeasure")
                Dim imagebtnPdf = e.Row.FindControl("ImageButtonPdf")
                lbtnMeasure.Visible = False
                imagebtnPdf.Visible = False
            End If
            ' A NULL report number hides only the comm report PDF link button; no other control in
            ' the row is changed here.
            If commrpt Is DBNull.Value Then
                Dim lbtnCommrptPdf = e.Row.FindControl("LinkButtonCommRptPdf")
                lbtnCommrptPdf.Visible = False
            End If
        End If
    End Sub

End Class
