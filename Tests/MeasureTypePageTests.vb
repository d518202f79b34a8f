''' <summary>The measure-type list pages of both editions, over HTTP against the running stack.</summary>
Public Class MeasureTypePageTests

    ''' <summary>Lists the page's rows, then clicks one image of the first row: its PDF (0) or, where the page has one, its HTML (1).</summary>
    <Theory>
    <InlineData("/WebReportsApp/GMreport.aspx", "Governor's Messages", "GM501,GM502,GM503", 0, "GM501_.pdf")>
    <InlineData("/WebReportsApp/SRreport.aspx", "Senate Resolutions Offered", "SR4,SR11", 0, "SR4_.pdf")>
    <InlineData("/WebReportsApp/HRreport.aspx", "House Resolutions Offered", "HR3,HR9", 0, "HR3_.pdf")>
    <InlineData("/WebReportsApp/SCRreport.aspx", "Senate Concurrent Resolutions Offered", "SCR1,SCR8", 0, "SCR1_.pdf")>
    <InlineData("/WebReportsApp/HCRreport.aspx", "House Concurrent Resolutions Offered", "HCR2,HCR6", 0, "HCR2_HD1_.pdf")>
    <InlineData("/WebReportsApp/JCMCDCreport.aspx", "All Judiciary, Department, and Miscellaneous Communications", "DC3,JC1,MC2", 0, "DC3_.pdf")>
    <InlineData("/App/GMreport.aspx", "Governor's Messages", "GM501,GM502,GM503", 0, "GM501_.pdf")>
    <InlineData("/App/SRreport.aspx", "Senate Resolutions Offered", "SR4,SR11", 1, "SR4_.htm")>
    <InlineData("/App/HRreport.aspx", "House Resolutions Offered", "HR3,HR9", 1, "HR3_.htm")>
    <InlineData("/App/SCRreport.aspx", "Senate Concurrent Resolutions Offered", "SCR1,SCR8", 1, "SCR1_.htm")>
    <InlineData("/App/HCRreport.aspx", "House Concurrent Resolutions Offered", "HCR2,HCR6", 1, "HCR2_HD1_.htm")>
    <InlineData("/App/JCMCDCreport.aspx", "All Judiciary, Department, and Miscellaneous Communications", "DC3,JC1,MC2", 1, "DC3_.htm")>
    Public Sub PageListsItsMeasuresAndOpensTheFirstRowsFile(path As String, title As String, measures As String, image As Integer, file As String)
        ' The helper GETs the page, checks its title, session title and generated-on footer, then
        ' the measure labels in row order. It then clicks image button number image and expects a
        ' 302 whose Location is Bills & file. The WebReportsApp rows and /App/GMreport.aspx all
        ' click image 0 and expect a .pdf. The other /App rows click image 1 and expect a .htm.
        AssertListOpensRowFile(path, title, measures, image, file)
    End Sub

    ''' <summary>
    ''' Both editions' GM pages must give the same CSV and XLS text, and the file names must be
    ''' GM.csv and GM.xls.
    ''' </summary>
    <Theory>
    <InlineData("/WebReportsApp/GMreport.aspx", "GM")>
    <InlineData("/App/GMreport.aspx", "GM")>
    Public Sub ExportWritesTheMeasureColumnsAndJoinsTheStatus(path As String, name As String)
        ' One GET supplies the __VIEWSTATE and __EVENTVALIDATION that both postbacks below reuse.
        Dim page = Html(path)
        ' Press matches a name that ends in the given id right before its closing quote, so the
        ' "ExportButton" lookup below does not pick this CSV button.
        Dim csv = Download(Press(path, page, "ExportButtonCSV"), name & ".csv")
        ' RemoveEmptyEntries drops the empty piece after the final newline.
        Dim lines = csv.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        ' The one grid header "Measure, Title, and Description" becomes four names, and every
        ' field, the last included, is followed by ", ".
        Assert.Equal("Measure No., Measure Title, Report Title, Description, Current Status, ", lines(0))
        ' The "S", date and status labels are joined into one field, "S 2/1/2027: Received and
        ' referred to EDU.".
        Assert.Equal("GM501, NOMINATION: BOARD OF EDUCATION., Board of Education, Nominates a member of the board of education., S 2/1/2027: Received and referred to EDU., ", lines(1))
        Dim xls = Download(Press(path, page, "ExportButton"), name & ".xls")
        ' The .xls download is an HTML table, so the test checks it for cell markup.
        Assert.Contains("<td>Measure No.</td><td>Measure Title</td><td>Report Title</td><td>Description</td><td>Current Status</td>", xls)
        Assert.Contains("<td>GM502</td><td>ANNUAL REPORT OF THE BUDGET OFFICE.</td><td>Budget Report</td><td>Transmits the annual budget report.</td><td>H 2/2/2027: Received and placed on file.</td>", xls)
    End Sub

End Class
