Imports System.Web.Configuration

Public Class DailyDocsInput
    Inherits System.Web.UI.Page

    Protected Sub ButtonSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSubmit.Click
        ' Text that isn't a date fails the validator, and an invalid page stays to show its message;
        ' the checkbox flags go into the query as True or False.
        If Not IsDate(TextBoxDate.Text) Then RegularExpressionValidator1.IsValid = False
        If Page.IsValid Then Response.Redirect("RptDailyDocs.aspx?date=" & CDate(TextBoxDate.Text) & "&bills=" & CheckBoxBills.Checked & "&resos=" & CheckBoxResos.Checked & "&other=" & CheckBoxOther.Checked)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only on first load, so a typed date survives postbacks.
        If Not Page.IsPostBack Then
            ' pre-populate today's date
            TextBoxDate.Text = Date.Today
        End If

        ' Display the SessionTitle
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ' set page header title
        ReportTitle.Text = "Daily Documents"
    End Sub
End Class
