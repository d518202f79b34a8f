''' <summary>
''' Checks the "query" string value with CheckValid, then redirects to measure_indiv.aspx with
''' elements 1 and 2 of the returned array as bill type and number, or to noexist.htm when it
''' returns Nothing.
''' </summary>
Public Class quickfind

    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strQ As String = Request.QueryString("query")
        Dim VM As New ValidMeasure.ValidMeasure
        Dim CheckResponse As Array
        CheckResponse = VM.CheckValid(strQ)
        If Not CheckResponse Is Nothing Then
            Dim billType As String = CheckResponse(1)
            Dim billNumber As String = CheckResponse(2)
            Response.Redirect("measure_indiv.aspx?billtype=" & billType & "&billnumber=" & billNumber)
        Else
            Response.Redirect("noexist.htm")
        End If
    End Sub

End Class
