' Looks up a single measure by bill type and number. BillType and Number must both be set before
' GetInfo, GetStatus or Exists runs. Each of these methods issues a parameterised query on type
' and number. Exists also copies the measure's file names and p_key into read-only properties, so
' those are filled only after a successful Exists call.
Imports WebShared
Imports System.Data.SqlClient
Imports System.Configuration

Public Class WebInfo

#Region "Declarations"
    Private _billType As String
    Private _number As Integer
#End Region

#Region "Properties"

    ''' <summary>
    ''' The setter accepts a value only if its upper-case form is found in WebShared.BillTypes, and
    ''' it stores that upper-case form. So 'hb' is kept as 'HB' when the list holds 'HB'. Anything
    ''' else throws and leaves the old value in place.
    ''' </summary>
    Public Overridable Property BillType() As String
        Get
            Return _billType
        End Get
        Set(ByVal value As String)
            ' first check the value actually IS a valid bill type, before we save it to our local variable
            Dim _goodBillType As Boolean = False
            For Each _validBillType As String In WebShared.BillTypes
                If UCase(value) = _validBillType Then _goodBillType = True
            Next

            If _goodBillType = True Then
                _billType = UCase(value)
            Else
                Throw New InfoSystemException("WebInfo.BillType: invalid type.")
            End If
        End Set
    End Property
    Public Overridable Property Number() As Integer
        Get
            Return _number
        End Get
        Set(ByVal value As Integer)
            _number = value
        End Set
    End Property
#End Region

#Region "Methods"

    Public Overridable Function GetInfo() As DataSet

        ' In VB a Nothing string equals "", so an unset BillType also fails this check. Number 0
        ' is treated as unset.
        If _billType = "" Then Throw New InfoSystemException("WebInfo.GetInfo: no BillType is set.")
        If _number = 0 Then Throw New InfoSystemException("WebInfo.GetInfo: no Number is set.")

        ' Returns every vw_measure row matching type and number. Any failure is rethrown with the
        ' original message appended.
        Dim _selectQuery = "SELECT * from vw_measure WHERE type=@_billtype and number=@_number"
        Dim _sqlCommand = New SqlCommand(_selectQuery)
        _sqlCommand.Parameters.AddWithValue("@_billtype", _billType)
        _sqlCommand.Parameters.AddWithValue("@_number", _number)

        Try
            Return FillDataSet(_sqlCommand, "Info")
        Catch ex As Exception
            Throw New InfoSystemException("WebInfo.GetInfo: error filling dataset. " & vbCrLf & ex.Message)
        End Try

    End Function

    Public Function GetStatus() As DataSet

        If _billType = "" Then Throw New InfoSystemException("WebInfo.GetStatus: no BillType is set.")
        If _number = 0 Then Throw New InfoSystemException("WebInfo.GetStatus: no Number is set.")

        ' Status rows come back ordered by sortorder.
        Dim _selectQuery = "SELECT * from table_Status WHERE type=@_billtype and number=@_number ORDER BY sortorder"
        Dim _sqlCommand = New SqlCommand(_selectQuery)
        _sqlCommand.Parameters.AddWithValue("@_billtype", _billType)
        _sqlCommand.Parameters.AddWithValue("@_number", _number)

        Try
            Return FillDataSet(_sqlCommand, "Status")
        Catch ex As Exception
            Throw New InfoSystemException("WebInfo.GetStatus: error filling dataset. " & vbCrLf & ex.Message)
        End Try

    End Function

    Public Function Exists() As Boolean

        If _billType = "" Then Throw New InfoSystemException("WebInfo.Exists: no BillType is set.")
        If _number = 0 Then Throw New InfoSystemException("WebInfo.Exists: no Number is set.")

        Dim _selectQuery = "SELECT html_filename, pdf_filename, full_filename, p_key FROM vw_measure where type=@_billtype and number=@_number"
        Dim _openConn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        Dim _command As New SqlClient.SqlCommand(_selectQuery, _openConn)
        Dim _readdata As SqlDataReader
        _command.Parameters.AddWithValue("@_billtype", _billType)
        _command.Parameters.AddWithValue("@_number", _number)

        Try
            _openConn.Open()

            _readdata = _command.ExecuteReader
            ' Only the first row is read. When no row matches, the four properties keep whatever
            ' an earlier call stored.
            If _readdata.Read Then
                _htmlFilename = _readdata.Item("html_filename").ToString
                _pdfFilename = _readdata.Item("pdf_filename").ToString
                _fullFilename = _readdata.Item("full_filename").ToString
                _measureID = _readdata.Item("p_key").ToString
                Exists = True
            Else
                Exists = False
            End If
        Catch ex As Exception
            ' This exception does not include the original error message.
            Throw New InfoSystemException("WebInfo.Exists: error querying for measure info.")
        Finally
            ' The cleanup runs on both the success and failure paths.
            _openConn.Close()
            _command.Dispose()
            _openConn.Dispose()
        End Try

    End Function

#End Region

#Region "Other Public Properties"
    ''' <summary>
    ''' These four fields are set only by Exists and hold nothing until a call finds a row.
    ''' </summary>
    Private _htmlFilename As String
    Private _pdfFilename As String
    Private _fullFilename As String
    Private _measureID As String

    Public ReadOnly Property HtmlFilename() As String
        Get
            Return _htmlFilename
        End Get
    End Property
    Public ReadOnly Property PdfFilename() As String
        Get
            Return _pdfFilename
        End Get
    End Property
    Public ReadOnly Property FullFilename() As String
        Get
            Return _fullFilename
        End Get
    End Property
    Public ReadOnly Property MeasureID() As String
        Get
            Return _measureID
        End Get
    End Property
#End Region

End Class
