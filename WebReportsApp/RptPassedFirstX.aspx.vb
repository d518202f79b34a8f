Imports System.Web.Configuration
Imports System.Web.UI.WebControls
Partial Public Class RptPassedFirstX
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The default sort runs only on the first load; on postbacks the grid keeps the sort the user
    ''' picked, which sorting again here would undo.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Put user code to initialize the page here
        If Not Page.IsPostBack Then ReportGridView.Sort("type,number", SortDirection.Ascending)
        Dim wr As Webreports = New Webreports
        lblDateTime.Text = wr.DateTime()

        'Get Title from web.config
        SessionTitle.Text = WebConfigurationManager.AppSettings("SessionTitle")
        ' This title and the export file names are the only things that differ from the second
        ' crossover page.
        ReportTitle.Text = "All Measures that Passed First Crossover"

    End Sub

    'This handles the clicking of the link in the table.  The table actually gives the clicked row or column.  It is
    'up to this routine ot determine whether it is a pdfLink or htmlLink and to act accordingly.  The commandArgument
    'is the row number -- which is why there are DataKeys in the gridview.
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        'Which Row Link was clicked
        If e.CommandName.CompareTo("pdfLink") = 0 Then

            'Which Row (Index) was selected
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)

            'Which Key (File Number) is assocatied with the selected Index (Row)
            Dim key As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            ' The command argument is only the row index on the displayed page, so the file number
            ' has to come from DataKeys for that row.
            Dim wr As New Webreports
            wr.SetFilename(key)

            'Which PDF file does the selected row point to
            Dim pdfpath As String = wr.PdfFileName

            'Get the base paths for the different types of files
            Dim Basepath As String = WebConfigurationManager.AppSettings("WebsiteLink") & _
                WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink")
            ' The three settings are joined with no separator, so each must end with whatever
            ' slash the next part needs. Redirect ends the response, so the htmlLink check below
            ' is not reached after a pdf click.
            Response.Redirect(Basepath & pdfpath)

        End If

        'Which Row Link was clicked
        If e.CommandName.CompareTo("htmlLink") = 0 Then

            'Which Row (Index) was selected
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)

            'Which Key (File Number) is assocatied with the selected Index (Row)
            Dim key As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)

            Dim wr As New Webreports
            wr.SetFilename(key)

            'Which HTML File does the selected row point to
            Dim htmlpath As String = wr.HtmlFileName

            'Get the base paths for the different types of files
            Dim Basepath As String = WebConfigurationManager.AppSettings("WebsiteLink") & _
                WebConfigurationManager.AppSettings("SessionLink") & WebConfigurationManager.AppSettings("BillsLink")
            Response.Redirect(Basepath & htmlpath)

        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButton.Click

        GridViewExportUtil.Export("PassedFirstX.xls", Me.ReportGridView)

    End Sub
    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click

        GridViewExportUtil.ExportCsv("PassedFirstX.csv", Me.ReportGridView)

    End Sub

    ''' <summary>
    ''' A selected value other than Show or Hide leaves the current stylesheet in place.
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
