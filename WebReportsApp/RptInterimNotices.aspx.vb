Partial Public Class RptInterimNotices
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim report As Webreports = New Webreports()
        lblDateTime.Text = report.DateTime
        ReportTitle.Text = "Interim Hearing Notices"

    End Sub


    Public Function GetPDFname(ByVal filename As String) As String

        ' The name is upper-cased before the swap, so "a.htm" and "a.HTM" both give "A.PDF".
        GetPDFname = UCase(filename).Replace(".HTM", ".PDF")
    End Function

End Class
