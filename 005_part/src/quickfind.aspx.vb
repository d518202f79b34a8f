Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class quickfind
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim Valid As String = Request.QueryString("query")
        Dim GoodMeas As New ValidMeasure.ValidMeasure
        Dim Status As Array = GoodMeas.CheckValid(Valid)

        ' CheckValid returns Nothing for an unrecognised query. Otherwise elements 1 and 2 supply
        ' the bill type and number for the redirect.
        If Not Status Is Nothing Then
            Dim billtype As String = Status(1)
            Dim billnumber As String = Status(2)
            Response.Redirect("measure_indiv.aspx?billtype=" + billtype + "&billnumber=" + billnumber)

        Else
            Response.Redirect("noexist.htm")

        End If

    End Sub

End Class
