Imports Reporting
Imports WebShared

''' <summary>Rules the jobs rest on that need no database.</summary>
Public Class RuleTests

    <Fact>
    Public Sub CheckValidRefusesMalformedMeasure()
        ' CheckValid answers Nothing for each malformed string here and does not throw.
        Dim check As New ValidMeasure.ValidMeasure
        Assert.Null(check.CheckValid("HB"))
        Assert.Null(check.CheckValid("XX12"))
        Assert.Null(check.CheckValid("HBx1"))
    End Sub

    ''' <summary>
    ''' The setter upper-cases "hcr" to "HCR". A refused value throws InfoSystemException and keeps
    ''' the earlier type.
    ''' </summary>
    <Fact>
    Public Sub BillTypeRefusesUnknownTypeAndKeepsThePrevious()
        Dim info As New WebInfo
        info.BillType = "hcr"
        Assert.Equal("HCR", info.BillType)
        Assert.Throws(Of InfoSystemException)(Sub() info.BillType = "XB")
        Assert.Equal("HCR", info.BillType)
    End Sub

    ''' <summary>
    ''' With no measure set, each of these lookups throws InfoSystemException, and setting only
    ''' BillType does not let Exists run.
    ''' </summary>
    <Fact>
    Public Sub LookupsRefuseUnsetMeasure()
        Dim info As New WebInfo
        Assert.Throws(Of InfoSystemException)(Function() info.GetInfo())
        info.BillType = "HB"
        Assert.Throws(Of InfoSystemException)(Function() info.Exists())
        Dim report As New RptCommRptList
        Assert.Throws(Of InfoSystemException)(Function() report.RptNumToMeasureId())
        Assert.Throws(Of InfoSystemException)(Function() New RptHearingDay().Generate())
    End Sub

End Class
