' Builds the page for one measure, identified by the billtype and billnumber query values.
' Page_Load checks that pair, looks the measure up through WebInfo, fills the title labels, and
' sets the media and PDF links. Each button handler builds a target URL from the same two query
' values joined with app settings, then redirects there. No state is kept between requests, so
' every handler rereads the query string. Page_Load and LinkButtonMeasure_Click both set BillType
' and Number and call Exists before reading a filename from WebInfo.
Imports System.Data.SqlClient
Imports System.Web.Configuration
Imports Reporting

Partial Class Reports_measure_indiv
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim objWebInfo As New WebInfo
        Dim objWebReport As New Webreports
        Dim Type As String = Request.QueryString("billtype")
        Dim Number As String = Request.QueryString("billnumber")

        ' Val reads a missing, empty or non-numeric billnumber as 0; And evaluates both sides.
        If Type = "None" And Val(Number) = 0 Then
            ' Response.Redirect with one argument ends the response, so the rest of Page_Load does
            ' not run for this request.
            Response.Redirect("infobriefing.htm")
        End If

        Try

            objWebInfo.BillType = Request.QueryString("billtype")
            ' CInt throws on an empty or non-numeric billnumber, which sends control to the Catch
            ' below instead of filling the titles.
            objWebInfo.Number = CInt(Request.QueryString("billnumber"))
            If Not objWebInfo.Exists Then Response.Redirect("noexist.htm")
            LinkButtonMeasure.Text = objWebInfo.FullFilename
            ReportTitleFooter.Text = objWebInfo.FullFilename

        Catch
            ReportTitleFooter.Text = "Please go back and requery"

        Finally
            ' Finally sets the date and session title whether the lookup succeeded or failed.
            lblDateTime.Text = objWebReport.DateTime
            SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        End Try

        ' The keywords value is type and number joined with no separator, so billtype HB and
        ' billnumber 12 give keywords=HB12.
        HyperLinkMedia.NavigateUrl = "http://olelo.granicus.com/ViewSearchResults.php?keywords=" + Request.QueryString("billtype") + Request.QueryString("billnumber") + "&view_id=46"

        'Letting Reporting portion find the file
        Dim objWebInfo2 As New WebInfo
        objWebInfo2.BillType = Request.QueryString("billtype")
        objWebInfo2.Number = CInt(Request.QueryString("billnumber"))
        ' Page_Load repeats the BillType, Number and Exists order used above before it reads
        ' PdfFilename.
        objWebInfo2.Exists()

        Dim filename As String
        filename = objWebInfo2.PdfFilename
        ' The PDF URL is four parts joined in order: WebsiteLink, SessionLink, BillsLink, then the
        ' file name.
        HyperLinkPDF.NavigateUrl = WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + filename

    End Sub

    Protected Sub LinkButtonTestimony_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonTestimony.Click
        ' The status handlers differ only in the flag appended after type and number, here
        ' showtestimony.
        Dim hyper As String = WebConfigurationManager.AppSettings("GetStatusLink") + Request.QueryString("billtype") + Request.QueryString("billnumber") + "&showtestimony=on&currpage=1"
        Response.Redirect(hyper)
    End Sub

    Protected Sub LinkButtonCommRpts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonCommrpts.Click
        Dim hyper As String = WebConfigurationManager.AppSettings("GetStatusLink") + Request.QueryString("billtype") + Request.QueryString("billnumber") + "&showcommrpt=on&currpage=1"
        Response.Redirect(hyper)
    End Sub

    Protected Sub LinkButtonMeasure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonMeasure.Click
        Dim objWebInfo As New WebInfo
        Dim filename As String
        objWebInfo.BillType = Request.QueryString("billtype")
        objWebInfo.Number = CInt(Request.QueryString("billnumber"))
        ' Exists is called before HtmlFilename is read, the same order Page_Load uses before it
        ' reads PdfFilename.
        objWebInfo.Exists()
        filename = objWebInfo.HtmlFilename

        Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + WebConfigurationManager.AppSettings("BillsLink") + filename)
    End Sub

    Protected Sub LinkButtonMeasurePrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonMeasurePrev.Click
        Dim hyper As String = WebConfigurationManager.AppSettings("GetStatusLink") + Request.QueryString("billtype") + Request.QueryString("billnumber") + "&showtext=on&currpage=1"
        Response.Redirect(hyper)
    End Sub

    Protected Sub LinkbuttonRSS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonRSS.Click
        Dim filename As String
        ' For HB and 12 this gives WebsiteLink plus SessionLink plus rss/HB12.xml.
        filename = WebConfigurationManager.AppSettings("WebsiteLink") + WebConfigurationManager.AppSettings("SessionLink") + "rss/" + Request.QueryString("billtype") + Request.QueryString("billnumber") + ".xml"
        Response.Redirect(filename)
    End Sub

    Protected Sub LinkButtonHearings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonHearings.Click
        Dim hyper As String = WebConfigurationManager.AppSettings("GetHearingLink") + Request.QueryString("billtype") + Request.QueryString("billnumber")
        Response.Redirect(hyper)
    End Sub

    Protected Sub LinkButtonSubmitTestimony_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonSubmitTestimony.Click
        ' This is a site-relative path, so billtype HB and billnumber 12 give
        ' /emailtestimony?measure=HB12.
        Response.Redirect("/emailtestimony?measure=" + Request.QueryString("billtype") + Request.QueryString("billnumber"))
    End Sub
End Class
