Imports Belneren.Web.DataAccess

''' <summary>
''' 依DatabaseType選出產生Grid SQL的iProvider
''' </summary>
Public Class iSelector
    Public Shared Function GetDbClass() As iProvider
        ' Returns a new provider on each call; both SQL Server types share iSqlHdb.
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.SQLServer, DbSelector.DBType.sqlServer2008
                Return New iSqlHdb
            Case DbSelector.DBType.Oracle
                Return New iOracleHdb
            Case DbSelector.DBType.MySql
                Return New iMySqlHdb
            Case DbSelector.DBType.AS400
                Return New iAs400Hdb
            Case DbSelector.DBType.PgSql
                Return New iPgSqlHdb
            Case Else
                ' Any other type throws, naming the raw DatabaseType app setting rather than the
                ' enum value.
                Throw New Exception("The " & ConfigurationManager.AppSettings("DatabaseType") & " database is not supported by this version!")
        End Select
    End Function
End Class
