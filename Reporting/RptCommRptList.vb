' Builds and runs the committee report listing query, and looks up the measure key of a single
' report. Callers set the report type, chamber, subject flags and timeframe, then call Generate.
' Generate turns those settings into WHERE conditions on Table_CommRpt, joins a measure view
' chosen by the timeframe, fills a DataSet and leaves a readable title in RptTitle.
' RptNumToMeasureId uses the same type and chamber settings plus RptNumber to fetch one p_key over
' its own connection. Generate can overwrite RptChamber, so a later lookup sees the chamber
' Generate forced.
Imports WebShared
Imports System.Data.SqlClient

Public Class RptCommRptList

#Region "Declarations"
    ''' <summary>
    ''' Generate overwrites this with House for conference reports. RptNumToMeasureId rejects any
    ''' value other than House, Senate, Both or Neither.
    ''' </summary>
    Private _rptChamber As WebShared.Chamber
    ''' <summary>
    ''' Each subject flag that is set adds a pair of measure type codes to the listing, and the set
    ''' flags are combined with OR.
    ''' </summary>
    Private _rptOnAdvCons As Boolean
    Private _rptOnBills As Boolean
    Private _rptOnConcResos As Boolean
    Private _rptOnResos As Boolean
    Private _rptTimeframe As WebShared.RptTimeframe
    Private _rptType As WebShared.CommRptListType
    ''' <summary>
    ''' Rebuilt by each Generate call from the type, subject flags and chamber. It holds nothing
    ''' before the first call.
    ''' </summary>
    Private _rptTitle As String

    ''' <summary>
    ''' Used only by RptNumToMeasureId, where zero is treated as not set.
    ''' </summary>
    Private _rptNumber As Integer

#End Region

#Region "Properties"

    Public Property RptNumber() As Integer
        Get
            Return _rptNumber
        End Get
        Set(ByVal value As Integer)
            _rptNumber = value
        End Set
    End Property

    Public Property RptChamber() As WebShared.Chamber
        Get
            Return _rptChamber
        End Get
        Set(ByVal value As WebShared.Chamber)
            _rptChamber = value
        End Set
    End Property
    Public Property RptOnAdvCons() As Boolean
        Get
            Return _rptOnAdvCons
        End Get
        Set(ByVal value As Boolean)
            _rptOnAdvCons = value
        End Set
    End Property
    Public Property RptOnBills() As Boolean
        Get
            Return _rptOnBills
        End Get
        Set(ByVal value As Boolean)
            _rptOnBills = value
        End Set
    End Property
    Public Property RptOnConcResos() As Boolean
        Get
            Return _rptOnConcResos
        End Get
        Set(ByVal value As Boolean)
            _rptOnConcResos = value
        End Set
    End Property
    Public Property RptOnResos() As Boolean
        Get
            Return _rptOnResos
        End Get
        Set(ByVal value As Boolean)
            _rptOnResos = value
        End Set
    End Property
    Public Property RptTimeframe() As WebShared.RptTimeframe
        Get
            Return _rptTimeframe
        End Get
        Set(ByVal value As WebShared.RptTimeframe)
            _rptTimeframe = value
        End Set
    End Property
    Public Property RptType() As WebShared.CommRptListType
        Get
            Return _rptType
        End Get
        Set(ByVal value As WebShared.CommRptListType)
            _rptType = value
        End Set
    End Property
    Public ReadOnly Property RptTitle() As String
        Get
            Return _rptTitle
        End Get
    End Property
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Builds the query in a fixed order: report type, subject flags, chamber, then timeframe.
    ''' Conditions collect in _whereClauseList and are joined with AND. Subject conditions are first
    ''' joined with OR in _billTypeWhere and added as one bracketed condition. The type step always
    ''' adds a condition, so the WHERE clause is never empty here. The title is assigned afresh
    ''' rather than appended, so each call resets it.
    ''' </summary>
    Public Function Generate() As DataSet
        Dim _whereClause As String = ""
        Dim _whereClauseList As New ArrayList
        Dim _billTypeWhere As New ArrayList
        Dim _finalTypeString As String = ""
        Dim _sqlSELECTQuery As String
        Dim _sqlCommand As SqlCommand


        'Check the report type
        Select Case _rptType
            Case WebShared.CommRptListType.StandingCommitteeReports
                _whereClauseList.Add("Table_CommRpt.confrpt = 0")
                _rptTitle = "Standing Committee Reports "
            Case WebShared.CommRptListType.ConferenceCommitteeReports
                _whereClauseList.Add("Table_CommRpt.confrpt = 1")
                ' Conference reports are always filtered to by_chamber 'H', whatever RptChamber
                ' held, and the new value stays in the field after the call.
                _rptChamber = WebShared.Chamber.House
                _rptTitle = "Conference Committee Reports "

            Case Else
                Throw New InfoSystemException("RptCommRptList.Generate: RptType not set.")
        End Select

        'Check the subject matter of the reports
        If _rptOnAdvCons = True Then
            _billTypeWhere.Add("type in ('GM', 'JC')")
            _rptTitle = _rptTitle & "for Advise and Consent "
        End If

        If _rptOnBills = True Then
            _billTypeWhere.Add("type in ('SB', 'HB')")
            _rptTitle = _rptTitle & "for Bills "
        End If

        If _rptOnConcResos = True Then
            _billTypeWhere.Add("type in ('SCR', 'HCR')")
            _rptTitle = _rptTitle & "for Concurrent Resolutions "
        End If

        If _rptOnResos = True Then
            _billTypeWhere.Add("type in ('SR', 'HR')")
            _rptTitle = _rptTitle & "for Resolutions "
        End If

        'Check the house by which the reports are offered
        Select Case _rptChamber
            Case WebShared.Chamber.Senate
                _whereClauseList.Add("Table_CommRpt.by_chamber = 'S'")
                _rptTitle = _rptTitle & "filed by the Senate"
            Case WebShared.Chamber.House
                _whereClauseList.Add("Table_CommRpt.by_chamber = 'H'")
                ' The House suffix is left off conference titles because the chamber was forced
                ' above rather than chosen by the caller.
                If _rptType <> WebShared.CommRptListType.ConferenceCommitteeReports Then
                    _rptTitle = _rptTitle & "filed by the House"
                End If
            ' Both adds no chamber condition and no title text. Values not listed here do the
            ' same, since there is no Case Else.
            Case WebShared.Chamber.Both
        End Select

        'Create bill type where clause string
        If _billTypeWhere.Count > 0 Then
            For Each _item As String In _billTypeWhere
                _finalTypeString = _finalTypeString & _item & " OR "
            Next
            ' Dropping the last three characters removes 'OR ' but keeps a space. With bills and
            ' resolutions the result is "type in ('SB', 'HB') OR type in ('SR', 'HR') ".
            _finalTypeString = Left(_finalTypeString, Len(_finalTypeString) - 3)
            _whereClauseList.Add("(" & _finalTypeString & ")")
        End If

        If _whereClauseList.Count > 0 Then
            For Each _item As String In _whereClauseList
                _whereClause = _whereClause & _item & " AND "
            Next
            ' Cutting four characters removes 'AND ' but keeps the trailing space. That space
            ' separates the clause from 'ORDER BY', which is appended below without a leading
            ' space.
            _whereClause = " WHERE " & Left(_whereClause, Len(_whereClause) - 4)
        End If

        'Build sql SELECT query
        Select Case _rptTimeframe
            Case WebShared.RptTimeframe.ActiveMeasures
                _sqlSELECTQuery = "SELECT Table_CommRpt.rpt_no, vw_Activemeasure.*, dbo.stdcomm_filename(table_commrpt.commrpt_key) as stdcomm_filename, table_commrpt.conf_draftcomm,table_commrpt.hse_draftcomm, table_commrpt.sen_draftcomm FROM Table_CommRpt JOIN vw_Activemeasure ON vw_Activemeasure.p_key = Table_CommRpt.p_key " & _whereClause & "ORDER BY Table_CommRpt.rpt_no"
            Case WebShared.RptTimeframe.AllMeasures
                _sqlSELECTQuery = "SELECT Table_CommRpt.rpt_no, vw_measure.*, dbo.stdcomm_filename(table_commrpt.commrpt_key) as stdcomm_filename, table_commrpt.conf_draftcomm,table_commrpt.hse_draftcomm, table_commrpt.sen_draftcomm FROM Table_CommRpt JOIN vw_measure ON vw_measure.p_key = Table_CommRpt.p_key " & _whereClause & "ORDER BY Table_CommRpt.rpt_no"
            Case Else
                Throw New InfoSystemException("RptCommRptList.Generate: RptTimeframe not set.")
        End Select
        _sqlCommand = New SqlCommand(_sqlSELECTQuery)

        Return FillDataSet(_sqlCommand, "CommitteeReports")

    End Function

    ''' <summary>
    ''' Returns the p_key of the report matching type, chamber and RptNumber. Unlike Generate, it
    ''' does not force House for conference reports. Both or Neither add no chamber condition, and
    ''' the type and number always add one condition each.
    ''' </summary>
    Public Function RptNumToMeasureId() As Integer

        Dim _whereClauseList As New ArrayList
        Dim _whereClause As String
        Dim _sqlSELECTQuery As String
        Dim _pKey As Integer
        Dim _sqlCommand As SqlCommand
        Dim _openConn As SqlConnection

        'Builds the WHERE clause
        Select Case _rptType
            Case WebShared.CommRptListType.ConferenceCommitteeReports
                _whereClauseList.Add("Table_CommRpt.confrpt=1")
            Case WebShared.CommRptListType.StandingCommitteeReports
                _whereClauseList.Add("Table_CommRpt.confrpt=0")
            Case Else
                Throw New InfoSystemException("RptCommRptList.RptNumToMeasureId: RptType not set.")
        End Select

        Select Case _rptChamber
            Case WebShared.Chamber.House
                _whereClauseList.Add("Table_CommRpt.by_chamber='H'")
            Case WebShared.Chamber.Senate
                _whereClauseList.Add("Table_CommRpt.by_chamber='S'")
            Case WebShared.Chamber.Both, WebShared.Chamber.Neither
            Case Else
                Throw New InfoSystemException("RptCommRptList.RptNumToMeasureId: RptChamber not set.")
        End Select

        ' Zero counts as not set, so report number 0 can never be looked up.
        If _rptNumber = 0 Then Throw New InfoSystemException("RptCommRptList.RptNumToMeasureId: RptNumber not set.")
        _whereClauseList.Add("Table_CommRpt.rpt_no=" & _rptNumber.ToString)

        _whereClause = ""
        For Each _item As String In _whereClauseList
            _whereClause = _whereClause & _item & " AND "
        Next
        _whereClause = " WHERE " & Left(_whereClause, Len(_whereClause) - 4)

        _sqlSELECTQuery = "SELECT p_key FROM Table_CommRpt" & _whereClause

        _openConn = New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)

        _sqlCommand = New SqlCommand(_sqlSELECTQuery, _openConn)

        Try
            _openConn.Open()
            ' ExecuteScalar takes the first column of the first row. With no matching row it
            ' returns Nothing, which converts to 0 and triggers the check that follows.
            _pKey = _sqlCommand.ExecuteScalar
            If _pKey = 0 Then Throw New InfoSystemException("RptCommRptList.RptNumToMeasureId: p_key = 0")
        Catch ex As InfoSystemException
            Throw ex
        Catch ex As Exception
            Throw New InfoSystemException("RptCommRptList.RptNumToMeasureId: error with sql: " & ex.Message)
        Finally
            _openConn.Close()
        End Try

        Return _pKey


    End Function
#End Region

End Class
