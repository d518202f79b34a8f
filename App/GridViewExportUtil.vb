' Turns a GridView's header and data rows into a download, either as comma-separated text or as an
' HTML table sent with an Excel content type. Both exports first run PrepareControlForExport on
' each row, then BreakItUp gathers the text of every Label in it into a list, and each list
' becomes one output line or table row. A header cell reading "Measure, Title, and Description"
' grows into four column names, and a data cell that trims to D, S or H is joined with the two
' cells after it. Each export clears the response before writing and ends it afterwards, so it
' must be the last step of a request.
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class GridViewExportUtil
    Public Shared Sub ExportCsv(ByVal filename As String, ByVal gv As GridView)
        HttpContext.Current.Response.Clear()
        HttpContext.Current.Response.ClearHeaders()
        HttpContext.Current.Response.ClearContent()
        HttpContext.Current.Response.AddHeader("content-disposition", String.Format("attachment; filename={0}", filename))
        HttpContext.Current.Response.ContentType = "text/csv"

        If Not gv.HeaderRow Is Nothing Then
            PrepareControlForExport(gv.HeaderRow)

            Dim theItems As New ArrayList
            BreakItUp(gv.HeaderRow, theItems)

            Dim theExcelLine As New System.Text.StringBuilder

            For Each theElement As String In theItems
                '* if this is the first para of the four-cell para set
                If theElement Like "Measure, Title, and Description" Then
                    AddComma("Measure No.", theExcelLine)
                    AddComma("Measure Title", theExcelLine)
                    AddComma("Report Title", theExcelLine)
                    AddComma("Description", theExcelLine)
                Else
                    AddComma(theElement, theExcelLine)
                End If
            Next

            HttpContext.Current.Response.Write(theExcelLine.ToString())
            HttpContext.Current.Response.Write(Environment.NewLine)
        End If

        For Each mytr As Web.UI.WebControls.GridViewRow In gv.Rows
            PrepareControlForExport(mytr)
            Dim theItems As New ArrayList
            BreakItUp(mytr, theItems)

            Dim theExcelLine As New System.Text.StringBuilder
            Dim k As Integer
            For k = 0 To theItems.Count - 1
                ' Only the marker is trimmed; the two items joined to it keep their spacing.
                Dim theElement As String = Trim(theItems(k))
                '* if this is the first para of the four-cell para set
                If theElement = "D" Or theElement = "S" Or theElement = "H" Then
                    ' For example, the items "D", "12" and "Total" become the single field "D 12:
                    ' Total". The k += 2 plus the loop's own step moves past both consumed items.
                    AddComma(theElement + " " & theItems(k + 1) & ": " & theItems(k + 2), theExcelLine)
                    k += 2
                Else
                    AddComma(theElement, theExcelLine)
                End If
            Next

            HttpContext.Current.Response.Write(theExcelLine.ToString())
            HttpContext.Current.Response.Write(Environment.NewLine)

        Next

        ' Ending the response stops the page from adding its own markup after the CSV lines.
        HttpContext.Current.Response.End()


    End Sub

    ''' <summary>
    ''' Commas become underscores because fields are never quoted, so "a,b" is written as a_b. Every
    ''' field, the last included, is followed by ", ", so each line ends with a trailing separator.
    ''' </summary>
    Private Shared Sub AddComma(ByVal theElement As String, ByRef theBuilder As System.Text.StringBuilder)
        Dim theReplacement = Replace(theElement, ",", "_")
        theBuilder.Append(theReplacement)
        theBuilder.Append(", ")
    End Sub

    ''' <summary>
    ''' Builds a fresh Table from the label texts instead of rendering the GridView itself, then
    ''' writes its HTML. The ms-excel content type has the browser hand that HTML to a spreadsheet
    ''' program.
    ''' </summary>
    Public Shared Sub Export(ByVal fileName As String, ByVal gv As GridView)
        HttpContext.Current.Response.Clear()
        HttpContext.Current.Response.AddHeader("content-disposition", String.Format("attachment; filename={0}", fileName))
        HttpContext.Current.Response.ContentType = "application/ms-excel"

        Dim stringWrite As New System.IO.StringWriter()
        Dim htmlWrite As New System.Web.UI.HtmlTextWriter(stringWrite)

        Dim myTable As New System.Web.UI.WebControls.Table()
        myTable.GridLines = gv.GridLines

        If Not gv.HeaderRow Is Nothing Then
            PrepareControlForExport(gv.HeaderRow)
            Dim theItems As New ArrayList
            BreakItUp(gv.HeaderRow, theItems)

            Dim theExcelLine As New TableRow

            For Each theElement As String In theItems
                Dim myTC As New TableCell

                '* if this is the first para of the four-cell para set
                If theElement Like "Measure, Title, and Description" Then
                    myTC.Text = "Measure No."
                Else
                    myTC.Text = theElement
                End If
                theExcelLine.Cells.Add(myTC)

                ' This tests the cell's text, not the Like match, so a header cell that already
                ' reads "Measure No." also gets the three extra columns.
                If myTC.Text = "Measure No." Then
                    ' then add these columns
                    For x As Integer = 1 To 3 ' these are the three extra columns to add
                        Dim newTC As New TableCell
                        Select Case x
                            Case Is = 1
                                newTC.Text = "Measure Title"
                            Case Is = 2
                                newTC.Text = "Report Title"
                            Case Is = 3
                                newTC.Text = "Description"
                        End Select
                        theExcelLine.Cells.Add(newTC)
                        newTC.Dispose()
                    Next
                End If
                myTC.Dispose()
            Next
            myTable.Rows.Add(theExcelLine)
            theExcelLine.Dispose()
        End If

        For Each mytr As Web.UI.WebControls.GridViewRow In gv.Rows
            PrepareControlForExport(mytr)

            Dim theItems As New ArrayList
            BreakItUp(mytr, theItems)

            Dim theExcelLine As New TableRow

            Dim k As Integer
            For k = 0 To theItems.Count - 1
                Dim myTC As New System.Web.UI.WebControls.TableCell

                Dim theElement As String = Trim(theItems(k))
                '* if this is the first para of the four-cell para set
                If theElement = "D" Or theElement = "S" Or theElement = "H" Then
                    myTC.Text = theElement + " " & theItems(k + 1) & ": " & theItems(k + 2)
                    k += 2
                Else
                    myTC.Text = theElement
                End If
                theExcelLine.Cells.Add(myTC)
                myTC.Dispose()
            Next

            myTable.Rows.Add(theExcelLine)
            theExcelLine.Dispose()
        Next

        ' The footer row goes in whole, without being split into label texts like the other rows.
        If Not gv.FooterRow Is Nothing Then
            PrepareControlForExport(gv.FooterRow)
            myTable.Rows.Add(gv.FooterRow)
        End If

        ' Rendering into the StringWriter first means the whole table is built before anything is
        ' written to the response.
        myTable.RenderControl(htmlWrite)

        HttpContext.Current.Response.Write(stringWrite.ToString())
        HttpContext.Current.Response.End()

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first. A Label's text is added before anything nested inside it, so
    ''' list order follows the order of the controls in the row, and controls that are not labels
    ''' add nothing.
    ''' </summary>
    Private Shared Sub BreakItUp(ByVal theRow As Control, ByRef theArray As ArrayList)
        For i As Integer = 0 To theRow.Controls.Count - 1

            Dim c As Control = theRow.Controls(i)
            If TypeOf c Is Label Then
                theArray.Add(CType(c, Label).Text)
            End If

            If c.HasControls Then
                BreakItUp(c, theArray)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Links become labels with the same text, so BreakItUp reads them. Image buttons and drop-down
    ''' lists are removed and add no columns. The controls are walked from the last one back, so a
    ''' removal moves none of those still to come.
    ''' </summary>
    Private Shared Sub PrepareControlForExport(ByVal control As Control)
        For i As Integer = control.Controls.Count - 1 To 0 Step -1

            Dim current As Control = control.Controls(i)
            If TypeOf current Is LinkButton Then
                control.Controls.Remove(current)

                Dim buttonLabel As New Label
                buttonLabel.Text = CType(current, LinkButton).Text

                control.Controls.AddAt(i, buttonLabel)
                buttonLabel.Dispose()
            ElseIf TypeOf current Is ImageButton Then
                control.Controls.Remove(current)
            ElseIf TypeOf current Is HyperLink Then
                control.Controls.Remove(current)

                Dim linkLabel As New Label
                linkLabel.Text = CType(current, HyperLink).Text

                control.Controls.AddAt(i, linkLabel)
                linkLabel.Dispose()
            ElseIf TypeOf current Is DropDownList Then
                control.Controls.Remove(current)
            ElseIf TypeOf current Is CheckBox Then

            End If

            ' The walk recurses so that links and lists nested inside cells and templates are
            ' handled at any depth.
            If current.HasControls Then
                PrepareControlForExport(current)
            End If
        Next
    End Sub
End Class
