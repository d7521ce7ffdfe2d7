''' <summary>
''' Picks the BelnerenRight implementation for a database kind: each GetRightDB overload matches a
''' type value against five DbSelector.DBType cases and returns a new SqlRight, OracleRight,
''' MySqlRight, AS400Right or PgSqlRight. The parameterless overload reads the shared
''' DbSelector.DataBaseType setting, while the other takes the type from its caller.
''' </summary>
Public Class BelnerenRightDBSeletor
    Public Shared Function GetRightDB() As BelnerenRight
        ' Starts as Nothing, so a type value that matches none of the five cases comes back as
        ' Nothing and callers must check for it.
        Dim oDB As BelnerenRight = Nothing
        Select Case Belneren.Web.DataAccess.DbSelector.DataBaseType
            Case Belneren.Web.DataAccess.DbSelector.DBType.SQLServer
                oDB = New SqlRight
            Case Belneren.Web.DataAccess.DbSelector.DBType.Oracle
                oDB = New OracleRight
            Case Belneren.Web.DataAccess.DbSelector.DBType.MySql
                oDB = New MySqlRight
            Case Belneren.Web.DataAccess.DbSelector.DBType.AS400
                oDB = New AS400Right
            Case Belneren.Web.DataAccess.DbSelector.DBType.PGSQL
                oDB = New PgSqlRight
        End Select
        Return oDB
    End Function
    Public Shared Function GetRightDB(ByVal iDataBaseType As System.Data.DbType) As BelnerenRight
        Dim oDB As BelnerenRight = Nothing
        ' Matches against the same five DBType cases as the parameterless overload, with no Case
        ' Else.
        Select Case iDataBaseType
            Case Belneren.Web.DataAccess.DbSelector.DBType.SQLServer
                oDB = New SqlRight
            Case Belneren.Web.DataAccess.DbSelector.DBType.Oracle
                oDB = New OracleRight
            Case Belneren.Web.DataAccess.DbSelector.DBType.MySql
                oDB = New MySqlRight
            Case Belneren.Web.DataAccess.DbSelector.DBType.AS400
                oDB = New AS400Right
            Case Belneren.Web.DataAccess.DbSelector.DBType.PGSQL
                oDB = New PgSqlRight
        End Select
        Return oDB
    End Function
End Class
