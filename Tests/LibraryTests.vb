Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports Reporting
Imports WebShared

''' <summary>
''' The libraries called directly, through the SQL Server stand-in as the program joins it
''' (ReportsConnString in app.config), on Database/sample.sql.
''' </summary>
Public Class LibraryTests

    Private Shared Function Column(data As DataSet, name As String) As String()
        ' Values come back in the first table's row order, so every assertion built on this also
        ' checks ordering.
        Return data.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r(name).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub WebInfoReadsOneMeasure()
        Dim info As New WebInfo With {.BillType = "hb", .Number = 12}
        Dim details = info.GetInfo()
        Assert.Equal({"HB12 HD1 SD1 CD1"}, Column(details, "full_filename"))
        Assert.Equal({"1", "2", "3", "4"}, Column(New WebInfo With {.BillType = "HB", .Number = 45}.GetStatus(), "sortorder"))
        Assert.True(info.Exists())
        ' The file name takes the last draft in full_filename: HB12 HD1 SD1 CD1 gives
        ' HB12_CD1_.pdf.
        Assert.Equal("HB12_CD1_.pdf", info.PdfFilename)
        Assert.Equal("1", info.MeasureID)
    End Sub

    <Fact>
    Public Sub ExistsTellsUnknownMeasureAndNullFileNames()
        Dim unknown As New WebInfo With {.BillType = "HB", .Number = 9999}
        Assert.False(unknown.Exists())
        ' An unknown measure leaves the file names Nothing. HB800 exists without stored files and
        ' gets an empty string instead, which is the name whose link ends at the bills folder on
        ' the report pages.
        Assert.Null(unknown.PdfFilename)
        Dim noFiles As New WebInfo With {.BillType = "HB", .Number = 800}
        Assert.True(noFiles.Exists())
        Assert.Equal("", noFiles.HtmlFilename)
    End Sub

    <Fact>
    Public Sub StandingCommitteeReportsOfOneChamber()
        Dim list As New RptCommRptList With {.RptChamber = Chamber.House, .RptTimeframe = RptTimeframe.AllMeasures, .RptOnBills = True, .RptOnResos = True}
        ' Report numbers come back raw, 20015 included; the 15-10 form seen on the report pages is
        ' not in this column.
        Assert.Equal({"101", "102", "103", "20015"}, Column(list.Generate(), "rpt_no"))
        ' Each flag that is set adds its own phrase to the title, here both bills and resolutions.
        Assert.Equal("Standing Committee Reports for Bills for Resolutions filed by the House", list.RptTitle)
        Dim communications As New RptCommRptList With {.RptChamber = Chamber.Senate, .RptTimeframe = RptTimeframe.ActiveMeasures, .RptOnAdvCons = True}
        Assert.Equal({"SSCR203_.htm"}, Column(communications.Generate(), "stdcomm_filename"))
    End Sub

    <Fact>
    Public Sub ConferenceReportsAreTheHouseOnes()
        Dim list As New RptCommRptList With {.RptType = CommRptListType.ConferenceCommitteeReports, .RptChamber = Chamber.Senate, .RptOnBills = True}
        Assert.Equal({"1", "2"}, Column(list.Generate(), "rpt_no"))
        ' Asking for conference reports with the Senate chamber switches the chamber to House, and
        ' the title keeps a trailing space after Bills.
        Assert.Equal(Chamber.House, list.RptChamber)
        Assert.Equal("Conference Committee Reports for Bills ", list.RptTitle)
    End Sub

    <Fact>
    Public Sub ReportNumberLeadsToItsMeasure()
        Dim lookup As New RptCommRptList With {.RptChamber = Chamber.Senate, .RptNumber = 201}
        Assert.Equal(4, lookup.RptNumToMeasureId())
        lookup.RptType = CommRptListType.ConferenceCommitteeReports
        ' Under the conference type, the same number finds no measure, and the failure surfaces as
        ' InfoSystemException with a key of 0 in its message.
        Dim missing = Assert.Throws(Of InfoSystemException)(Function() lookup.RptNumToMeasureId())
        Assert.Contains("p_key = 0", missing.Message)
    End Sub

    <Fact>
    Public Sub HearingDayListsTodaysItemsNarrowedByCommittee()
        ' The hearing date carries an evening time, yet today's items are still found, so the
        ' lookup matches on the day alone.
        Dim day As New RptHearingDay With {.HearingDate = Date.Today.AddHours(20)}
        Assert.Equal({"12", "45"}, Column(day.Generate(), "number"))
        day.CommNotice.Add("jud")
        Assert.Equal({"45"}, Column(day.Generate(), "number"))
    End Sub

    <Fact>
    Public Sub HearingNoticesByCommittee()
        Dim notices As New RptHearingNotice
        ' Only the part before the first space is compared, and HB12 and SB7 each appear twice.
        Assert.Equal({"HB12", "HB12", "HB45", "SB7", "SB7", "SB230"}, Column(notices.Generate(), "full_filename").Select(Function(f) f.Split(" "c)(0)).ToArray())
        Assert.Equal(NoticeRptType.ByCommittee, notices.RptType)
        Assert.Equal("Hearing notices for all House and Senate measures in all committees", notices.ReportHeading)

        notices.TimeRange = Timeframe.Past
        Assert.Equal({"45", "101"}, Column(notices.Generate(), "number"))

        notices.TimeRange = Timeframe.Today
        notices.MeasureNotices = "HB45"
        ' A measure filter combined with Today returns one notice whose committee field holds both
        ' committees.
        Assert.Equal({"FIN/JUD"}, Column(notices.Generate(), "comm"))
        Assert.Equal("Today's hearing notices for measure number HB45 in all committees", notices.ReportHeading)

        notices.TimeRange = Timeframe.SpecificDate
        notices.HearingDate = Date.Today.AddDays(7)
        notices.MeasureNotices = ""
        notices.CommNotice.Add("WAM")
        notices.CommNotice.Add("FIN")
        ' The date reaches the database the same on a server that writes dates day-first.
        Dim culture = Thread.CurrentThread.CurrentCulture
        ' The culture is switched to day-first only around Generate and restored in Finally, so a
        ' failing assertion cannot leave later tests running under en-GB.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
        Try
            Assert.Equal({"230"}, Column(notices.Generate(), "number"))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' Only the end of the heading is checked; committees appear in the order they were added,
        ' joined by a comma and a space.
        Assert.EndsWith(" hearing notices for all House and Senate measures in WAM, FIN", notices.ReportHeading)
    End Sub

    <Fact>
    Public Sub HearingNoticesByConcurrenceAndBranded()
        Dim notices As New RptHearingNotice With {.RptType = NoticeRptType.ByConcurrence}
        notices.CommNotice.Add("FIN")
        Dim conference = notices.Generate()
        Assert.Equal({"12", "12", "12", "7", "7"}, Column(conference, "number"))
        Assert.Equal("AKANA, CHUN", conference.Tables(0).Rows(0)("HouseConferees"))
        notices.Legislator = "AKANA"
        ' Several rows remain for the single measure, so Distinct reduces them to one key.
        Assert.Equal({"1"}, Column(notices.Generate(), "p_key").Distinct().ToArray())
        Assert.Equal("Hearing notices for all House and Senate measures referred to FIN for AKANA", notices.ReportHeading)

        Dim branded As New RptHearingNotice With {.RptType = NoticeRptType.AllAndBranded}
        Dim all = branded.Generate()
        Assert.Equal(6, all.Tables(0).Rows.Count)
        Assert.Equal("WAM", all.Tables(0).Select("number = 12")(0)("LatestSenateRef"))
        ' Outside ByConcurrence the legislator picks the conference notices of measures with that conferee.
        branded.Legislator = "AKANA"
        Assert.Equal({"12"}, Column(branded.Generate(), "number"))
    End Sub

    <Fact>
    Public Sub CheckValidFindsKnownMeasureOnly()
        Dim check As New ValidMeasure.ValidMeasure
        ' Lower-case input comes back split, with the upper-cased type in the second slot and the
        ' number in the third, and MeasureID is set as a side effect.
        Assert.Equal(New String() {"", "HCR", "2"}, check.CheckValid("hcr2"))
        Assert.Equal(11, check.MeasureID)
        Assert.Null(check.CheckValid("HB9999"))
    End Sub

    <Fact>
    Public Sub WebreportsListsAndPackage()
        Dim reports As New WebReportsApp.Webreports
        Assert.Equal({"501", "502", "503"}, Column(reports.GMreport(), "number"))
        Assert.Equal({"HB", "SB"}, Column(reports.GetPackageRpt(1), "type"))
        Assert.Equal("Governor's Package", reports.ReportTitle)
        Assert.Null(reports.GetPackageRpt(99))
        ' An unknown package and package 3 both return Nothing rather than an empty result.
        Assert.Null(reports.GetPackageRpt(3))
    End Sub

    <Fact>
    Public Sub FailingStatementReachesTheCaller()
        Dim reports As New WebReportsApp.Webreports
        ' A malformed argument lets the SqlException reach the caller, while a status lookup for
        ' number 0 returns Nothing instead of throwing.
        Assert.Throws(Of SqlException)(Function() reports.PassedFirstX("someday"))
        Assert.Null(reports.GetBillStatus("HB", 0))
    End Sub

End Class
