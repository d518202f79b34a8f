''' <summary>The measure-type list pages of both editions, over HTTP against the running stack.</summary>
Public Class MeasureTypePageTests

    <Theory>
    <InlineData("/WebReportsApp/GMreport.aspx", "Governor's Messages", "GM501,GM502,GM503", "GM501_.pdf")>
    Public Sub PageListsItsMeasuresAndOpensTheFirstPdf(path As String, title As String, measures As String, pdf As String)
        Dim page = Html(path)
        AssertReport(page, title)
        For Each measure In measures.Split(","c)
            Assert.Contains(">" & measure & "<", page)
        Next
        Assert.Equal(Bills & pdf, Location(ClickImage(path, page, 0)))
    End Sub

    <Theory>
    <InlineData("/WebReportsApp/GMreport.aspx", "GM")>
    Public Sub ExportWritesTheMeasureColumnsAndJoinsTheStatus(path As String, name As String)
        Dim page = Html(path)
        Dim csv = Download(Press(path, page, "ExportButtonCSV"), name & ".csv")
        Dim lines = csv.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("Measure No., Measure Title, Report Title, Description, Current Status, ", lines(0))
        Assert.Equal("GM501, NOMINATION: BOARD OF EDUCATION., Board of Education, Nominates a member of the board of education., S 2/1/2027: Received and referred to EDU., ", lines(1))
        Dim xls = Download(Press(path, page, "ExportButton"), name & ".xls")
        Assert.Contains("<td>Measure No.</td><td>Measure Title</td><td>Report Title</td><td>Description</td><td>Current Status</td>", xls)
        Assert.Contains("<td>GM502</td><td>ANNUAL REPORT OF THE BUDGET OFFICE.</td><td>Budget Report</td><td>Transmits the annual budget report.</td><td>H 2/2/2027: Received and placed on file.</td>", xls)
    End Sub

End Class
