' Builds the hearing notice report query from the filters that are set and records a matching
' heading. Generate works through timeframe, measure, committee or concurrence, and legislator, in
' that order. Each step appends to ReportHeading, adds a condition to a list, and adds any values
' as named parameters on one shared command. The list is then joined with AND behind a fixed
' Deleted=0 test, and the report type chooses which SELECT and joins the clause is attached to.
' ReportHeading is meaningful only after Generate, which rebuilds it on every call.
Imports WebShared
Imports System.Data.SqlClient

Public Class RptHearingNotice

#Region "Declarations"
    Private _hearingDate As Date
    Private _legislator As String
    Private _timeRange As WebShared.Timeframe
    Private _rptType As WebShared.NoticeRptType
    ''' <summary>
    ''' ByCommittee matches these strings against the hearing item's comm, and ByConcurrence matches
    ''' them against referral text. AllAndBranded ignores them.
    ''' </summary>
    Private _commNotices As New ArrayList
    ''' <summary>
    ''' TypeSplit and NumberSplit break this into a type and a number. An empty value means all
    ''' measures.
    ''' </summary>
    Private _measureNotices As String
    Private _reportHeading As String
#End Region

#Region "Properties"
    Public ReadOnly Property ReportHeading() As String
        Get
            ReportHeading = _reportHeading
        End Get
    End Property

    Public Property MeasureNotices() As String
        Get
            Return _measureNotices
        End Get
        Set(ByVal value As String)
            _measureNotices = value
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
    Public Property RptType() As WebShared.NoticeRptType
        Get
            Return _rptType
        End Get
        Set(ByVal value As WebShared.NoticeRptType)
            _rptType = value
        End Set
    End Property
    Public Property TimeRange() As WebShared.Timeframe
        Get
            Return _timeRange
        End Get
        Set(ByVal value As WebShared.Timeframe)
            _timeRange = value
        End Set
    End Property
    Public Property Legislator() As String
        Get
            Return _legislator
        End Get
        Set(ByVal value As String)
            _legislator = value
        End Set
    End Property
    Public Property HearingDate() As Date
        Get
            Return _hearingDate
        End Get
        Set(ByVal value As Date)
            _hearingDate = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    Public Function Generate() As DataSet
        ' The mapping is stored in the field, so RptType reads ByCommittee after the call.
        If _rptType = WebShared.NoticeRptType.Default Then _rptType = WebShared.NoticeRptType.ByCommittee
        Dim _sqlQuery As String
        Dim _queryWhereClauseList As New ArrayList
        Dim _sqlCommand As New SqlCommand
        Dim _paramIndex As Integer = 0


        ' Build the reporting timeframe string 
        Select Case _timeRange
            Case WebShared.Timeframe.FutureAndPresent
                _reportHeading = "Hearing notices"
                ' datediff counts days from timedate to today. A result of 0 or less keeps notices
                ' dated today or later; a result above 0 keeps earlier ones.
                _queryWhereClauseList.Add("(datediff(day, Table_HearingNotice.timedate, getdate()) <= 0)")
            Case WebShared.Timeframe.Past
                _reportHeading = "Past hearing notices"
                _queryWhereClauseList.Add("(datediff(day, Table_HearingNotice.timedate, getdate()) > 0)")
            Case WebShared.Timeframe.Today
                _reportHeading = "Today's hearing notices"
                _queryWhereClauseList.Add("(datediff(day, Table_HearingNotice.timedate, getdate()) = 0)")
            Case WebShared.Timeframe.SpecificDate
                ' With no date set, this case adds no date condition at all, so notices from every
                ' date are listed.
                If _hearingDate = Nothing Then
                    _reportHeading = "Hearing notices"
                Else
                    _reportHeading = _hearingDate.ToString("d") & " hearing notices"
                    _queryWhereClauseList.Add("datediff(day, table_hearingnotice.timedate, @_hearingDate)=0")
                    _sqlCommand.Parameters.AddWithValue("@_hearingDate", _hearingDate)
                End If
            ' Any other timeframe behaves like FutureAndPresent.
            Case Else
                _reportHeading = "Hearing notices"
                _queryWhereClauseList.Add("(datediff(day, Table_HearingNotice.timedate, getdate()) <= 0)")
        End Select


        'Add measure statements to list if any exist
        If _measureNotices = "" Then
            _reportHeading = _reportHeading & " for all House and Senate measures"
        Else
            _reportHeading = _reportHeading & " for measure number " & _measureNotices

            ' Both type and number must match, which restricts the report to a single measure.
            _queryWhereClauseList.Add("vw_Measure.type=@_measureType ")
            _sqlCommand.Parameters.AddWithValue("@_measureType", TypeSplit(_measureNotices))
            _queryWhereClauseList.Add("number=@_measureNumber")
            _sqlCommand.Parameters.AddWithValue("@_measureNumber", NumberSplit(_measureNotices))
        End If


        ' Only one branch runs, so parameter numbering starts at 0 in whichever branch applies.
        If _rptType = NoticeRptType.ByCommittee Then
            'Add comm statement to list if any exist
            If _commNotices.Count = 0 Then
                _reportHeading = _reportHeading & " in all committees"
            Else
                Dim _commQueryPart As String = ""
                _reportHeading = _reportHeading & " in "
                ' Committees are joined with OR here. 'EDU' and 'FIN' give
                ' '(Table_HearingItems.Comm LIKE @_comm0) OR (Table_HearingItems.Comm LIKE
                ' @_comm1) ' and a heading ending ' in EDU, FIN'.
                For Each _item In _commNotices
                    _reportHeading = _reportHeading & _item & ", "
                    _commQueryPart = _commQueryPart & "(Table_HearingItems.Comm LIKE @_comm" & _paramIndex.ToString & ") OR "
                    _sqlCommand.Parameters.AddWithValue("@_comm" & _paramIndex.ToString, "%" & _item & "%")
                    _paramIndex = _paramIndex + 1
                Next
                ' Removes the trailing ', ' after the last committee name. The next line likewise
                ' removes 'OR ' after the last condition.
                _reportHeading = Left(_reportHeading, Len(_reportHeading) - 2)
                _commQueryPart = Left(_commQueryPart, Len(_commQueryPart) - 3)
                _queryWhereClauseList.Add("(" & _commQueryPart & ")")
            End If

        ElseIf _rptType = NoticeRptType.ByConcurrence Then
            'Add table_hearingitems.comm statement to list if any exist
            _reportHeading = _reportHeading & " referred to "
            ' Concurrence reports are limited to conference notices. They are also limited to
            ' measures whose latest Senate or House referral contains one of the committee
            ' strings.
            _queryWhereClauseList.Add("table_hearingnotice.conf = 1")
            Dim _commQueryPart As String = ""
            For Each _item In _commNotices
                _reportHeading = _reportHeading & _item & ", "
                _commQueryPart = _commQueryPart & "(Table_HearingItems.p_key in (select p_key from table_referral where ref like @_ref" & _paramIndex.ToString & " and (latest_sref=1 or latest_href=1))) OR "
                _sqlCommand.Parameters.AddWithValue("@_ref" & _paramIndex.ToString, "%" & _item & "%")
                _paramIndex = _paramIndex + 1
            Next
            _reportHeading = Left(_reportHeading, Len(_reportHeading) - 2)
            _commQueryPart = Left(_commQueryPart, Len(_commQueryPart) - 3)
            _queryWhereClauseList.Add("(" & _commQueryPart & ")")

        End If

        ' Add the _legislator too if any exist
        If _legislator <> "" Then
            ' The legislator is matched exactly on distinct_name. This filter also restricts
            ' the report to conference notices. Only ByConcurrence joins table_legislators; the
            ' other reports keep the measures that have this legislator as a conferee.
            _reportHeading = _reportHeading & " for " & _legislator
            ' ByConcurrence can filter on table_legislators directly because its query already
            ' joins that table.
            If _rptType = NoticeRptType.ByConcurrence Then
                _queryWhereClauseList.Add("table_legislators.distinct_name=@_legislator")
            Else
                _queryWhereClauseList.Add("Table_HearingItems.p_key in (select table_confcomm.p_key from table_confcomm join table_legislators on table_legislators.leg_key = table_confcomm.leg_key where table_legislators.distinct_name=@_legislator)")
            End If
            _sqlCommand.Parameters.AddWithValue("@_legislator", _legislator)
            ' For ByConcurrence this repeats the conf = 1 condition added earlier, which leaves
            ' the result unchanged.
            _queryWhereClauseList.Add("table_hearingnotice.conf=1")
        End If


        ' Add the where statement 
        Dim _whereClause As String
        ' Deleted items are always left out, also when no other condition was added.
        If _queryWhereClauseList.Count = 0 Then
            _whereClause = " WHERE Table_HearingItems.Deleted=0"
        Else
            _whereClause = " WHERE Table_HearingItems.Deleted=0 AND "
            For Each _item In _queryWhereClauseList
                _whereClause = _whereClause & _item & " AND "
            Next
            ' Removes 'AND ' after the last condition. The query text adds its own space before
            ' ORDER BY.
            _whereClause = Left(_whereClause, Len(_whereClause) - 4)
        End If

        ' Build the sql query 
        _sqlQuery = ""
        Select Case _rptType
            Case NoticeRptType.ByCommittee
                _sqlQuery = "Select vw_measure.*, Table_HearingNotice.timedate, Table_HearingNotice.room, Table_HearingItems.comm, Table_HearingNotice.filename, Table_HearingItems.hse_drafthear, Table_HearingItems.sen_drafthear, Table_HearingItems.conf_drafthear FROM Table_HearingItems JOIN Table_HearingNotice on Table_HearingItems.notice_key = Table_HearingNotice.notice_key JOIN vw_Measure ON vw_Measure.p_key = Table_HearingItems.p_key" & _whereClause & " ORDER BY vw_measure.type, vw_measure.number"
            ' This query starts from table_confcomm, so a measure with several conferee rows can
            ' appear once per row unless the legislator filter narrows it.
            Case NoticeRptType.ByConcurrence
                _sqlQuery = "select vw_measure.*, table_hearingitems.p_key, table_hearingitems.hearitem_key,  table_hearingnotice.timedate, table_hearingnotice.room, table_hearingnotice.filename, Table_ConfComm.chair_member, dbo.udf_ConfereesHouse(table_hearingitems.p_key) as HouseConferees, dbo.udf_ConfereesSenate(table_hearingitems.p_key) as SenateConferees, dbo.udf_LatestHRef(table_hearingitems.p_key) as LatestHouseRef, dbo.udf_LatestSRef(table_hearingitems.p_key) as LatestSenateRef from table_confcomm join table_legislators on table_legislators.leg_key = table_confcomm.leg_key join table_hearingitems on table_hearingitems.p_key=table_confcomm.p_key join table_hearingnotice on table_hearingnotice.notice_key = table_hearingitems.notice_key join vw_measure on vw_measure.p_key = table_confcomm.p_key" & _whereClause & " ORDER BY vw_measure.type, vw_measure.number"
            ' Lists every matching item with conferee and referral columns, without any committee
            ' condition.
            Case NoticeRptType.AllAndBranded
                _sqlQuery = "select vw_measure.*, table_hearingitems.p_key, table_hearingitems.hearitem_key, table_hearingnotice.timedate, table_hearingnotice.room, table_hearingnotice.filename, dbo.udf_ConfereesHouse(table_hearingitems.p_key) as HouseConferees, dbo.udf_ConfereesSenate(table_hearingitems.p_key) as SenateConferees, dbo.udf_LatestHRef(table_hearingitems.p_key) as LatestHouseRef, dbo.udf_LatestSRef(table_hearingitems.p_key) as LatestSenateRef from table_hearingitems join vw_measure on vw_measure.p_key = table_hearingitems.p_key join table_hearingnotice on table_hearingnotice.notice_key=table_hearingitems.notice_key" & _whereClause & " ORDER BY vw_measure.type, vw_measure.number"
            ' Default never reaches this point because it was mapped to ByCommittee at the start.
            Case Else
                Throw New InfoSystemException("RptHearingNotice.Generate: invalid report type " & CStr(_rptType))
        End Select


        ' Parameters were added before the text was set; named parameters need no particular
        ' order.
        _sqlCommand.CommandText = _sqlQuery
        Return WebShared.FillDataSet(_sqlCommand, "Hearings")

    End Function
#End Region

End Class
