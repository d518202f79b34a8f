Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>
''' What the report pages and the Reporting library share: the database fill, the measure types
''' the program knows and the splitting of a measure such as "HB123" into type and number.
''' </summary>
Public Module WebShared

    Public ReadOnly BillTypes() As String = {"SB", "HB", "SR", "HR", "SCR", "HCR", "GM", "JC", "MC", "DC"}

    ''' <summary>
    ''' Runs the command on a connection of its own (ReportsConnString) and returns its rows as one
    ''' table named tableName.
    ''' </summary>
    Public Function FillDataSet(ByVal command As SqlCommand, ByVal tableName As String) As DataSet
        Using connection As New SqlConnection(ConfigurationManager.ConnectionStrings("ReportsConnString").ConnectionString)
            command.Connection = connection
            Dim result As New DataSet
            connection.Open()
            Using adapter As New SqlDataAdapter(command)
                adapter.Fill(result, tableName)
            End Using
            connection.Close()
            Return result
        End Using
    End Function

    ''' <summary>The type part of a measure: "HB" for "HB123".</summary>
    Public Function TypeSplit(ByVal measure As String) As String
        Return UCase(Regex.Match(Trim(measure), "^[A-Za-z]+").Value)
    End Function

    ''' <summary>The number part of a measure: 123 for "HB123".</summary>
    Public Function NumberSplit(ByVal measure As String) As Integer
        Return CInt(Regex.Match(Trim(measure), "[0-9]+$").Value)
    End Function

End Module

Public Enum Chamber
    House
    Senate
    Both
    Neither
End Enum

Public Enum CommRptListType
    StandingCommitteeReports
    ConferenceCommitteeReports
End Enum

Public Enum RptTimeframe
    ActiveMeasures
    AllMeasures
End Enum

Public Enum Timeframe
    FutureAndPresent
    Past
    Today
    SpecificDate
End Enum

Public Enum NoticeRptType
    [Default]
    ByCommittee
    ByConcurrence
    AllAndBranded
End Enum

''' <summary>Raised by the Reporting classes for a missing setting or a failed query.</summary>
Public Class InfoSystemException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class
