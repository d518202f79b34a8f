Imports System.Text.RegularExpressions

''' <summary>
''' The final-action list pages of both editions (measures passed, vetoes, acts, resolutions adopted,
''' packages, ...), over HTTP against the running stack.
''' </summary>
Public Class FinalActionPageTests

    ''' <summary>The label texts of each table row that has labels (the grid's data rows).</summary>
    Private Shared Function Rows(page As String) As String()()
        ' The first pattern starts at a <tr> and needs a <td> before that row's own </tr>. Rows
        ' without a data cell, such as header rows of <th> cells, are therefore skipped and cannot
        ' match across into the next row. Within each row, the inner text of every span is taken
        ' in order, and rows with no spans are dropped. For example, a row with spans 1, HB12 and
        ' Act001_.pdf yields {"1", "HB12", "Act001_.pdf"}.
        Return Regex.Matches(page, "<tr>(?:(?!</tr>)[\s\S])*?<td>[\s\S]*?</tr>").Cast(Of Match)().
            Select(Function(row) Regex.Matches(row.Value, "<span[^>]*>([^<]*)</span>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()).
            Where(Function(labels) labels.Length > 0).ToArray()
    End Function

    ''' <summary>
    ''' Page names differ between editions (measures_passed and MeasuresPassed, RptVeto and veto),
    ''' but titles and lists match. The image index assumes two buttons per row, PDF first: on
    ''' intenttoveto, index 5 is the third row's HTML file, SB230, because HB45 fills two rows
    ''' there. The vetooverride cases go through that page's RowCommand, which appends the file name
    ''' to the three link settings.
    ''' </summary>
    <Theory>
    <InlineData("/WebReportsApp/measures_passed.aspx", "Measures that Passed Legislature", "HB12,HB45,SB7,SB230", 0, "HB12_CD1_.pdf")>
    <InlineData("/WebReportsApp/intenttoveto.aspx", "Governor's Intent to Veto", "HB45,HB45,SB230", 5, "SB230_HD1_.htm")>
    <InlineData("/WebReportsApp/RptVeto.aspx", "List of Vetoed Measures", "HB45,SB230", 2, "SB230_HD1_.pdf")>
    <InlineData("/WebReportsApp/vetooverride.aspx", "Veto Override Measures", "HB45,SB230", 1, "HB45_SD1_.htm")>
    <InlineData("/WebReportsApp/conam_rpt.aspx", "Constitutional Amendment Bills that Passed in Final Form", "HB900,SB1000", 2, "SB1000_HD1_.pdf")>
    <InlineData("/WebReportsApp/RptToLegislature.aspx", "Reports to the Legislature", "DC3,GM502,JC1,MC2", 7, "MC2_.htm")>
    <InlineData("/WebReportsApp/RptResosAdopted.aspx", "Resolutions Adopted", "HCR2,HR3,SCR1,SR4", 4, "SCR1_.pdf")>
    <InlineData("/WebReportsApp/RptPkg.aspx?pkg=1", "Package : Governor's Package", "HB12,SB7", 3, "SB7_CD1_.htm")>
    <InlineData("/App/MeasuresPassed.aspx", "Measures that Passed Legislature", "HB12,HB45,SB7,SB230", 7, "SB230_HD1_.htm")>
    <InlineData("/App/intenttoveto.aspx", "Governor's Intent to Veto", "HB45,HB45,SB230", 0, "HB45_SD1_.pdf")>
    <InlineData("/App/veto.aspx", "List of Vetoed Measures", "HB45,SB230", 1, "HB45_SD1_.htm")>
    <InlineData("/App/vetooverride.aspx", "Veto Override Measures", "HB45,SB230", 2, "SB230_HD1_.pdf")>
    <InlineData("/App/RptConstAmd.aspx", "Constitutional Amendment Bills that Passed in Final Form", "HB900,SB1000", 1, "HB900_HD1_.htm")>
    <InlineData("/App/RptToLegislature.aspx", "Reports to the Legislature", "DC3,GM502,JC1,MC2", 2, "GM502_.pdf")>
    <InlineData("/App/RptResosAdopted.aspx", "Resolutions Adopted", "HCR2,HR3,SCR1,SR4", 3, "HR3_.htm")>
    <InlineData("/App/RptPkg.aspx?pkg=2", "Package : Majority Package", "HB45", 0, "HB45_SD1_.pdf")>
    Public Sub PageListsItsMeasuresAndOpensARowFile(path As String, title As String, list As String, image As Integer, file As String)
        AssertListOpensRowFile(path, title, list, image, file)
    End Sub

    ''' <summary>Acts pages: act number first, then the measure, ... and the act's PDF last.</summary>
    <Theory>
    <InlineData("/WebReportsApp/RptActs.aspx", "List of Acts", "1 HB12 Act001_.pdf,2 SB7 Act002_.pdf,3 HB45 Act003_.pdf,4 SB230 Act004_.pdf", 4, "HB45_SD1_.pdf")>
    <InlineData("/WebReportsApp/RptActsWoSignature.aspx", "Measures That Became Acts Without The Governor's Signature", "1 HB12 Act001_.pdf,2 SB7 Act002_.pdf", 3, "SB7_CD1_.htm")>
    <InlineData("/App/acts.aspx", "List of Acts", "1 HB12 Act001_.pdf,2 SB7 Act002_.pdf,3 HB45 Act003_.pdf,4 SB230 Act004_.pdf", 7, "SB230_HD1_.htm")>
    <InlineData("/App/RptActsWoSignature.aspx", "Measures That Became Acts Without The Governor's Signature", "1 HB12 Act001_.pdf,2 SB7 Act002_.pdf", 0, "HB12_CD1_.pdf")>
    Public Sub ActsPageListsActNumbersAndOpensARowFile(path As String, title As String, acts As String, image As Integer, file As String)
        Dim page = Html(path)
        AssertReport(page, title)
        ' Each row is reduced to its first, second and last labels joined by spaces, so columns
        ' between the measure and the act's PDF can change without failing this check.
        Assert.Equal(acts, String.Join(",", Rows(page).Select(Function(labels) labels(0) & " " & labels(1) & " " & labels.Last())))
        ' The image buttons open the measure files, not the act PDF, and there are still two per
        ' row: index 4 on RptActs is the third row's PDF, HB45.
        Assert.Equal(Bills & file, Location(ClickImage(path, page, image)))
    End Sub

End Class
