' Validates a bill number such as "HB123", splits it into its type prefix and number, and looks up
' the matching measure key in Table_Measure. CheckValid drives the flow: ValidBillno checks the
' format, Regex.Split separates the parts, and GetMeasureID queries the database and stores the
' key in _measureID, which MeasureID exposes afterwards.
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Configuration

Public Class ValidMeasure

    Private _measureID As Integer

    Public Property MeasureID() As Integer
        Get
            Return _measureID
        End Get
        Set(ByVal value As Integer)
            _measureID = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts a listed two-letter prefix or HCR/SCR followed by a numeric remainder; "HCR12" fails
    ''' the two-letter test ("HC") but passes the three-letter one with "12".
    ''' </summary>
    Private Function ValidBillno(ByVal enterednumber As String) As Boolean
        Dim numberpart As String
        Dim numberpart2Char As String
        Dim typepart As String
        Dim typepart3Char As String

        ' Shorter input is rejected before the Right calls, whose length arguments would otherwise
        ' go negative and throw.
        If Len(enterednumber) < 3 Then
            ValidBillno = False
            Exit Function
        End If

        'Now confirm that bill # can be split as valid bill types (numeric part of 2 character type & valid numeric. )

        typepart = UCase(Left(enterednumber, 2))
        typepart3Char = UCase(Left(enterednumber, 3))
        numberpart = Right(enterednumber, Len(enterednumber) - 2)
        numberpart2Char = Right(enterednumber, Len(enterednumber) - 3)

        If (typepart = "SB" Or typepart = "HB" Or typepart = "HR" Or typepart = "SR" Or typepart = "GM" Or typepart = "JC" Or typepart = "MC" Or typepart = "DC") And _
            IsNumeric(numberpart) Then
            ValidBillno = True
        ElseIf (typepart3Char = "HCR" Or typepart3Char = "SCR") And IsNumeric(numberpart2Char) Then
            ValidBillno = True
        Else : ValidBillno = False

        End If

    End Function

    ''' <summary>
    ''' Returns the p_key of the first matching row; with no row it returns 0 without changing
    ''' _measureID, while a SqlException resets _measureID to 0.
    ''' </summary>
    Public Function GetMeasureID(ByVal type As String, ByVal number As Integer) As Integer
        Dim queryString As String = _
          "SELECT p_key FROM Table_Measure WHERE type=@_type and number=@_number"

        Dim connection As New SqlClient.SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)

        Dim measureCommand As New SqlClient.SqlCommand( _
          queryString, connection)

        measureCommand.Parameters.AddWithValue("@_type", type)
        measureCommand.Parameters.AddWithValue("@_number", number)

        Try
            connection.Open()

            Dim reader As _
            SqlClient.SqlDataReader = _
            measureCommand.ExecuteReader()

            If reader.Read() Then
                _measureID = CInt(reader.Item("p_key"))
            Else
                Return 0
            End If

        Catch ex As SqlException
            _measureID = 0
        Finally
            connection.Close()
        End Try

        Return MeasureID

    End Function

    Public Function CheckValid(ByVal textbox As String) As Array

        Dim Billno As String = UCase(textbox)
        Dim values_array() As String
        Dim b_number As Integer
        Dim b_type As String
        Dim isValid As Boolean
        Dim returnvalue As Integer

        isValid = ValidBillno(Billno)
        If isValid = False Then
            Return Nothing
        End If

        'Split the Billno value into its number & type components

        values_array = Regex.Split(Billno, "(HB)|(HR)|(HCR)|(SB)|(SR)|(SCR)|(GM)|(JC)|(MC)|(DC)", RegexOptions.IgnoreCase)
        b_type = values_array(1)
        b_number = values_array(2)


        returnvalue = GetMeasureID(b_type, b_number)
        ' A result of 0 means no row or a database error, so the caller gets Nothing, as for a
        ' badly formed number.
        If returnvalue = 0 Then
            Return Nothing
        End If

        Return values_array

    End Function


End Class
