Partial Public Class RptInterimNotices
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim objPdf As Webreports = New Webreports()
        lblDateTime.Text = objPdf.DateTime
        ReportTitle.Text = "Interim Hearing Notices"

    End Sub


    Public Function GetPDFname(ByVal filename As String) As String

        ' Replace is case-sensitive, so "a.HTM" gives "A.PDF" but "a.htm" gives "A.HTM".
        GetPDFname = UCase(filename.Replace(".HTM", ".PDF"))
    End Function

End Class
