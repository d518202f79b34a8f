' Shows the detail page for one measure and turns each link button into a redirect built from the
' billtype and billnumber query-string values. Page_Load looks the measure up through WebInfo and
' sends the user to a not-found page when it is absent. It then fills the title labels. The click
' handlers rebuild their URLs by joining AppSettings prefixes with the same two values, so every
' handler needs both keys in the request. The measure and PDF handlers repeat the WebInfo lookup
' to get stored file names instead of building them from the query string.
Imports Reporting

Partial Class Reports_measure_indiv
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Get information about individual measure
        ' -----------------------------------------
        Dim billInfo As WebInfo = New WebInfo()

        ' Webreports is used here only for the timestamp set in the Finally block.
        Dim web As Webreports = New Webreports()

        Try

            ' Search for the bill in the tables
            ' ---------------------------------
            billInfo.BillType = Request.QueryString("billtype")
            ' CInt throws when billnumber is missing or not numeric; the Catch below then shows a
            ' requery message in the footer, and LinkButtonMeasure keeps no measure name.
            billInfo.Number = CInt(Request.QueryString("billnumber"))
            If billInfo.Exists() = False Then
                Response.Redirect("noexist.htm") ' Added a new page to look better
            End If
            ' The link text and the footer both show the same full name returned by the lookup.
            LinkButtonMeasure.Text = billInfo.FullFilename
            ReportTitleFooter.Text = billInfo.FullFilename        ' Bottom of Page title
        Catch
            ReportTitleFooter.Text = "Please go back and requery"
        Finally
            ' Finally runs on success and on failure, so the timestamp and session title are
            ' filled even when the query string is bad.
            Me.lblDateTime.Text = web.DateTime()
            SessionTitle.Text = System.Web.Configuration.WebConfigurationManager.AppSettings("SessionTitle")
        End Try

        ' This link sits outside the Try and uses the raw query-string values rather than the
        ' parsed number, so it is set even when the lookup failed; billtype HB with billnumber 12
        ' gives the keyword HB12.
        HyperLinkMedia.NavigateUrl = "http://olelo.granicus.com/ViewSearchResults.php?keywords=" & Request.QueryString("billtype") & Request.QueryString("billnumber") & "&view_id=13"

    End Sub

    ' ----------------------------------------------------------
    '   Testimony
    ' ----------------------------------------------------------
    Protected Sub LinkButtonTestimony_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonTestimony.Click
        ' The type and number are appended straight after the status prefix, so HB and 12 give the
        ' prefix, then HB12, then the flags; showtestimony selects the testimony section and
        ' currpage starts at page 1.
        Dim filename As String = System.Web.Configuration.WebConfigurationManager.AppSettings("GetStatusLink") & Request.QueryString("billtype") & Request.QueryString("billnumber") & "&showtestimony=on&currpage=1"
        Response.Redirect(filename)
    End Sub

    ' ----------------------------------------------------------
    '   Committee Reports
    ' ----------------------------------------------------------
    Protected Sub LinkButtonCommRpts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonCommrpts.Click
        ' Follows the same URL pattern as the testimony handler and differs only in the section
        ' flag.
        Dim filename As String = System.Web.Configuration.WebConfigurationManager.AppSettings("GetStatusLink") & Request.QueryString("billtype") & Request.QueryString("billnumber") & "&showcommrpt=on&currpage=1"
        Response.Redirect(filename)
    End Sub

    ' ------------------------------
    '   Measure
    ' ------------------------------
    Protected Sub LinkButtonMeasure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonMeasure.Click
        Dim filename As String
        Dim objInfo As WebInfo
        ' Determine filename for bill   
        ' --------------------------
        objInfo = New WebInfo()
        objInfo.BillType = Request.QueryString("billtype")
        ' This handler has no Try, so a missing or non-numeric billnumber raises an unhandled
        ' exception here instead of showing the requery message.
        objInfo.Number = CInt(Request.QueryString("billnumber"))
        ' The result of Exists is discarded, so the redirect happens whether or not the measure
        ' was found; the call only comes before the HtmlFilename read, in the same order as
        ' Page_Load.
        objInfo.Exists()
        filename = objInfo.HtmlFilename

        ' The final URL is three AppSettings prefixes (website, session, bills) followed by the
        ' stored file name.
        Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & filename)

    End Sub

    ' ------------------------------
    '   Measure Prev Versions
    ' ------------------------------
    Protected Sub LinkButtonMeasurePrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonMeasurePrev.Click
        ' Previous versions use the status page with the text section flag.
        Dim filename As String = System.Web.Configuration.WebConfigurationManager.AppSettings("GetStatusLink") & Request.QueryString("billtype") & Request.QueryString("billnumber") & "&showtext=on&currpage=1"
        Response.Redirect(filename)
    End Sub

    ' ------------------------------
    '   Link button for the RSS Feed
    ' ------------------------------
    Protected Sub LinkbuttonRSS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonRSS.Click
        ' The feed URL adds an rss folder to the website and session prefixes, with a file named
        ' from type and number, such as rss/HB12.xml.
        Dim filename As String = System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & "rss/" & Request.QueryString("billtype") & Request.QueryString("billnumber") & ".xml"
        Response.Redirect(filename)
    End Sub

    ' ------------------------------
    '   Link button for the PDF
    ' ------------------------------
    Protected Sub LinkButtonPDF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonPDF.Click
        Dim filename As String
        Dim objInfo As WebInfo
        ' Determine filename for bill   
        ' --------------------------
        objInfo = New WebInfo()
        objInfo.BillType = Request.QueryString("billtype")
        objInfo.Number = CInt(Request.QueryString("billnumber"))
        objInfo.Exists()
        ' Uses the same lookup and the same three prefixes as LinkButtonMeasure_Click; only the
        ' PdfFilename property differs.
        filename = objInfo.PdfFilename

        Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("WebsiteLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("SessionLink") & System.Web.Configuration.WebConfigurationManager.AppSettings("BillsLink") & filename)

    End Sub

    ' --------------------------------
    '   Link button for the 
    '   Hearing Notices
    ' --------------------------------
    Protected Sub LinkButtonHearings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkButtonHearings.Click
        ' The hearing prefix gets type and number appended with no section or page flags.
        Dim filename As String = System.Web.Configuration.WebConfigurationManager.AppSettings("GetHearingLink") & Request.QueryString("billtype") & Request.QueryString("billnumber")
        Response.Redirect(filename)
    End Sub

End Class
