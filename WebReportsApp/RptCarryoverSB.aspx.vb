' Shows the Senate-bill carryover report for the previous session in a grid, sorted by type then
' number on the first request. Clicking a row's PDF or HTML button looks up the row's measure key,
' has Webreports derive the matching file name, and redirects to it under a base address from
' three app settings. Two export buttons hand the grid to GridViewExportUtil, and a radio list
' switches the stylesheet.
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration

Partial Public Class RptCarryoverSB
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' We use the Page.IsPostBack property to sort only on the first load.
        If Not Page.IsPostBack Then
            ' Postbacks keep the user's chosen sort from the grid's saved state, so only the first
            ' load applies this default two-column order.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        Dim webrpt As Webreports = New Webreports

        lblDateTime.Text = webrpt.DateTime()

        ' SessionTitle
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ' The prefix is fixed, and a missing SessionPrev setting just leaves the title ending in
        ' "from the ".
        ReportTitle.Text = "Senate Bills Carried Over from the " & WebConfigurationManager.AppSettings("SessionPrev")

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        If (e.CommandName.CompareTo("pdfLink") = 0) Then
            ' The row index from CommandArgument selects the DataKeys entry. For example, argument
            ' "2" reads the third row's key.
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim webrpt As Webreports = New Webreports
            ' The file name is read only after SetFilename has been given the key.
            webrpt.SetFilename(measureKey)
            Dim fileName As String = webrpt.PdfFileName
            ' Redirect with its default arguments ends the response, so no later code in this
            ' request runs.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If

        If (e.CommandName.CompareTo("htmlLink") = 0) Then
            Dim measureKey As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim webrpt As Webreports = New Webreports
            webrpt.SetFilename(measureKey)
            Dim fileName As String = webrpt.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("IntroSB.xls", ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("IntroSB.csv", ReportGridView)
    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If (RadioButtonListChangeCSS.SelectedValue = "Show") Then
            stylesheet.Href = "reports_style.css"
        End If
        ' The two checks are independent, and any other value keeps the stylesheet already set.
        If (RadioButtonListChangeCSS.SelectedValue = "Hide") Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub

End Class
