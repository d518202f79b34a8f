''' <summary>
''' The lists by chamber and timeframe of both editions (bills introduced and carried over,
''' crossovers, disagreements, committee reports), over HTTP against the running stack.
''' </summary>
Public Class ChamberPageTests

    ''' <summary>
    ''' Each case gives a page of either edition, its title, its measures in row order and an image
    ''' index. Each row carries two image buttons, PDF first, so index n is row n \ 2, and an even n
    ''' means PDF. On RptIntroHB, index 9 is the fifth row, HB900, and is odd, so it opens the HTML
    ''' file. The lists follow the type-then-number sort applied on first load, which puts HB12
    ''' before HB101. The expected file ends in the measure's last draft; resolutions such as HR9
    ''' have no draft.
    ''' </summary>
    <Theory>
    <InlineData("/WebReportsApp/RptIntroHB.aspx", "House Bills Introduced", "HB12,HB45,HB101,HB800,HB900", 0, "HB12_CD1_.pdf")>
    <InlineData("/WebReportsApp/RptIntroSB.aspx", "Senate Bills Introduced", "SB7,SB230,SB315,SB1000", 1, "SB7_CD1_.htm")>
    <InlineData("/WebReportsApp/RptCarryoverHB.aspx", "House Bills Carried Over from the 2026 Regular Session", "HB45", 0, "HB45_SD1_.pdf")>
    <InlineData("/WebReportsApp/RptCarryoverSB.aspx", "Senate Bills Carried Over from the 2026 Regular Session", "SB7,SB315", 3, "SB315_SD1_.htm")>
    <InlineData("/WebReportsApp/RptPassedFirstX.aspx", "All Measures that Passed First Crossover", "GM501,HB12,HB45,HB101,SB7,SB230", 4, "HB45_SD1_.pdf")>
    <InlineData("/WebReportsApp/RptPassedSecondX.aspx", "All Measures that Passed Second Crossover", "HB12,HB101,SB7", 5, "SB7_CD1_.htm")>
    <InlineData("/WebReportsApp/RptDisagreeH.aspx", "House Measures with a Senate Draft Disagreed to by the House", "HB45,HCR6", 2, "HCR6_SD1_.pdf")>
    <InlineData("/WebReportsApp/RptDisagreeS.aspx", "Senate Measures with a House Draft Disagreed to by the Senate", "SB230,SB315,SCR8", 3, "SB315_SD1_.htm")>
    <InlineData("/WebReportsApp/RptStandingCommitteeH.aspx", "House Committee Reports", "HB12,HB45,HR3,HR9", 6, "HR9_.pdf")>
    <InlineData("/WebReportsApp/RptStandingCommitteeS.aspx", "Senate Committee Reports", "SB7,SB230,GM501,SCR1", 2, "SB230_HD1_.pdf")>
    <InlineData("/WebReportsApp/conferencecommittee.aspx", "Conference Committee Reports", "HB12,SB7", 1, "HB12_CD1_.htm")>
    <InlineData("/App/RptIntroHB.aspx", "House Bills Introduced", "HB12,HB45,HB101,HB800,HB900", 9, "HB900_HD1_.htm")>
    <InlineData("/App/RptIntroSB.aspx", "Senate Bills Introduced", "SB7,SB230,SB315,SB1000", 6, "SB1000_HD1_.pdf")>
    <InlineData("/App/rptCarryoverHB.aspx", "House Bills Carried Over from the 2026 Regular Session", "HB45", 1, "HB45_SD1_.htm")>
    <InlineData("/App/RptCarryoverSB.aspx", "Senate Bills Carried Over from the 2026 Regular Session", "SB7,SB315", 0, "SB7_CD1_.pdf")>
    <InlineData("/App/RptPassedFirstX.aspx", "All Measures that Passed First Crossover", "GM501,HB12,HB45,HB101,SB7,SB230", 11, "SB230_HD1_.htm")>
    <InlineData("/App/RptPassedSecondX.aspx", "All Measures that Passed Second Crossover", "HB12,HB101,SB7", 0, "HB12_CD1_.pdf")>
    <InlineData("/App/RptDisagreeH.aspx", "House Measures with a Senate Draft Disagreed to by the House", "HB45,HCR6", 3, "HCR6_SD1_.htm")>
    <InlineData("/App/RptDisagre2.aspx", "Senate Measures with a House Draft Disagreed to by the Senate", "SB230,SB315,SCR8", 4, "SCR8_HD1_.pdf")>
    <InlineData("/App/RptStandingCommitteeH.aspx", "House Committee Reports", "HB12,HB45,HR3,HR9", 1, "HB12_CD1_.htm")>
    <InlineData("/App/RptStandingCommitteeS.aspx", "Senate Committee Reports", "SB7,SB230,GM501,SCR1", 7, "SCR1_.htm")>
    <InlineData("/App/conferencecommittee.aspx", "Conference Committee Reports", "HB12,SB7", 2, "SB7_CD1_.pdf")>
    Public Sub PageListsItsMeasuresAndOpensARowFile(path As String, title As String, list As String, image As Integer, file As String)
        ' The final-action pages use the same helper, so changing how it reads the list or the
        ' image index affects both test classes.
        AssertListOpensRowFile(path, title, list, image, file)
    End Sub

    ''' <summary>HB800 has no PDF or HTML file stored: its PDF image opens the bills folder.</summary>
    <Theory>
    <InlineData("/WebReportsApp/RptIntroHB.aspx")>
    <InlineData("/App/RptIntroHB.aspx")>
    Public Sub MeasureWithoutFilesOpensTheBillsFolder(path As String)
        ' Index 6 is the PDF image of the fourth row, HB800. Its stored file name is empty, and a
        ' redirect built from the link settings followed by that name, as the RowCommand handlers
        ' build it, ends at the bills folder.
        Assert.Equal(Bills, Location(ClickImage(path, Html(path), 6)))
    End Sub

    ''' <summary>Report numbers above 20000 show as the rest with "-10": 20015 as 15-10, 20004 as 4-10.</summary>
    <Theory>
    <InlineData("/WebReportsApp/RptStandingCommitteeH.aspx", ">15-10</a>")>
    <InlineData("/App/RptStandingCommitteeH.aspx", ">15-10</a>")>
    <InlineData("/WebReportsApp/RptStandingCommitteeS.aspx", "<td>4-10</td>")>
    <InlineData("/App/RptStandingCommitteeS.aspx", "<td>4-10</td>")>
    Public Sub ReportNumbersAbove20000ShowTheRestWithMinus10(path As String, shown As String)
        Dim page = Html(path)
        ' The House page renders the converted number as link text and the Senate page as a plain
        ' cell, which is why the markup differs between cases.
        Assert.Contains(shown, page)
        ' Any raw report number that starts with 200 right after a tag, such as 20015, would fail
        ' here.
        Assert.DoesNotContain(">200", page)
    End Sub

    ''' <summary>Hide swaps in the stylesheet without descriptions and keeps the rows; Show brings the full one back.</summary>
    <Theory>
    <InlineData("/WebReportsApp/RptStandingCommitteeS.aspx")>
    <InlineData("/App/RptStandingCommitteeS.aspx")>
    Public Sub HideAndShowSwapTheStylesheet(path As String)
        Dim form = FormOf(Html(path))
        ' The event target names the radio item by its index, $1 for Hide and $0 for Show, as an
        ' auto-postback from that item would.
        form("__EVENTTARGET") = "RadioButtonListChangeCSS$1"
        form("RadioButtonListChangeCSS") = "Hide"
        ' The posted value differs from the one held in view state, so the list raises
        ' SelectedIndexChanged and the handler swaps the Href.
        Dim hidden = Request(path, form).Content.ReadAsStringAsync().Result
        Assert.Contains("href=""hidedesc.css""", hidden)
        Assert.Contains(">SB7<", hidden)
        ' The next form is read from the Hide response, so its view state records Hide; posting
        ' Show against it is again a change, and the event fires a second time.
        form = FormOf(hidden)
        form("__EVENTTARGET") = "RadioButtonListChangeCSS$0"
        form("RadioButtonListChangeCSS") = "Show"
        Assert.Contains("href=""reports_style.css""", Request(path, form).Content.ReadAsStringAsync().Result)
    End Sub

End Class
