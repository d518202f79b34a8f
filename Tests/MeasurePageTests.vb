Imports System.Globalization
Imports System.Net

''' <summary>
''' The pages for one measure (measure_indiv, quickfind) and for the daily documents and interim
''' notices, in both editions, over HTTP against the running stack.
''' </summary>
Public Class MeasurePageTests

    <Theory>
    <InlineData("/WebReportsApp")>
    <InlineData("/App")>
    Public Sub MeasureShowsItsDetailsIntroducersAndStatusAndOpensItsText(app As String)
        Dim path = app & "/measure_indiv.aspx?billtype=HB&billnumber=12"
        Dim page = Html(path)
        AssertReport(page, "HB12 HD1 SD1 CD1")
        Assert.Contains("RELATING TO TAXATION.", page)
        Assert.Contains("AKANA, CHUN", page)
        ' Status rows render as chamber, date and action cells in that order, and the match is on
        ' the exact cell markup.
        Assert.Contains("<td>H</td><td>1/20/2027</td><td>Introduced and Pass First Reading.</td>", page)
        Assert.Contains("<td>S</td><td>3/10/2027</td><td>Passed Third Reading.</td>", page)
        ' The measure link posts back and redirects to the bills folder with the HTML file of the
        ' last draft, CD1.
        Assert.Equal(Bills & "HB12_CD1_.htm", Location(PostBack(path, page, "LinkButtonMeasure")))
    End Sub

    <Theory>
    <InlineData("/WebReportsApp")>
    <InlineData("/App")>
    Public Sub MeasureWithANonNumericNumberIsAServerError(app As String)
        Dim response = Request(app & "/measure_indiv.aspx?billtype=HB&billnumber=abc")
        ' A non-numeric number is not caught by the page; the response is a 500 whose body names
        ' FormatException.
        Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode)
        Assert.Contains("System.FormatException", response.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub NoneTypeWithAnEmptyNumberOpensTheInfoBriefing()
        ' This redirect is checked in the WebReportsApp edition only.
        Assert.Equal("/WebReportsApp/infobriefing.htm", Location(Request("/WebReportsApp/measure_indiv.aspx?billtype=None&billnumber=")))
    End Sub

    <Theory>
    <InlineData("/WebReportsApp")>
    <InlineData("/App")>
    Public Sub QuickFindSendsAKnownMeasureToItsPage(app As String)
        ' The query is matched regardless of case and split into type and number for the measure
        ' page's query string.
        Assert.Equal(app & "/measure_indiv.aspx?billtype=HB&billnumber=12", Location(Request(app & "/quickfind.aspx?query=hb12")))
    End Sub

    <Theory>
    <InlineData("/WebReportsApp")>
    <InlineData("/App")>
    Public Sub QuickFindSendsAnUnknownMeasureToNoExist(app As String)
        Dim target = Location(Request(app & "/quickfind.aspx?query=SB999"))
        Assert.Equal(app & "/noexist.htm", target)
        Assert.Contains("does not exist", Html(target))
    End Sub

    <Theory>
    <InlineData("/WebReportsApp")>
    <InlineData("/App")>
    Public Sub DailyDocsInputStartsAtTodayAndSendsTheChoiceToTheReport(app As String)
        Dim path = app & "/DailyDocsInput.aspx"
        Dim page = Html(path)
        Dim form = FormOf(page)
        ' The box must show today in M/d/yyyy with no leading zeros, whatever the server culture.
        Assert.Equal(Date.Today.ToString("M/d/yyyy", CultureInfo.InvariantCulture), form("TextBoxDate"))
        form("TextBoxDate") = "1/20/2027"
        ' Removing the checkbox field mimics an unchecked box, which browsers leave out of the
        ' post, so the redirect carries resos=False.
        form.Remove("CheckBoxResos")
        ' Posting the button's name is what raises its click event on the server.
        form("ButtonSubmit") = "Submit"
        Assert.Equal(app & "/RptDailyDocs.aspx?date=1/20/2027&bills=True&resos=False&other=True", Location(Request(path, form)))
        ' A date that is no date stays on the page with the validator's message.
        form("TextBoxDate") = "2/30/2027"
        ' February 30 fits the pattern but is no real date, so the validator refuses it and the
        ' page answers 200 instead of redirecting.
        Dim refused = Request(path, form)
        Assert.Equal(HttpStatusCode.OK, refused.StatusCode)
        Assert.Contains("Enter the date as m/d/yyyy", refused.Content.ReadAsStringAsync().Result)
    End Sub

    <Theory>
    <InlineData("/WebReportsApp")>
    <InlineData("/App")>
    Public Sub DailyDocsListsTheCheckedKindsOfTheDayOpensAReportAndExports(app As String)
        Dim path = app & "/RptDailyDocs.aspx?date=1/20/2027&bills=True&resos=False&other=True"
        Dim page = Html(path)
        AssertReport(page, "Daily Documents")
        For Each expected In {">HB12<", ">SB7<", ">HSCR101<", ">HFA SSCR201<", ">Order of the Day<"}
            Assert.Contains(expected, page)
        Next
        Assert.DoesNotContain("HR3", page)
        ' The Other row has no measure file, so it shows no measure link and no PDF images.
        Assert.Equal(2, page.Split({"$LinkButtonMeasure&#39;"}, StringSplitOptions.None).Length - 1)
        ' Four images across the two measure rows means two on each.
        Assert.Equal(4, page.Split({"<input type=""image"""}, StringSplitOptions.None).Length - 1)
        ' The fourth image is SB7's committee report PDF, an HFA file served from the bills folder.
        Assert.Equal(Bills & "SB7_HFA_.pdf", Location(ClickImage(path, page, 3)))
        Dim csv = Download(Press(path, page, "ExportButtonCSV"), "DailyDocs.csv")
        ' Every field, the last included, is followed by a comma and a space, and the Other row
        ' leaves measure and report empty; the split drops empty lines.
        Assert.Equal({"Category, Measure, Title, Committee Report, ",
                      "Bills, HB12, RELATING TO TAXATION., HSCR101, ",
                      "Bills, SB7, RELATING TO WATER., HFA SSCR201, ",
                      "Other, , Order of the Day, , "},
                     csv.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Theory>
    <InlineData("/WebReportsApp")>
    <InlineData("/App")>
    Public Sub InterimNoticesLinkEachNoticeToItsPdf(app As String)
        Dim page = Html(app & "/RptInterimNotices.aspx")
        AssertReport(page, "Interim Hearing Notices")
        ' The notice file name serves both as the link text and as the last part of its target in
        ' the session's hearing notices folder.
        Assert.Contains("http://127.0.0.1:8330/session2027/hearingnotices/INTERIM_WTL_0810.PDF'>INTERIM_WTL_0810.PDF</a>", page)
        ' A lower-case .htm name also links to its PDF.
        Assert.Contains("http://127.0.0.1:8330/session2027/hearingnotices/INTERIM_AGR_0915.PDF'>INTERIM_AGR_0915.PDF</a>", page)
        ' Only interim notices are listed, so the HEARING_FIN_TODAY file must not appear.
        Assert.DoesNotContain("HEARING_FIN_TODAY", page)
    End Sub

End Class
