' Picks the concrete ModularDB backend from the DatabaseType app setting. The values "sqlserver",
' "oracle" and "pgsql" create SqlDB, OracleDB or PgSqlDB, and any other value, including a missing
' setting, throws.
Imports System.Configuration
Imports Belneren.Web.Data

Public Class ModularService
    Inherits Belneren.Web.DataAccess.ModularService


#Region "Get something"

    Shared Function GetDbService() As ModularDB
        Dim _DB As ModularDB = Nothing, _DBType As String = ConfigurationSettings.AppSettings("DatabaseType")

        ' The comparisons are case-sensitive, so "SqlServer" falls through to the exception.
        If _DBType = "sqlserver" Then
            _DB = New SqlDB
        ElseIf _DBType = "oracle" Then
            _DB = New OracleDB
        ElseIf _DBType = "pgsql" Then
            _DB = New PgSqlDB
        Else
            Throw New Exception("The " & ConfigurationSettings.AppSettings("DatabaseType") & " database is not supported by this version!")
        End If

        Return _DB
    End Function


#End Region


End Class
