''' <summary>The host serves the pages that need no database.</summary>
Public Class HostTests

    <Fact>
    Public Sub ArchiveRedirectSendsTheMeasureToItsArchiveYear()
        Dim target = Location(Request("/ArchiveRedirect/Default.aspx?billtype=HB&billnumber=12"))
        ' Only the end is compared, so the host does not matter; type and number pass through
        ' unchanged.
        Assert.EndsWith("measure_indiv_Archives.aspx?billtype=HB&billnumber=12&year=2026", target)
    End Sub

    <Fact>
    Public Sub AppDefaultPageOpens()
        Assert.Contains("<form", Html("/App/DefaultNormal.aspx"))
    End Sub

End Class
