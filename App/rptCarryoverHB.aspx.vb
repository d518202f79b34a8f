' Lists House bills carried over from the previous session, sorted by type and number, and lets a
' row's PDF or HTML command redirect to that bill's file. Both commands take the same path: a row
' index from the command argument, a bill id from the grid's data keys, a file name from a
' Webreports object, then a URL built from the website, session and bills settings. The export
' buttons write the grid to Excel or CSV, and a radio list picks which stylesheet the page links.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports Reporting


Partial Class RptCarryoverHB
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then
            ' The initial sort is applied only on the first load, so a sort the user picks later
            ' is not overwritten on postback.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If
        Dim Report As New Webreports
        lblDateTime.Text = Report.DateTime()
        SessionTitle.Text = WebConfigurationManager.AppSettings.Item("SessionTitle")
        ' The heading names the earlier session from the SessionPrev setting and is rebuilt on
        ' every request.
        ReportTitle.Text = "House Bills Carried Over from the " + WebConfigurationManager.AppSettings.Item("SessionPrev")
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        'convert the row index stored in the CommandArgument 
        'property to an Integer.
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            Dim pdffilename As String
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            ' The index counts rows on the grid's current page, so it selects that page's data
            ' key.
            Dim bill_id As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            ' PdfFileName depends on SetFilename having been called with this bill id first.
            report.SetFilename(bill_id)
            pdffilename = report.PdfFileName
            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") & WebConfigurationManager.AppSettings.Item("SessionLink") & WebConfigurationManager.AppSettings.Item("BillsLink") & pdffilename)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            Dim htmlfilename As String
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)
            Dim bill_id As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim report As New Webreports
            report.SetFilename(bill_id)
            htmlfilename = report.HtmlFileName
            ' This is the same base URL as the PDF branch; only the file name differs.
            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") & WebConfigurationManager.AppSettings.Item("SessionLink") & WebConfigurationManager.AppSettings.Item("BillsLink") & htmlfilename)
        End If

    End Sub

    'To export to Excel
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("IntroSB.xls", Me.ReportGridView)
    End Sub

    'To export to CSV
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("IntroSB.csv", Me.ReportGridView)
    End Sub

    'To change style sheet
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            ' Selecting Hide links hidedesc.css in place of reports_style.css.
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub

End Class
