' Exports an ASP.NET GridView as a downloaded file, either as comma-separated text or as an HTML
' table sent with an Excel content type. Both exporters pass each row through
' PrepareControlForExport, which turns links into Labels and drops image buttons and drop-down
' lists. They then use BreakItUp to collect Label text in control order, so only Label text
' reaches the output. The "Measure, Title, and Description" header widens into four columns, and a
' "D", "S" or "H" label merges with the next two labels into one field.
Imports System.Web
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Web.UI


Public Class GridViewExportUtil

    ''' <summary>
    ''' Writes a header line when the grid has one, then one line per data row. Each field is
    ''' followed by ", ", so every line ends with a trailing separator. The footer row is not
    ''' written.
    ''' </summary>
    Public Shared Sub ExportCsv(ByVal filename As String, ByVal gv As GridView)
        ' Clearing the buffered output and headers keeps page markup that was already written out
        ' of the downloaded file.
        HttpContext.Current.Response.Clear()
        HttpContext.Current.Response.ClearHeaders()
        HttpContext.Current.Response.ClearContent()
        HttpContext.Current.Response.AddHeader("content-disposition", String.Format("attachment; filename={0}", filename))
        HttpContext.Current.Response.ContentType = "text/csv"

        Dim strArray As ArrayList
        If Not gv.HeaderRow Is Nothing Then
            PrepareControlForExport(gv.HeaderRow)
            strArray = New ArrayList
            BreakItUp(gv.HeaderRow, strArray)

            Dim headerLine As New System.Text.StringBuilder
            For Each item As String In strArray
                ' The pattern has no wildcard characters, so Like acts as an equality test here,
                ' and the matching header becomes four columns in place of one.
                If item Like "Measure, Title, and Description" Then
                    AddComma("Measure No.", headerLine)
                    AddComma("Measure Title", headerLine)
                    AddComma("Report Title", headerLine)
                    AddComma("Description", headerLine)
                Else
                    AddComma(item, headerLine)
                End If
            Next

            HttpContext.Current.Response.Write(headerLine.ToString)
            HttpContext.Current.Response.Write(Environment.NewLine)
        End If

        For Each gRow As GridViewRow In gv.Rows

            PrepareControlForExport(gRow)
            strArray = New ArrayList
            BreakItUp(gRow, strArray)

            Dim rowLine As New System.Text.StringBuilder
            For i As Integer = 0 To strArray.Count - 1
                Dim item As String = Trim(strArray(i))
                ' For the labels "D", "3" and "Passed", the field is "D 3: Passed", and only the
                ' first of the three labels is trimmed. Adding 2 to the counter, plus the For
                ' step's own 1, skips both consumed labels.
                If item = "D" Or item = "S" Or item = "H" Then
                    AddComma(item & " " & strArray(i + 1) & ": " & strArray(i + 2), rowLine)
                    i = i + 2
                Else
                    AddComma(item, rowLine)
                End If
            Next

            HttpContext.Current.Response.Write(rowLine.ToString)
            HttpContext.Current.Response.Write(Environment.NewLine)

        Next
        ' Ending the response keeps the rest of the page out of the file, and the caller's code
        ' after this call does not run.
        HttpContext.Current.Response.End()
    End Sub

    ''' <summary>
    ''' Swaps commas in the value for underscores so that a value never splits into two columns;
    ''' "Smith, J" becomes "Smith_ J, ".
    ''' </summary>
    Private Shared Sub AddComma(theElement As String, ByRef theBuilder As Text.StringBuilder)
        Dim aString As String
        aString = Replace(theElement, ",", "_")
        theBuilder.Append(aString)
        theBuilder.Append(", ")
    End Sub
    ''' <summary>
    ''' Renders a server-side Table built from the header, data and footer rows to HTML, so the file
    ''' holds HTML markup rather than a native workbook.
    ''' </summary>
    Public Shared Sub Export(ByVal fileName As String, ByVal gv As GridView)
        HttpContext.Current.Response.Clear()
        HttpContext.Current.Response.AddHeader("content-disposition", String.Format("attachment; filename={0}", fileName))
        HttpContext.Current.Response.ContentType = "application/ms-excel"

        Dim sw As New StringWriter()
        Dim hw As New HtmlTextWriter(sw)

        ' Create a table to contain the grid
        Dim theTable As New Table
        theTable.GridLines = gv.GridLines

        Dim x = 0
        If Not gv.HeaderRow Is Nothing Then
            PrepareControlForExport(gv.HeaderRow)
            Dim strArray = New ArrayList
            BreakItUp(gv.HeaderRow, strArray)
            Dim theRow As New TableRow
            For Each item As String In strArray
                Dim theCell As New TableCell
                If item Like "Measure, Title, and Description" Then
                    theCell.Text = "Measure No."
                Else
                    theCell.Text = item
                End If
                theRow.Cells.Add(theCell)
                ' This tests the text after substitution, so a header label that already reads
                ' "Measure No." also gets the three extra columns.
                If theCell.Text = "Measure No." Then
                    For x = 1 To 3
                        Dim extraCell As New TableCell
                        Select Case x
                            Case 1
                                extraCell.Text = "Measure Title"
                            Case 2
                                extraCell.Text = "Report Title"
                            Case 3
                                extraCell.Text = "Description"
                        End Select
                        theRow.Cells.Add(extraCell)
                        extraCell.Dispose()
                    Next

                End If
                theCell.Dispose()
            Next
            theTable.Rows.Add(theRow)
            theRow.Dispose()
        End If

        For Each gRow As GridViewRow In gv.Rows
            PrepareControlForExport(gRow)
            Dim strArray = New ArrayList
            BreakItUp(gRow, strArray)

            Dim aRow As New TableRow
            For i As Integer = 0 To strArray.Count - 1
                Dim aCell As New TableCell
                Dim item As String = Trim(strArray(i))
                ' Same D, S or H merging as in ExportCsv, producing one table cell.
                If item = "D" Or item = "S" Or item = "H" Then
                    aCell.Text = item & " " & strArray(i + 1) & ": " & strArray(i + 2)
                    i = i + 2
                Else
                    aCell.Text = item
                End If
                aRow.Cells.Add(aCell)
                aCell.Dispose()
            Next

            theTable.Rows.Add(aRow)
            aRow.Dispose()
        Next

        ' The footer goes into the table as the prepared GridViewRow itself rather than being
        ' flattened into Label text.
        If Not gv.FooterRow Is Nothing Then
            PrepareControlForExport(gv.FooterRow)
            theTable.Rows.Add(gv.FooterRow)
        End If

        ' render the table into the htmlwriter
        theTable.RenderControl(hw)

        ' render the htmlwriter into the response
        HttpContext.Current.Response.Write(sw.ToString())
        HttpContext.Current.Response.End()
    End Sub

    ''' <summary>
    ''' The walk is depth first: a Label's text is added before its children are searched, so labels
    ''' nested in cells and templates come out flat in page order.
    ''' </summary>
    Private Shared Sub BreakItUp(theRow As Control, ByRef theArray As ArrayList)
        For q As Integer = 0 To theRow.Controls.Count - 1
            Dim anItem As Control = theRow.Controls(q)
            If TypeOf anItem Is Label Then
                theArray.Add(CType(anItem, Label).Text)
            End If

            If anItem.HasControls Then
                BreakItUp(anItem, theArray)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works in place. LinkButton and HyperLink controls become Labels with the same text at the
    ''' same index, so BreakItUp picks them up. ImageButton and DropDownList controls are removed
    ''' and leave no column, and CheckBox controls are kept.
    ''' </summary>
    Private Shared Sub PrepareControlForExport(ByVal theControl As Control)
        Dim i As Integer = 0
        While i < theControl.Controls.Count
            Dim current As Control = theControl.Controls(i)
            If TypeOf current Is LinkButton Then
                theControl.Controls.Remove(current)
                Dim aLabel = New Label
                aLabel.Text = TryCast(current, LinkButton).Text
                theControl.Controls.AddAt(i, aLabel)
                aLabel.Dispose()
            ElseIf TypeOf current Is ImageButton Then
                ' The next control moves down to i, so i stays where it is.
                theControl.Controls.Remove(current)
                i = i - 1
            ElseIf TypeOf current Is HyperLink Then
                theControl.Controls.Remove(current)
                Dim aLabel = New Label
                aLabel.Text = CType(current, HyperLink).Text
                theControl.Controls.AddAt(i, aLabel)
                aLabel.Dispose()
            ElseIf TypeOf current Is DropDownList Then
                theControl.Controls.Remove(current)
                i = i - 1
            ElseIf TypeOf current Is CheckBox Then
            End If

            If current.HasControls() Then
                PrepareControlForExport(current)
            End If
            i = i + 1
        End While
    End Sub
End Class
