' Lists the measures on hearing notices for one calendar day, optionally narrowed by committee
' text. Generate requires HearingDate to be set. Each CommNotice entry becomes a numbered LIKE
' parameter. The parameter name is built once in the query text and again when the parameters are
' added, so both loops must number the entries the same way.
Imports WebShared
Imports System.Data.SqlClient

Public Class RptHearingDay

#Region "Declarations"
    Private _hearingDate As Date
    Private _commNotices As ArrayList
#End Region

#Region "Properties"
    Public Property HearingDate() As Date
        Get
            Return _hearingDate
        End Get
        Set(ByVal value As Date)
            _hearingDate = value
        End Set
    End Property
    Public Property CommNotice() As ArrayList
        Get
            Return _commNotices
        End Get
        Set(ByVal value As ArrayList)
            _commNotices = value
        End Set
    End Property
#End Region


#Region "Methods"
    Public Sub New()
        _commNotices = New ArrayList()
    End Sub

    Public Function Generate() As DataSet

        Dim _sqlCommand As SqlCommand
        Dim _commString As String = ""
        Dim _sqlQuery As String
        Dim _commIndex As Integer = 0

        'Check the required fields have values
        If _hearingDate = Nothing Then Throw New InfoSystemException("RptHearingDay.Generate: no HearingDate set.")

        If _commNotices.Count > 0 Then
            For Each _item As String In _commNotices
                ' Conditions are joined with AND, so a row's committee must contain every listed
                ' string. With 'EDU' and 'FIN', only items whose comm holds both strings match.
                _commString = _commString & " AND Table_HearingItems.Comm LIKE @_comm" & _commIndex.ToString & " "
                _commIndex = _commIndex + 1
            Next
        Else
            ' A single space keeps 'deleted = 0' apart from 'ORDER BY' when no committee is given.
            _commString = " "
        End If


        'Define the Sql query
        _sqlQuery = "select table_hearingitems.comm, dbo.full_filename(M.number, M.draft_sen, M.draft_hse, M.draft_conf, M.type) AS full_filename, M.type, M.number, M.measure_title, M.report_title, dbo.udf_MeasureWithQualifier(M.qual_conam, M.qual_approp, M.qual_genfund, M.qual_splfund, M.qual_revfund, M.qual_genbond, M.qual_splbond) AS qualifier_string, M.description, table_hearingnotice.room, table_hearingnotice.timedate, table_hearingnotice.filename from table_hearingnotice join table_hearingitems on table_hearingitems.notice_key = table_hearingnotice.notice_KEY join table_measure as M on M.p_key = table_hearingitems.p_key where datediff(day, Table_HearingNotice.timedate, @_hearingDate)=0 AND Table_HearingItems.deleted = 0" & _commString & "ORDER BY Table_HearingItems.comm, M.type, M.number"

        'Prepare the sql Command
        _sqlCommand = New SqlCommand(_sqlQuery)
        ' The query compares this value with datediff by day, so notices at any time on that date
        ' match.
        _sqlCommand.Parameters.AddWithValue("@_hearingDate", _hearingDate)
        ' Resetting the counter makes @_comm0 pair with the first entry, matching the numbering
        ' used in the query text.
        _commIndex = 0
        For Each _item As String In _commNotices
            _sqlCommand.Parameters.AddWithValue("@_comm" & _commIndex.ToString, "%" & _item & "%")
            _commIndex = _commIndex + 1
        Next

        'Run the query
        Try
            Return WebShared.FillDataSet(_sqlCommand, "Hearings")
        Catch ex As Exception
            Throw New InfoSystemException("RptHearingDay.Generate: error running query: " & vbCrLf & ex.Message)
        Finally
            _sqlCommand.Dispose()
        End Try


    End Function
#End Region

End Class
