Imports System.Web.Configuration

Partial Class RptPassedSecondX
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sort by type, then number, only on the first request. On postbacks the grid keeps its
        ' own sort state, so sorting again here would undo a column the user picked.
        If (Not Page.IsPostBack) Then

            '"type,number" corresponds to the columns to be sorted.
            Me.ReportGridView.Sort("type,number", SortDirection.Ascending)

        End If

        ' Get the real date time.
        Dim report As New Webreports()
        lblDateTime.Text = report.DateTime()

        ' Site wide variable to display the name of the current session.
        Me.SessionTitle.Text = WebConfigurationManager.AppSettings.Item("SessionTitle")

        ' Heading of report. 
        Me.ReportTitle.Text = "All Measures that Passed Second Crossover"

    End Sub

    '----------------- Open PDF-------------------------------
    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        ' Command names must match exactly, case included. Other commands, such as sorting, fall
        ' through both checks without action.
        If (e.CommandName.CompareTo("pdfLink") = 0) Then
            ' Convert the row index stored in the CommandArgument
            ' property to an Integer.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)

            ' Retrieve the key of the row that contains the command button, 
            ' using the Integer stored above.
            Dim key As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)


            ' Build pdf filename
            Dim wr As New Webreports()
            Dim FileName As String

            ' The file name is read only after SetFilename has been given this row's key.
            wr.SetFilename(key)
            FileName = wr.PdfFileName

            ' The three settings are joined as they stand, so each must carry its own slashes, and
            ' a missing key adds nothing. Redirect ends the response here, so the htmlLink check
            ' below never runs for this request.
            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") + WebConfigurationManager.AppSettings.Item("SessionLink") + WebConfigurationManager.AppSettings.Item("BillsLink") + FileName)

        End If

        '---------------------------------------Open HTML Version ------------------------------------------------
        If (e.CommandName.CompareTo("htmlLink") = 0) Then

            ' Convert the row index stored in the CommandArgument
            ' property to an Integer.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)

            ' Retrieve the key of the row that contains the command button, 
            ' using the Integer stored above.
            Dim key As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)


            ' Build HTML filename
            Dim wr As New Webreports()
            Dim sFileName As String
            wr.SetFilename(key)
            sFileName = wr.HtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") + WebConfigurationManager.AppSettings.Item("SessionLink") + WebConfigurationManager.AppSettings.Item("BillsLink") + sFileName)

        End If
    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click

        ' The download name is fixed for this report.
        GridViewExportUtil.Export("PassedSecondX.xls", Me.ReportGridView)

    End Sub

    ' ----------------------------------------Export CSV ------------------------------------------------

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click

        GridViewExportUtil.ExportCsv("PassedSecondX.csv", Me.ReportGridView)

    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged

        ' Only "Show" and "Hide" change the stylesheet. Any other value leaves the current one in
        ' place.
        If Me.RadioButtonListChangeCSS.SelectedValue = "Show" Then

            Me.stylesheet.Href = "reports_style.css"

        End If

        If Me.RadioButtonListChangeCSS.SelectedValue = "Hide" Then

            Me.stylesheet.Href = "hidedesc.css"

        End If

    End Sub

   
End Class
