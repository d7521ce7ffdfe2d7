' Chooses the rights provider for the configured database type. It also rewrites SQL so that rows
' are scoped to LoginUser.ApplicationId whenever the UserCompField app setting is present.
' FormatSql and FormatInsertSql return their input unchanged when that setting is missing or
' empty.
Imports System.Configuration
Imports Belneren.Web.Access
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports System.Data

Public Class AccessDbSelector
    ''' <summary>
    ''' Turns any value into text (Nothing gives an empty string) and doubles single quotes so the
    ''' result can sit inside a quoted SQL literal.
    ''' </summary>
    Private Shared Function SqlValue(ByVal value As Object) As String
        Return String.Format("{0}", value).Replace("'", "''")
    End Function

    Public Shared Function FormatSql(ByVal sqlstr As String) As String
        Dim CodeStr As String
        If String.IsNullOrEmpty(ConfigurationManager.AppSettings("UserCompField")) Then
            Return sqlstr
        End If
        ' Example: with UserCompField "comp" and application id A1, "select x from t where y=1"
        ' becomes "select x from t where comp = 'A1' and y=1".
        CodeStr = String.Format("where {0} = '{1}' and ", ConfigurationManager.AppSettings("UserCompField").Trim, SqlValue(LoginUser.ApplicationId))
        ' The match is case-sensitive and hits every lowercase word "where" outside quoted literals,
        ' so subqueries get the filter too. "WHERE" in capitals gets no filter.
        Return System.Text.RegularExpressions.Regex.Replace(sqlstr, "'[^']*'|\bwhere\b", Function(m As System.Text.RegularExpressions.Match) If(m.Value = "where", CodeStr, m.Value))
    End Function
    Public Shared Function FormatInsertSql(ByVal sqlstr As String) As String
        Dim UserCompField As String
        If String.IsNullOrEmpty(ConfigurationManager.AppSettings("UserCompField")) Then
            Return sqlstr
        End If
        UserCompField = ConfigurationManager.AppSettings("UserCompField").Trim
        ' The split yields at most three parts and needs at least two "(" characters. For example,
        ' "insert into t (a,b) values (1,2)" becomes "insert into t (comp,a,b) values ('A1',1,2)".
        ' With fewer, array(1) or array(2) is out of range.
        Dim array() As String = sqlstr.Split(New Char() {"("c}, 3)
        sqlstr = array(0) + "(" + UserCompField + "," + array(1) + "('" + SqlValue(LoginUser.ApplicationId) + "'," + array(2)
        Return sqlstr
    End Function

    ''' <summary>
    ''' Returns Nothing for OleDb, Hive, MongoDB and any unmatched type. Callers in this project
    ''' call methods on the result directly.
    ''' </summary>
    Public Shared Function GetAccessDB() As iAccess
        Dim cur As iAccess = Nothing
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.SQLServer
                cur = New iSqlAccess
            Case DbSelector.DBType.Oracle
                cur = New iOracleAccess
            Case DbSelector.DBType.MySql
                cur = New iMySqlAccess
            Case DbSelector.DBType.AS400
                cur = New iDb2Access
            Case DbSelector.DBType.OleDb
            Case DbSelector.DBType.PgSql
                cur = New iPgSqlAccess
            Case DbSelector.DBType.Hive
            Case DbSelector.DBType.MongoDB
        End Select
        Return cur
    End Function

    ''' <summary>
    ''' Uses the same mapping for a caller-supplied type; MongoDB has no case here and also yields
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetAccessDB(ByVal iDataBaseType As DbType) As iAccess
        Dim cur As iAccess = Nothing
        Select Case iDataBaseType
            Case DbSelector.DBType.SQLServer
                cur = New iSqlAccess
            Case DbSelector.DBType.Oracle
                cur = New iOracleAccess
            Case DbSelector.DBType.MySql
                cur = New iMySqlAccess
            Case DbSelector.DBType.AS400
                cur = New iDb2Access
            Case DbSelector.DBType.OleDb
            Case DbSelector.DBType.PgSql
                cur = New iPgSqlAccess
            Case DbSelector.DBType.Hive
        End Select
        Return cur
    End Function

End Class
