' Shows a grid of measures that passed, with a timestamp and the session title, and lets the user
' open a measure's PDF or HTML text, export the grid as Excel or CSV, or switch stylesheets. A row
' command turns the clicked row into a measure id, asks Webreports for the matching file name, and
' redirects to a URL built from three app settings plus that name.
Imports System.Web.Configuration
Imports System.Web.UI.WebControls

Partial Public Class measurespassed
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack = False Then
            ' The initial sort by type, then number, runs only on the first request, so postbacks
            ' from row commands, exports or the stylesheet switch do not reset it.
            ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        ' Update time 
        Dim wr As New Webreports
        ' Runs on every request, including postbacks, so the label is refreshed each time the page
        ' loads.
        lblDateTime.Text = wr.DateTime
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "Measures that Passed Legislature"

    End Sub
 
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        Dim fileName As String
 
        ' If the user clicked on a column with a CommandButton...  
     
        If e.CommandName.CompareTo("pdfLink") = 0 Then

            ' CommandArgument holds the clicked row's index, and its DataKeys entry is the measure
            ' id; for example, index 2 yields the key of the third displayed row.
            Dim measureid As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim wr As New Webreports
            wr.SetFilename(measureid)
            fileName = wr.PdfFileName
            ' The URL joins WebsiteLink, SessionLink, BillsLink and the file name with no
            ' separators added, so the settings must already carry any slashes.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & _
                                              WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If

        ' Same steps as the PDF branch, except that the HTML file name is read.
        If e.CommandName.CompareTo("htmlLink") = 0 Then

            Dim measureid As Integer = Convert.ToInt32(ReportGridView.DataKeys(Convert.ToInt32(e.CommandArgument)).Value)
            Dim wr As New Webreports
            wr.SetFilename(measureid)
            fileName = wr.HtmlFileName
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & _
                                              WebConfigurationManager.AppSettings("BillsLink") & fileName)
        End If


    End Sub
    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("MeasuresPassed.xls", Me.ReportGridView)

    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("MeasuresPassed.csv", Me.ReportGridView)
    End Sub

    ''' <summary>
    ''' Values other than Show and Hide leave the stylesheet unchanged.
    ''' </summary>
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"

        End If
    End Sub

End Class
