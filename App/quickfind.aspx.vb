' Turns the query parameter into a redirect. If ValidMeasure's CheckValid returns a non-Nothing
' array, its items 1 and 2 become the bill type and number in the measure_indiv.aspx link; if it
' returns Nothing, the user goes to noexist.htm.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class quickfind
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim query As String = Request.QueryString("query")
        Dim GoodMeas As New ValidMeasure.ValidMeasure
        Dim checkResponse As Array = GoodMeas.CheckValid(query)

        If Not checkResponse Is Nothing Then
            Dim billtype As String = checkResponse(1)
            Dim billnumber As String = checkResponse(2)
            Response.Redirect("measure_indiv.aspx?billtype=" + billtype + "&billnumber=" + billnumber)

        Else
            Response.Redirect("noexist.htm")

        End If

    End Sub

End Class
