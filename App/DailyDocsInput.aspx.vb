Option Strict On
Option Explicit On
Imports System.Web.Configuration


Public Class DailyDocsInput
    Inherits System.Web.UI.Page

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub ButtonSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSubmit.Click
        ' CDate turns the typed text back into a date and back into text, so the query string
        ' carries the date in the server's culture format. Text that is not a date fails the
        ' validator, and an invalid page stays to show its message. Each checkbox is sent as True
        ' or False.
        If Not IsDate(TextBoxDate.Text) Then RegularExpressionValidator1.IsValid = False
        If Page.IsValid Then Response.Redirect("RptDailyDocs.aspx?date=" & CDate(TextBoxDate.Text) _
        & "&bills=" & CheckBoxBills.Checked & "&resos=" & CheckBoxResos.Checked & "&other=" & CheckBoxOther.Checked)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' Set only on first load, so a date typed before a postback is kept.
            TextBoxDate.Text = CStr(Date.Today)
        End If
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Daily Documents"
    End Sub

End Class
