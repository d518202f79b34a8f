' Builds the data behind a set of web reports on legislative measures. Most report methods put
' together a fixed SQL query, often picking a view or query from a timeframe string such as "all",
' "recent" or "current". They pass a command with no connection to WebShared.FillDataSet and
' return its DataSet under a named table. A few methods open their own connection from the
' ReportsConnString setting instead, either to read one row into the private fields or to fill a
' DataSet directly. Other reports come from WebInfo or RptCommRptList. Outside the property
' setters, only SetFilename, SetFilenameDD and GetPackageRpt assign the filename and title fields,
' so one of them must run before the matching property is read.
Imports System.Configuration
Imports System.Data.SqlClient
Imports WebShared
Imports Reporting

Public Class Webreports
    ''' <summary>
    ''' Filled by SetFilename with the measure's HTML and PDF names from vw_measure.
    ''' </summary>
    Private _htmlfilename As String
    Private _pdffilename As String
    ''' <summary>
    ''' Filled by SetFilenameDD from one daily documents row; each keeps its previous value when its
    ''' column is NULL.
    ''' </summary>
    Private _measurehtmlfilename As String
    Private _measurepdffilename As String
    Private _commrpthtmlfilename As String
    Private _commrptpdffilename As String
    ''' <summary>
    ''' Set by GetPackageRpt to the package_name of the package being reported.
    ''' </summary>
    Private _reporttitle As String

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

    Public Property ReportTitle() As String
        Get
            Return _reporttitle
        End Get
        Set(ByVal value As String)
            _reporttitle = value
        End Set
    End Property

    ' **
    ' Purpose:     Get the filenames of measures report to load into the nav bar
    ' to display to the user.
    ' ** 
    Public Function SetFilename(ByVal pkey As Integer) As Boolean

        Dim comm As SqlCommand
        Dim cnn As New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        ' The key travels as the @pkey parameter rather than being built into the SQL text, so no
        ' quoting of the integer is needed.
        Dim commandstring As String = "SELECT vw_measure.pdf_filename, vw_measure.html_filename, vw_measure.doc_filename FROM vw_measure WHERE p_key = @pkey"

        comm = New SqlCommand(commandstring, cnn)
        comm.Parameters.AddWithValue("@pkey", pkey)

        Try
            cnn.Open()
            Dim rdr As SqlDataReader = comm.ExecuteReader
            ' The result of Read is not checked; if no row matches, the column reads below throw
            ' and the Catch passes the error on, so the function returns True or raises, never
            ' False.
            rdr.Read()

            ' A NULL html_filename or pdf_filename gives an empty name.
            _htmlfilename = rdr("html_filename").ToString
            _pdffilename = rdr("pdf_filename").ToString
            SetFilename = True
        Catch ex As Exception
            Throw ex
        Finally
            ' Finally runs on both success and error, so the connection is closed either way.
            cnn.Close()
        End Try
    End Function

    ' **
    ' Purpose:     Get the filenames of DD report to load into the nav bar
    ' to display to the user.
    ' ** 
    Public Function SetFilenameDD(ByVal ddkey As Integer) As Boolean

        Dim comm As SqlCommand
        Dim cnn As New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        ' The columns are later read by name from SELECT *, so table_DailyDocuments must have
        ' measure_filename, measure_pdf_filename, commrpt_filename and commrpt_pdf_filename.
        Dim commandstring As String = "SELECT * FROM table_DailyDocuments WHERE dailydocs_key = @dailydocs_key"

        comm = New SqlCommand(commandstring, cnn)
        comm.Parameters.AddWithValue("@dailydocs_key", ddkey)

        Try
            cnn.Open()
            Dim rdr As SqlDataReader = comm.ExecuteReader
            ' As in SetFilename, an unmatched key makes the column reads throw, and the error
            ' reaches the caller.
            rdr.Read()

            ' Each NULL column is skipped rather than cleared, so a reused instance can still
            ' expose a name set by an earlier call; a non-null value is stored through VB's
            ' implicit conversion to String.
            If rdr("measure_filename") IsNot DBNull.Value Then
                _measurehtmlfilename = rdr("measure_filename")
            End If
            If rdr("measure_pdf_filename") IsNot DBNull.Value Then
                _measurepdffilename = rdr("measure_pdf_filename")
            End If
            If rdr("commrpt_filename") IsNot DBNull.Value Then
                _commrpthtmlfilename = rdr("commrpt_filename")
            End If
            If rdr("commrpt_pdf_filename") IsNot DBNull.Value Then
                _commrptpdffilename = rdr("commrpt_pdf_filename")
            End If
            SetFilenameDD = True

        Catch ex As Exception
            Throw ex
        Finally
            cnn.Close()
        End Try
    End Function


    ' **
    ' Purpose:     Returns date and time in format of "This report was generated on Mon dd, yyyy at <time>" for use on web reports
    ' **
    Public Function DateTime() As String
        Dim datestring As String
        Dim timestring As Date

        ' DateValue drops the time part, and the format gives a three-letter month, a two-digit
        ' day and a four-digit year.
        datestring = DateValue(Now).ToString("MMM dd, yyyy")
        ' TimeOfDay returns a Date whose date part is the minimum value, so VB's string conversion
        ' in the concatenation below writes only the time, in the server culture's time format.
        timestring = TimeOfDay

        DateTime = "This report was generated on " & datestring & " at " & timestring
    End Function

    ' **
    ' Purpose:     Returns dataset with bill information from the WebInfo class
    ' **
    Public Function GetBillInfo(ByVal BillType As String, ByVal BillNumber As Integer) As DataSet
        ' Both keys are set on the WebInfo before GetInfo runs; any exception from GetInfo reaches
        ' the caller, unlike in GetBillStatus.
        Dim info As WebInfo
        info = New WebInfo
        info.BillType = BillType
        info.Number = BillNumber
        GetBillInfo = info.GetInfo
    End Function

    Public Function GetBillStatus(ByVal BillType As String, ByVal BillNumber As Integer) As DataSet
        Dim info As WebInfo
        info = New WebInfo
        info.BillType = BillType
        info.Number = BillNumber
        ' Any failure in GetStatus is caught and turned into Nothing, so callers must test the
        ' result for Nothing instead of catching an exception.
        Try
            GetBillStatus = info.GetStatus
        Catch ex As Exception
            GetBillStatus = Nothing
        End Try
    End Function

    Public Function getIntroducer(ByVal BillType As String, ByVal BillNumber As Integer) As DataSet
        Dim comm As SqlCommand
        Dim info As WebInfo
        info = New WebInfo
        info.BillType = BillType
        info.Number = BillNumber

        ' An unknown bill returns Nothing before any query runs, so MeasureID is only read for a
        ' measure that exists.
        If Not (info.Exists) Then
            Return Nothing
        End If

        ' Calls the scalar database function dbo.introstring with the measure's key, which gives a
        ' single row with one introString column.
        Dim commandString As String = "SELECT dbo.introstring(@pkey) as introString"
        comm = New SqlCommand(commandString)
        comm.Parameters.AddWithValue("@pkey", info.MeasureID)

        ' No connection is set on the command here; FillDataSet is given the bare command and
        ' returns the DataSet with the table named Introstring.
        getIntroducer = WebShared.WebShared.FillDataSet(comm, "Introstring")

    End Function

    Public Function GMreport() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' Each of the five single-type reports below filters vw_Measure on one type code, sorts by
        ' number and names the result table after that code.
        commandstring = "SELECT * FROM vw_Measure where type='GM' ORDER BY type, number"
        comm = New SqlCommand(commandstring)
        GMreport = WebShared.WebShared.FillDataSet(comm, "GM")
    End Function

    Public Function SRreport() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        commandstring = "SELECT * FROM vw_Measure where type='SR' ORDER BY type, number"
        comm = New SqlCommand(commandstring)
        SRreport = WebShared.WebShared.FillDataSet(comm, "SR")
    End Function

    Public Function HRreport() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        commandstring = "SELECT * FROM vw_Measure where type='HR' ORDER BY type, number"
        comm = New SqlCommand(commandstring)
        HRreport = WebShared.WebShared.FillDataSet(comm, "HR")
    End Function
    Public Function SCRreport() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        commandstring = "SELECT * FROM vw_Measure where type='SCR' ORDER BY type, number"
        comm = New SqlCommand(commandstring)
        SCRreport = WebShared.WebShared.FillDataSet(comm, "SCR")
    End Function
    Public Function HCRreport() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        commandstring = "SELECT * FROM vw_Measure where type='HCR' ORDER BY type, number"
        comm = New SqlCommand(commandstring)
        HCRreport = WebShared.WebShared.FillDataSet(comm, "HCR")
    End Function

    Public Function JCMCDCreport() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' Puts three type codes into one table; ORDER BY type keeps each type's rows together, and
        ' number sorts them within the type.
        commandstring = "SELECT * FROM vw_measure where type in ('JC', 'MC', 'DC') ORDER BY type, number"
        comm = New SqlCommand(commandstring)
        JCMCDCreport = WebShared.WebShared.FillDataSet(comm, "JCMCDC")
    End Function

    Public Function MeasuresPassedReport() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' Reads a prebuilt view as it stands, sorted by type, then number.
        commandstring = "SELECT * FROM vw_RptFnlDecking05 ORDER BY type, number"
        comm = New SqlCommand(commandstring)
        MeasuresPassedReport = WebShared.WebShared.FillDataSet(comm, "MeasuresPassed")
    End Function

    Public Function IntentToVeto() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' Keeps measures that have a table_status row with code 2959; a measure with several such
        ' rows appears once for each row, and the table reuses the name MeasuresPassed.
        commandstring = "select * from vw_measure join table_status on Table_status.p_key = vw_measure.p_key where table_status.code=2959 order by vw_measure.type, vw_measure.number"
        comm = New SqlCommand(commandstring)
        IntentToVeto = WebShared.WebShared.FillDataSet(comm, "MeasuresPassed")
    End Function

    Public Function VetoList() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' A measure is listed only when its gm_filename is not null.
        commandstring = "select * from vw_measure where gm_filename is not null order by type, number"
        comm = New SqlCommand(commandstring)
        VetoList = WebShared.WebShared.FillDataSet(comm, "Veto")
    End Function

    Public Function VetoOverride() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' Reads the vw_RptOverride view and shares the table name Veto with VetoList.
        commandstring = "select * from vw_RptOverride order by type, number"
        comm = New SqlCommand(commandstring)
        VetoOverride = WebShared.WebShared.FillDataSet(comm, "Veto")
    End Function

    Public Function ConAm() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        commandstring = "SELECT * from vw_RptConAm order by type, number"
        comm = New SqlCommand(commandstring)
        ConAm = WebShared.WebShared.FillDataSet(comm, "ConAm")
    End Function

    Public Function Acts() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' Naming act_no and relevant_pdf before * puts them first; because of the join, * adds
        ' every vw_Measure and table_act column as well, so those two columns appear twice.
        commandstring = "SELECT table_act.act_no, table_act.relevant_pdf, * FROM vw_Measure JOIN table_act on table_act.p_key=vw_measure.p_key " & _
            "WHERE table_act.act_no IS NOT NULL ORDER BY table_act.act_no"
        comm = New SqlCommand(commandstring)
        Acts = WebShared.WebShared.FillDataSet(comm, "Acts")
    End Function

    Public Function ActsWoSignature() As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        commandstring = "SELECT table_act.act_no, table_act.relevant_pdf, * FROM vw_Measure JOIN table_act on table_act.p_key=vw_measure.p_key " & _
            "JOIN table_status on table_status.p_key = vw_measure.p_key " & _
            "WHERE (table_act.act_no Is Not NULL) AND table_status.code=2965 ORDER BY table_act.act_no"
        comm = New SqlCommand(commandstring)
        ActsWoSignature = WebShared.WebShared.FillDataSet(comm, "ActsWoSignature")
    End Function

    Public Function PassedFirstX(ByVal timeframe As String) As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        Dim view As String
        ' "all" reads the full first-crossover view and "recent" reads its Active variant; rows
        ' with type SR, HR, SCR or HCR are excluded in both cases.
        Select Case timeframe
            Case "all"
                view = "vw_rpt1stCrossover01"
            Case "recent"
                view = "vw_rpt1stCrossover01Active"
            Case Else
                view = ""
        End Select
        commandstring = "SELECT * FROM " & view & " WHERE type not in ('SR', 'HR', 'SCR', 'HCR') order by type, number"
        comm = New SqlCommand(commandstring)
        PassedFirstX = WebShared.WebShared.FillDataSet(comm, "PassedFirstX")
    End Function

    Public Function PassedSecondX(ByVal timeframe As String) As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' Both cases join a measure view to Table_Deadlines and keep rows with second_crossover=1:
        ' "all" uses vw_measure and "recent" uses vw_Activemeasure.
        Select Case timeframe
            Case "all"
                commandstring = "SELECT * FROM vw_measure JOIN Table_Deadlines on table_deadlines.p_key=vw_measure.p_key WHERE table_deadlines.second_crossover=1 and vw_measure.type not in ('SR', 'HR', 'SCR', 'HCR') order by vw_measure.type, vw_measure.number"
            Case "recent"
                commandstring = "SELECT * FROM vw_Activemeasure JOIN Table_Deadlines on table_deadlines.p_key=vw_Activemeasure.p_key WHERE table_deadlines.second_crossover=1 and vw_Activemeasure.type not in ('SR', 'HR', 'SCR', 'HCR') order by vw_Activemeasure.type, vw_Activemeasure.number"
            Case Else
                commandstring = ""
        End Select
        comm = New SqlCommand(commandstring)
        PassedSecondX = WebShared.WebShared.FillDataSet(comm, "PassedSecondX")
    End Function

    Public Function ResosAdopted() As DataSet
        ' Unlike most reports here, this one builds its own connection and adapter; the DataSet is
        ' returned after Finally has closed the connection, and any error is passed on.
        Dim cnn As SqlConnection = New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        Dim commandstring As String

        commandstring = "SELECT * from vw_RptFnlDecking07 ORDER BY type, number"
        Dim comm As SqlCommand = New SqlCommand(commandstring, cnn)
        Dim da As SqlDataAdapter = New SqlDataAdapter(comm)
        Dim ds As DataSet = New DataSet

        Try
            cnn.Open()
            da.Fill(ds, "Resos")
        Catch ex As Exception
            Throw ex
        Finally
            cnn.Close()
        End Try
        Return ds
    End Function
    Public Function ConferenceCommitteeReport() As DataSet
        ' Asks RptCommRptList for the conference committee report list on bills only; RptTimeframe
        ' and RptChamber are not set here.
        Dim report As RptCommRptList
        report = New RptCommRptList
        report.RptType = CommRptListType.ConferenceCommitteeReports
        report.RptOnBills = True
        report.RptOnResos = False
        ConferenceCommitteeReport = report.Generate
    End Function
    Public Function StandingCommitteeRpt(ByVal chamber As Chamber, ByVal timeframe As String) As DataSet
        Dim report As New RptCommRptList
        ' Only "all" and "current" set RptTimeframe; any other string leaves it as the new report
        ' object has it.
        Select Case timeframe
            Case "all"
                report.RptTimeframe = RptTimeframe.AllMeasures
            Case "current"
                report.RptTimeframe = RptTimeframe.ActiveMeasures
        End Select
        ' The chamber is passed through as given, and all four RptOn flags are set True, so every
        ' measure kind is included.
        report.RptChamber = chamber
        report.RptOnBills = True
        report.RptOnResos = True
        report.RptOnConcResos = True
        report.RptOnAdvCons = True

        Return report.Generate
    End Function
    Public Function BillsIntroduced(ByVal chamber As String, ByVal timeframe As String) As DataSet
        Dim billtype As String
        Dim view As String
        ' The timeframe picks the view: "all" gives vw_measure and "current" gives
        ' vw_ActiveMeasure.
        Select Case timeframe
            Case "all"
                view = "vw_measure"
            Case "current"
                view = "vw_ActiveMeasure"
            Case Else
                view = ""
        End Select
        ' The chamber picks one type code: "senate" gives SB and "house" gives HB.
        Select Case chamber
            Case "senate"
                billtype = "SB"
            Case "house"
                billtype = "HB"
            Case Else
                billtype = ""
        End Select
        ' The view and type are built into the SQL text; for example, chamber "house" with
        ' timeframe "current" gives SELECT * FROM vw_ActiveMeasure WHERE type IN ('HB'). There is
        ' no ORDER BY, so the server decides the row order.
        Dim commandstring As String = "SELECT * FROM " & view & " WHERE type IN ('" & billtype & "')"
        Dim comm As New SqlCommand(commandstring)
        BillsIntroduced = WebShared.WebShared.FillDataSet(comm, "Billintro")
    End Function

    Public Function DisagreeH(ByVal timeframe As String) As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' "all" reads vw_webHdisag and "current" reads its Active variant; the view alone decides
        ' which rows appear and in what order.
        Select Case timeframe
            Case "all"
                commandstring = "select * from vw_webHdisag"
            Case "current"
                commandstring = "select * from vw_webHdisagActive"
            Case Else
                commandstring = ""
        End Select
        comm = New SqlCommand(commandstring)
        DisagreeH = WebShared.WebShared.FillDataSet(comm, "Hdisagree")
    End Function
    
    Public Function DisagreeS(ByVal timeframe As String) As DataSet
        Dim comm As SqlCommand
        Dim commandstring As String
        ' Mirrors DisagreeH with the S views and the Sdisagree table name.
        Select Case timeframe
            Case "all"
                commandstring = "select * from vw_webSdisag"
            Case "current"
                commandstring = "select * from vw_webSdisagActive"
            Case Else
                commandstring = ""
        End Select
        comm = New SqlCommand(commandstring)
        DisagreeS = WebShared.WebShared.FillDataSet(comm, "Sdisagree")
    End Function
    Public Function GetPackageRpt(ByVal package_key As Integer) As DataSet
        Dim cnn As New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
        Dim comm As SqlCommand
        ' First step of two: look up the package's acronym and name by key, then run sp_RptPackage
        ' with that acronym.
        Dim commandstring As String = "SELECT package_acro, package_name from Table_Package where package_key = @package_key"
        Dim package_acro As String

        comm = New SqlCommand(commandstring, cnn)
        comm.Parameters.AddWithValue("@package_key", package_key)

        Try
            cnn.Open()
            Dim rdr As SqlDataReader = comm.ExecuteReader
            rdr.Read()
            ' If no package matches, this read throws and the Catch returns Nothing, leaving
            ' _reporttitle unchanged.
            package_acro = rdr("package_acro")

            ' The stored procedure command is separate from cnn; FillDataSet runs it while the
            ' reader on cnn is still open.
            Dim comm2 As New SqlCommand("sp_RptPackage")
            comm2.CommandType = CommandType.StoredProcedure
            comm2.Parameters.AddWithValue("@package_acro", package_acro)
            ' The title is stored before the package query runs, so it stays set even if that
            ' query then fails and Nothing is returned.
            _reporttitle = rdr("package_name")

            GetPackageRpt = WebShared.WebShared.FillDataSet(comm2, "package_rpt")

        Catch ex As Exception
            ' Every error in either step is caught and turned into Nothing, so callers must check
            ' the result for Nothing.
            GetPackageRpt = Nothing
        Finally
            cnn.Close()
        End Try
    End Function
    Public Function ReportToLeg() As DataSet
        Dim comm As SqlCommand
        ' Keeps measures with gm_type 2 whose type is gm, jc, dc or mc, minus any whose p_key
        ' appears in vw_advcons, sorted by type, then number.
        Dim commandstring As String = "select * from vw_measure where gm_type=2 and type in ('gm', 'jc', 'dc', 'mc') and p_key not in (select p_key from vw_advcons) order by type, number"
        comm = New SqlCommand(commandstring)
        ReportToLeg = WebShared.WebShared.FillDataSet(comm, "ReportToLeg")
    End Function

End Class
