Imports System.Web.UI.WebControls.Expressions
Imports System.Web.Configuration
Imports System.Data.SqlClient

Imports System.Security.Principal
Imports System.Security.Permissions

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Class RptInterimNotices
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim wr As New Webreports
        lblDateTime.Text = wr.DateTime
        ReportTitle.Text = "Interim Hearing Notices"
    End Sub

    ''' <summary>
    ''' UCase runs before the swap, so "a.htm" and "a.HTM" both give "A.PDF". A null filename gives
    ''' "".
    ''' </summary>
    Function GetPDFname(ByVal filename As String) As String
        Dim pdfname As String

        pdfname = UCase(filename).Replace(".HTM", ".PDF")
        Return pdfname

    End Function

End Class
