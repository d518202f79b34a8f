Imports System.Web.Configuration

Partial Class RptDisagreeH
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Sort by type, then number, only on the first request. Later postbacks keep the grid's
        ' own sort state, including one the user chose.
        If (Not Page.IsPostBack) Then
            Me.ReportGridView.Sort("type,number", SortDirection.Ascending)
        End If

        ' Get the real date time.
        Dim report As New Webreports()
        Me.lblDateTime.Text = report.DateTime()

        ' Site wide variable to display the name of the current session.
        Me.SessionTitle.Text = WebConfigurationManager.AppSettings.Item("SessionTitle")

        ' Heading of report. 
        Me.ReportTitle.Text = "House Measures with a Senate Draft Disagreed to by the House"

    End Sub

    Protected Sub ReportGridView_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles ReportGridView.RowCommand

        ' Matching is exact and case-sensitive. Commands other than pdfLink and htmlLink pass
        ' through without action.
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

            ' SetFilename(key) runs before the name is read, so the name belongs to this row.
            wr.SetFilename(key)
            FileName = wr.PdfFileName

            ' Redirect ends the response, so execution stops here. The settings are concatenated
            ' without separators and must supply their own slashes.
            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") + WebConfigurationManager.AppSettings.Item("SessionLink") + WebConfigurationManager.AppSettings.Item("BillsLink") + FileName)

        End If

        If (e.CommandName.CompareTo("htmlLink") = 0) Then

            ' Convert the row index stored in the CommandArgument
            ' property to an Integer.
            Dim index As Integer = Convert.ToInt32(e.CommandArgument)

            ' Retrieve the key of the row that contains the command button, 
            ' using the Integer stored above.
            Dim key As Integer = Convert.ToInt32(ReportGridView.DataKeys(index).Value)


            'Build HTML filename
            Dim wr As New Webreports()
            Dim sFileName As String

            wr.SetFilename(key)
            sFileName = wr.HtmlFileName

            Response.Redirect(WebConfigurationManager.AppSettings.Item("WebsiteLink") + WebConfigurationManager.AppSettings.Item("SessionLink") + WebConfigurationManager.AppSettings.Item("BillsLink") + sFileName)

        End If

    End Sub

    Protected Sub ExportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExportButton.Click

        ' The download name is fixed for this report.
        GridViewExportUtil.Export("HouseDisagree.xls", Me.ReportGridView)

    End Sub

    Protected Sub ExportButtonCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportButtonCSV.Click

        GridViewExportUtil.ExportCsv("HouseDisagree.csv", Me.ReportGridView)

    End Sub

    Protected Sub RadioButtonListChangeCSS_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonListChangeCSS.SelectedIndexChanged

        ' Values other than "Show" or "Hide" leave the stylesheet unchanged.
        If Me.RadioButtonListChangeCSS.SelectedValue = "Show" Then

            Me.stylesheet.Href = "reports_style.css"

        End If

        If Me.RadioButtonListChangeCSS.SelectedValue = "Hide" Then

            Me.stylesheet.Href = "hidedesc.css"

        End If
    End Sub

End Class
