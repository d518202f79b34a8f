Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration

Partial Public Class RptDisagreeH
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The default sort (type, then number) is applied only on first load. This way a sort the
        ' user picks is not reset on later postbacks.
        If Not Page.IsPostBack Then
            Me.ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If
        Dim report As Webreports = New Webreports
        lblDateTime.Text = report.DateTime()
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ReportTitle.Text = "House Measures with a Senate Draft Disagreed to by the House"
    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand
        'Check if the triggered command is the one we want
        If e.CommandName.CompareTo("pdfLink") = 0 Then
            ' Convert the row index stored in the CommandArgument 
            ' property to an Integer. 
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)

            ' Get the Filename for the clicked row from the 
            ' DataKeys collection of the GridView control. 
            Dim contentID As Integer = _
                Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            ' On this page CommandArgument holds the row index. The row's data key must convert to
            ' an integer, or Convert.ToInt32 throws.
            Dim pdfFilename As String
            Dim reportObj As Webreports = New Webreports
            ' SetFilename has to run before PdfFileName or HtmlFileName is read.
            reportObj.SetFilename(contentID)

            pdfFilename = reportObj.PdfFileName
            ' Redirect ends the response, so the htmlLink check below never runs after a PDF
            ' click.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & pdfFilename)
        End If

        If e.CommandName.CompareTo("htmlLink") = 0 Then
            ' Convert the row index stored in the CommandArgument 
            ' property to an Integer. 
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)

            ' Get the Filename for the clicked row from the 
            ' DataKeys collection of the GridView control. 
            Dim contentID As Integer = _
                Convert.ToInt32(ReportGridView.DataKeys(index).Value)
            Dim htmlFilename As String
            Dim reportObj As Webreports = New Webreports
            reportObj.SetFilename(contentID)

            htmlFilename = reportObj.HtmlFileName

            ' HTML files are also served from BillsLink.
            Response.Redirect(WebConfigurationManager.AppSettings("WebsiteLink") & WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink") & htmlFilename)

        End If
    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click
        GridViewExportUtil.Export("HouseDisagree.xls", Me.ReportGridView)
    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButtonCSV.Click
        GridViewExportUtil.ExportCsv("HouseDisagree.csv", Me.ReportGridView)
    End Sub

    ''' <summary>
    ''' Descriptions are shown or hidden by swapping the page stylesheet. The list item values must
    ''' be exactly "Show" or "Hide". Any other value leaves the current stylesheet in place.
    ''' </summary>
    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged
        If RadioButtonListChangeCSS.SelectedValue = "Show" Then
            stylesheet.Href = "reports_style.css"
        End If
        If RadioButtonListChangeCSS.SelectedValue = "Hide" Then
            stylesheet.Href = "hidedesc.css"
        End If
    End Sub
End Class
