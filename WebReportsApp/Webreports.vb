' Supplies DataSets to the report pages. Most methods build a SELECT over a measure or report view
' and pass the command, created without a connection, to WebShared.WebShared.FillDataSet with a
' name string. A few delegate to Reporting.WebInfo or Reporting.RptCommRptList, while SetFilename,
' SetFilenameDD, ResosAdopted and GetPackageRpt open their own connection from the
' ReportsConnString setting. The file-name properties and ReportTitle are filled only as side
' effects of SetFilename, SetFilenameDD and GetPackageRpt, so those calls must come first on the
' same instance. Timeframe words differ: the crossover reports accept "all" and "recent", and the
' other timeframe methods accept "all" and "current".
Imports System.Configuration
Imports System.Data.SqlClient
Imports ValidMeasure

Public Class Webreports

    Private _htmlfilename As String
    Private _pdffilename As String
    Private _measurehtmlfilename As String
    Private _measurepdffilename As String
    Private _commrpthtmlfilename As String
    Private _commrptpdffilename As String
    Private _reporttitle As String

    ''' <summary>
    ''' Loaded from vw_measure.html_filename by SetFilename, and Nothing on a new instance until
    ''' then.
    ''' </summary>
    Public Property HtmlFileName() As String
        Get
            Return _htmlfilename
        End Get
        Set(ByVal value As String)
            _htmlfilename = value
        End Set
    End Property

    Public Property PdfFileName() As String
        Get
            Return _pdffilename
        End Get
        Set(ByVal value As String)
            _pdffilename = value
        End Set
    End Property

    ''' <summary>
    ''' Set by SetFilenameDD only when measure_filename is not NULL, so a NULL leaves any earlier
    ''' value in place (Nothing on a new instance). The MeasurePdf and Commrpt properties follow the
    ''' same rule for their own columns.
    ''' </summary>
    Public Property MeasureHtmlFileName() As String
        Get
            Return _measurehtmlfilename
        End Get
        Set(ByVal value As String)
            _measurehtmlfilename = value
        End Set
    End Property

    Public Property MeasurePdfFileName() As String
        Get
            Return _measurepdffilename
        End Get
        Set(ByVal value As String)
            _measurepdffilename = value
        End Set
    End Property

    Public Property CommrptHtmlFileName() As String
        Get
            Return _commrpthtmlfilename
        End Get
        Set(ByVal value As String)
            _commrpthtmlfilename = value
        End Set
    End Property

    Public Property CommrptPdfFileName() As String
        Get
            Return _commrptpdffilename
        End Get
        Set(ByVal value As String)
            _commrptpdffilename = value
        End Set
    End Property
    ''' <summary>
    ''' Set only by GetPackageRpt, to the package's package_name.
    ''' </summary>
    Public Property ReportTitle() As String
        Get
            Return _reporttitle
        End Get
        Set(ByVal value As String)
            _reporttitle = value
        End Set
    End Property

    ''' <summary>
    ''' Reads only the first matching row. If no row matches, Read returns False and the Item access
    ''' throws. A NULL column gives an empty name. True once the names are loaded.
    ''' </summary>
    Public Function SetFilename(pkey As Integer) As Boolean

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        Dim strsql As String = "SELECT vw_measure.pdf_filename, vw_measure.html_filename, vw_measure.doc_filename FROM vw_measure WHERE p_key = @pkey"
        Dim cmd As SqlCommand = New SqlCommand(strsql, conn)
        cmd.Parameters.AddWithValue("@pkey", pkey)
        Try
            conn.Open()
            Dim dr As SqlDataReader = cmd.ExecuteReader()
            dr.Read()
            _htmlfilename = dr.Item("html_filename").ToString
            _pdffilename = dr.Item("pdf_filename").ToString
            ' Every failure is rethrown, so the method either returns True or throws; it never
            ' returns False.
            SetFilename = True
        Catch ex As Exception
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Loads the four daily-document file names for one table_DailyDocuments key, reading only the
    ''' first matching row.
    ''' </summary>
    Public Function SetFilenameDD(ddkey As Integer) As Boolean

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        Dim strsql As String = "SELECT * FROM table_DailyDocuments WHERE dailydocs_key = @dailydocs_key"
        Dim cmd As SqlCommand = New SqlCommand(strsql, conn)
        cmd.Parameters.AddWithValue("@dailydocs_key", ddkey)
        Try
            conn.Open()
            Dim dr As SqlDataReader = cmd.ExecuteReader()
            ' The Read result is not checked. With no matching row, the first Item access throws,
            ' and the error reaches the caller.
            dr.Read()
            If Not dr.Item("measure_filename") Is DBNull.Value Then
                _measurehtmlfilename = dr.Item("measure_filename")
            End If
            If Not dr.Item("measure_pdf_filename") Is DBNull.Value Then
                _measurepdffilename = dr.Item("measure_pdf_filename")
            End If
            If Not dr.Item("commrpt_filename") Is DBNull.Value Then
                _commrpthtmlfilename = dr.Item("commrpt_filename")
            End If
            If Not dr.Item("commrpt_pdf_filename") Is DBNull.Value Then
                _commrptpdffilename = dr.Item("commrpt_pdf_filename")
            End If
            ' As in SetFilename, the result is either True or an exception.
            SetFilenameDD = True

        Catch ex As Exception
            Throw ex
        Finally
            conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds a sentence giving the current date as a month abbreviation, two-digit day and
    ''' four-digit year, followed by the current time.
    ''' </summary>
    Public Function DateTime() As String
        Dim datestring As String = DateValue(Now).ToString("MMM dd, yyyy")
        ' TimeOfDay carries the default date, so when & turns it into text, Visual Basic shows
        ' only the time, in the current culture's format.
        Dim timestring As Date = TimeOfDay
        Return "This report was generated on " & datestring & " at " & timestring
    End Function

    Public Function GetBillInfo(BillType As String, BillNumber As Integer) As System.Data.DataSet

        Dim info As New Reporting.WebInfo
        info.BillType = BillType
        info.Number = BillNumber

        ' There is no error handling here, so any failure in GetInfo reaches the caller, unlike in
        ' GetBillStatus.
        Return info.GetInfo()
    End Function

    Public Function GetBillStatus(BillType As String, BillNumber As Integer) As System.Data.DataSet

        Dim info As New Reporting.WebInfo
        info.BillType = BillType
        info.Number = BillNumber

        ' Any failure comes back as Nothing, so callers must test the result before binding it.
        Try
            Return info.GetStatus()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function getIntroducer(BillType As String, BillNumber As Integer) As System.Data.DataSet

        Dim info As New Reporting.WebInfo
        info.BillType = BillType
        info.Number = BillNumber
        ' A bill that info reports as not existing yields Nothing. Otherwise the SQL function
        ' dbo.introstring is called with the bill's MeasureID, and its single value comes back in
        ' the column introString.
        If info.Exists = False Then
            Return Nothing
        Else

            Dim strSQL As String = "SELECT dbo.introstring(@pkey) as introString"
            Dim cmd As SqlCommand = New SqlCommand(strSQL)
            cmd.Parameters.AddWithValue("@pkey", info.MeasureID)

            Return WebShared.WebShared.FillDataSet(cmd, "Introstring")

        End If
    End Function

    ''' <summary>
    ''' This method and the next four differ only in the type literal. Each selects the vw_Measure
    ''' rows of one type, sorted by number, and passes that type as FillDataSet's name argument.
    ''' </summary>
    Public Function GMreport() As System.Data.DataSet

        Dim strsql As String = "SELECT * FROM vw_Measure where type='GM' ORDER BY type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "GM")


    End Function

    Public Function SRreport() As System.Data.DataSet

        Dim strsql As String = "SELECT * FROM vw_Measure where type='SR' ORDER BY type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "SR")

    End Function

    Public Function HRreport() As System.Data.DataSet

        Dim strsql As String = "SELECT * FROM vw_Measure where type='HR' ORDER BY type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "HR")

    End Function

    Public Function SCRreport() As System.Data.DataSet

        Dim strsql As String = "SELECT * FROM vw_Measure where type='SCR' ORDER BY type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "SCR")


    End Function

    Public Function HCRreport() As System.Data.DataSet

        Dim strsql As String = "SELECT * FROM vw_Measure where type='HCR' ORDER BY type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "HCR")

    End Function

    ''' <summary>
    ''' Combines three types in one result. ORDER BY type keeps each type's rows together, numbered
    ''' in order within it.
    ''' </summary>
    Public Function JCMCDCreport() As System.Data.DataSet

        Dim strsql As String = "SELECT * FROM vw_measure where type in ('JC', 'MC', 'DC') ORDER BY type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "JCMCDC")

    End Function

    ''' <summary>
    ''' Reads a ready-made report view with no WHERE clause, so the row selection comes from the
    ''' view itself.
    ''' </summary>
    Public Function MeasuresPassedReport() As System.Data.DataSet

        Dim strsql As String = "SELECT * FROM vw_RptFnlDecking05 ORDER BY type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "MeasuresPassed")

    End Function

    Public Function IntentToVeto() As System.Data.DataSet

        ' The join on table_status returns a measure once for each of its status rows with this
        ' code.
        Dim strsql As String = "select * from vw_measure join table_status on Table_status.p_key = vw_measure.p_key where table_status.code=2959 order by vw_measure.type, vw_measure.number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        ' Passes the name MeasuresPassed, the same string that MeasuresPassedReport passes.
        Return WebShared.WebShared.FillDataSet(cmd, "MeasuresPassed")

    End Function

    Public Function VetoList() As System.Data.DataSet

        ' A measure is listed when it has a gm_filename, whatever its type.
        Dim strsql As String = "select * from vw_measure where gm_filename is not null order by type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "Veto")

    End Function

    Public Function VetoOverride() As System.Data.DataSet

        Dim strsql As String = "select * from vw_RptOverride order by type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        ' Passes the same name, Veto, as VetoList.
        Return WebShared.WebShared.FillDataSet(cmd, "Veto")

    End Function

    Public Function ConAm() As System.Data.DataSet

        Dim strsql As String = "SELECT * from vw_RptConAm order by type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "ConAm")

    End Function

    Public Function Acts() As System.Data.DataSet

        ' act_no and relevant_pdf are named before the *, so both appear twice in the result. Rows
        ' without an act number are left out, and the order follows act_no.
        Dim strsql As String = "SELECT table_act.act_no, table_act.relevant_pdf, * FROM vw_Measure JOIN table_act on table_act.p_key=vw_measure.p_key WHERE table_act.act_no IS NOT NULL ORDER BY table_act.act_no"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "Acts")


    End Function


    Public Function ActsWoSignature() As System.Data.DataSet

        ' Same as Acts, narrowed to measures with a table_status row of code 2965; a measure with
        ' several such rows appears once per row.
        Dim strsql As String = "SELECT table_act.act_no, table_act.relevant_pdf, * FROM vw_Measure JOIN table_act on table_act.p_key=vw_measure.p_key JOIN table_status on table_status.p_key = vw_measure.p_key WHERE (table_act.act_no Is Not NULL) AND table_status.code=2965 ORDER BY table_act.act_no"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "ActsWoSignature")


    End Function

    ''' <summary>
    ''' The timeframe only chooses the view, and the view name is joined into the text. The type
    ''' filter and ordering are the same for both views, and only the two listed words map to a
    ''' view.
    ''' </summary>
    Public Function PassedFirstX(timeframe As String) As System.Data.DataSet
        'takes one parameter
        'timeframe: "all" or "recent"

        Dim view As String
        Select Case timeframe
            Case "all"
                view = "vw_rpt1stCrossover01"
            Case "recent"
                view = "vw_rpt1stCrossover01Active"
            Case Else
                view = ""
        End Select

        Dim strsql As String = "SELECT * FROM " & view & " WHERE type not in ('SR', 'HR', 'SCR', 'HCR') order by type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "PassedFirstX")

    End Function

    Public Function PassedSecondX(timeframe As String) As System.Data.DataSet
        'takes one parameter
        'timeframe: "all" or "recent"

        Dim strsql As String
        ' Unlike PassedFirstX, the timeframe changes the base view to vw_measure or
        ' vw_Activemeasure. Each is joined to Table_Deadlines and limited to rows whose
        ' second_crossover flag is 1.
        Select Case timeframe
            Case "all"
                strsql = "SELECT * FROM vw_measure JOIN Table_Deadlines on table_deadlines.p_key=vw_measure.p_key WHERE table_deadlines.second_crossover=1 and vw_measure.type not in ('SR', 'HR', 'SCR', 'HCR') order by vw_measure.type, vw_measure.number"
            Case "recent"
                strsql = "SELECT * FROM vw_Activemeasure JOIN Table_Deadlines on table_deadlines.p_key=vw_Activemeasure.p_key WHERE table_deadlines.second_crossover=1 and vw_Activemeasure.type not in ('SR', 'HR', 'SCR', 'HCR') order by vw_Activemeasure.type, vw_Activemeasure.number"
            Case Else
                strsql = ""
        End Select

        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "PassedSecondX")

    End Function

    ''' <summary>
    ''' Unlike most methods here, it uses its own connection and SqlDataAdapter instead of
    ''' FillDataSet and fills a DataTable named Resos. The Finally block closes the connection on
    ''' both success and failure.
    ''' </summary>
    Public Function ResosAdopted() As System.Data.DataSet

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        Dim strsql As String = "SELECT * from vw_RptFnlDecking07 ORDER BY type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql, conn)

        Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmd)
        Dim ds As DataSet = New DataSet()

        Try
            conn.Open()
            adapter.Fill(ds, "Resos")
        Catch ex As Exception
            Throw ex
        Finally
            conn.Close()
        End Try

        Return ds

    End Function

    Public Function ConferenceCommitteeReport() As System.Data.DataSet

        ' Configures the report object for conference committee reports on bills only and returns
        ' whatever Generate builds.
        Dim report As New Reporting.RptCommRptList
        report.RptType = WebShared.CommRptListType.ConferenceCommitteeReports
        report.RptOnBills = True
        report.RptOnResos = False

        Return report.Generate

    End Function

    Public Function StandingCommitteeRpt(chamber As WebShared.Chamber, timeframe As String) As System.Data.DataSet

        Dim report As New Reporting.RptCommRptList

        ' Only "all" and "current" set RptTimeframe; any other word leaves the report object's own
        ' default.
        Select Case timeframe
            Case "all"
                report.RptTimeframe = WebShared.RptTimeframe.AllMeasures
            Case "current"
                report.RptTimeframe = WebShared.RptTimeframe.ActiveMeasures
        End Select
        report.RptChamber = chamber
        report.RptOnBills = True
        report.RptOnResos = True
        report.RptOnConcResos = True
        report.RptOnAdvCons = True

        Return report.Generate

    End Function

    ''' <summary>
    ''' Both words map to pieces of SQL text that are joined into the query. Chamber "house" with
    ''' timeframe "current" gives SELECT * FROM vw_ActiveMeasure WHERE type IN ('HB'). The query has
    ''' no ORDER BY, so it does not fix the row order.
    ''' </summary>
    Public Function BillsIntroduced(chamber As String, timeframe As String) As System.Data.DataSet

        Dim listTable As String
        Select Case timeframe
            Case "all"
                listTable = "vw_measure"
            Case "current"
                listTable = "vw_ActiveMeasure"
            Case Else
                listTable = ""
        End Select

        Dim billtype As String
        Select Case chamber
            Case "senate"
                billtype = "SB"
            Case "house"
                billtype = "HB"
            Case Else
                billtype = ""
        End Select
        Dim strsql As String = "SELECT * FROM " & listTable & " WHERE type IN ('" & billtype & "')"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "Billintro")
    End Function
    ''' <summary>
    ''' The timeframe picks vw_webHdisag or its Active counterpart, and the query adds no filter or
    ''' ordering of its own.
    ''' </summary>
    Public Function DisagreeH(timeframe As String) As System.Data.DataSet

        Dim strsql As String
        Select Case timeframe
            Case "all"
                strsql = "select * from vw_webHdisag"
            Case "current"
                strsql = "select * from vw_webHdisagActive"
            Case Else
                strsql = ""
        End Select

        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "Hdisagree")

    End Function
    ''' <summary>
    ''' Mirrors DisagreeH over the vw_webSdisag views, passing the name Sdisagree.
    ''' </summary>
    Public Function DisagreeS(timeframe As String) As System.Data.DataSet

        Dim strsql As String
        Select Case timeframe
            Case "all"
                strsql = "select * from vw_webSdisag"
            Case "current"
                strsql = "select * from vw_webSdisagActive"
            Case Else
                strsql = ""
        End Select

        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "Sdisagree")

    End Function

    ''' <summary>
    ''' Works in two steps: it looks up the package's acronym and name by key, then runs the stored
    ''' procedure sp_RptPackage with the acronym through FillDataSet. ReportTitle is set before the
    ''' procedure runs, so a failing procedure still leaves the new title in place while the method
    ''' returns Nothing.
    ''' </summary>
    Public Function GetPackageRpt(package_key As Integer) As System.Data.DataSet

        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        Dim strsql As String = "SELECT package_acro, package_name from Table_Package where package_key = @package_key"
        Dim cmd As SqlCommand = New SqlCommand(strsql, conn)
        cmd.Parameters.AddWithValue("@package_key", package_key)

        Try
            conn.Open()
            Dim dr As SqlDataReader = cmd.ExecuteReader()
            ' With no matching row or a NULL acronym, the next line throws, and the method returns
            ' Nothing with ReportTitle unchanged.
            dr.Read()
            Dim acro As String = dr.Item("package_acro")

            Dim sCmd As SqlCommand = New SqlCommand("sp_RptPackage")
            sCmd.CommandType = CommandType.StoredProcedure
            sCmd.Parameters.AddWithValue("@package_acro", acro)

            _reporttitle = dr.Item("package_name")

            Return WebShared.WebShared.FillDataSet(sCmd, "package_rpt")

        Catch ex As Exception
            Return Nothing
        Finally
            ' Finally runs after FillDataSet has returned, so the lookup connection and its reader
            ' stay open during the procedure call.
            conn.Close()
        End Try

    End Function

    Public Function ReportToLeg() As System.Data.DataSet

        ' Lists measures with gm_type 2 among four types, leaving out any p_key present in
        ' vw_advcons.
        Dim strsql As String = "select * from vw_measure where gm_type=2 and type in ('gm', 'jc', 'dc', 'mc') and p_key not in (select p_key from vw_advcons) order by type, number"
        Dim cmd As SqlCommand = New SqlCommand(strsql)

        Return WebShared.WebShared.FillDataSet(cmd, "ReportToLeg")

    End Function


End Class
