Imports System.Globalization
Imports Reporting
Imports WebShared

''' <summary>
''' The README's example: the Reporting library's hearing reports and report-number lookup, run
''' against the started stack (ReportsConnString in app.config), printing what they return.
''' </summary>
Module Program

    ''' <summary>
    ''' Printed to standard error with exit code 2 for an unknown first argument and for the
    ''' bad-argument exceptions caught below; a dash stands for an optional argument left unset.
    ''' </summary>
    Private Const Usage As String =
        "usage: HearingReports.exe day <date> [committee ...]" & vbLf &
        "       HearingReports.exe notices <FutureAndPresent|Past|Today|SpecificDate> <date|-> <measure|-> <Default|ByCommittee|ByConcurrence|AllAndBranded> <legislator|-> [committee ...]" & vbLf &
        "       HearingReports.exe rptnum <StandingCommitteeReports|ConferenceCommitteeReports> <House|Senate|Both|Neither> <report number>"

    Function Main(args As String()) As Integer
        Try
            ' With no arguments the empty string falls through to Case Else, so the usage text is
            ' shown.
            Select Case If(args.Length > 0, args(0), "")
                Case "day"
                    Dim report As New RptHearingDay With {.HearingDate = Date.Parse(args(1), CultureInfo.InvariantCulture)}
                    report.CommNotice.AddRange(args.Skip(2).ToArray())
                    Print(report.Generate())
                Case "notices"
                    ' [Enum].Parse with ignoreCase True accepts "past" as well as "Past"; an
                    ' unknown name throws ArgumentException, which the second Catch turns into the
                    ' usage text.
                    Dim report As New RptHearingNotice With {
                        .TimeRange = [Enum].Parse(GetType(Timeframe), args(1), True),
                        .RptType = [Enum].Parse(GetType(NoticeRptType), args(4), True)}
                    If args(2) <> "-" Then report.HearingDate = Date.Parse(args(2), CultureInfo.InvariantCulture)
                    If args(3) <> "-" Then report.MeasureNotices = args(3)
                    If args(5) <> "-" Then report.Legislator = args(5)
                    ' Every argument after the sixth is a committee; with none, nothing is added
                    ' to CommNotice.
                    report.CommNotice.AddRange(args.Skip(6).ToArray())
                    Dim rows = report.Generate()
                    Console.WriteLine(report.ReportHeading)
                    Print(rows)
                Case "rptnum"
                    Dim lookup As New RptCommRptList With {
                        .RptType = [Enum].Parse(GetType(CommRptListType), args(1), True),
                        .RptChamber = [Enum].Parse(GetType(Chamber), args(2), True),
                        .RptNumber = CInt(args(3))}
                    Console.WriteLine("p_key " & lookup.RptNumToMeasureId())
                Case Else
                    Console.Error.WriteLine(Usage)
                    Return 2
            End Select
        Catch ex As InfoSystemException
            ' Exit code 1 keeps a failure reported by the Reporting classes apart from bad usage,
            ' which gives 2.
            Console.Error.WriteLine(ex.Message)
            Return 1
        Catch ex As Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException
            Console.Error.WriteLine(Usage)
            Return 2
        End Try
        Return 0
    End Function

    ''' <summary>Prints the first table's columns and rows, tab-separated.</summary>
    Private Sub Print(data As DataSet)
        ' Only the first table is printed; a DataSet with no tables throws here.
        Dim table = data.Tables(0)
        Console.WriteLine(String.Join(vbTab, table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName)))
        For Each row As DataRow In table.Rows
            ' Each value is joined in its ToString form, so a DBNull field prints as an empty
            ' column.
            Console.WriteLine(String.Join(vbTab, row.ItemArray))
        Next
        Console.WriteLine(table.Rows.Count & " rows")
    End Sub

End Module
