' Carries out the base class's data operations against SQL Server through SqlClient, all on the
' one connection held in ConnStr. Each method wraps the given SQL text in a SqlCommand or
' SqlDataAdapter and runs it, and every method that builds an adapter also stores it in _DA. The
' methods that return finished data or only execute end with Disconnect. GetCommand,
' GetDataAdapter and GetDataReader call Open and return without it. A SqlException is rethrown as
' a plain Exception whose message is the failing SQL, with the original as the inner exception.
Imports System.Data.SqlClient

Namespace Data
Public Class iSqldb
    Inherits iMdb

#Region " Fields "

    ''' <summary>
    ''' Counter behind the generated table names Table1, Table2 and so on. GetDataView and
    ''' GetDataTable share it, and it lasts as long as the instance.
    ''' </summary>
    Private Index As Integer

#End Region

#Region " Constructors "

    Public Sub New(ByVal connectstring As String)
        ConnStr = New SqlConnection(connectstring)
    End Sub

    Public Sub New()
        ' The parameterless form takes its connection string from the appSettings key
        ' connectstring.
        Dim strConn As String = System.Configuration.ConfigurationSettings.AppSettings("connectstring")
        ConnStr = New SqlConnection(strConn)
    End Sub

#End Region

#Region " Overridden Methods "

    Public Overrides Function GetDataSet(ByVal SqlStr As String, ByVal TableName As String) As DataSet

        Try
            Dim adapter As New SqlDataAdapter(SqlStr, CType(ConnStr, SqlConnection))
            _DA = adapter
            Dim ds As DataSet
            ds = New DataSet
            ' Fill opens the connection itself when it is closed. The Disconnect in Finally runs
            ' on success and on failure alike.
            adapter.Fill(ds, TableName)
            Return ds
        Catch ex As SqlException
            Throw New Exception(SqlStr, ex)
        Finally
            MyBase.Disconnect()
        End Try

    End Function

    ''' <summary>
    ''' The command is returned after Open with no Disconnect, so nothing here ends the connection
    ''' once the caller has run it.
    ''' </summary>
    Public Overrides Function GetCommand() As IDbCommand
        Dim command As New SqlCommand
        command.Connection = ConnStr
        MyBase.Open()
        Return command
    End Function

    ''' <summary>
    ''' Like GetCommand, the adapter comes back after Open, and it is also kept in _DA.
    ''' </summary>
    Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As IDbDataAdapter
        Dim adapter As New SqlDataAdapter(SqlStr, CType(ConnStr, SqlConnection))
        _DA = adapter
        MyBase.Open()
        Return adapter
    End Function

    Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable

        Try
            Dim adapter As New SqlDataAdapter("select * from  " & TableName, CType(ConnStr, SqlConnection))
            _DA = adapter
            Dim dt As New DataTable
            ' FillSchema with SchemaType.Source brings back the columns and key information from
            ' the server, but no rows.
            adapter.FillSchema(dt, SchemaType.Source)
            Return dt
        Catch ex As SqlException
            Throw New Exception("select * from  " & TableName, ex)
        Finally
            MyBase.Disconnect()
        End Try


    End Function

    Public Overrides Function GetConnection() As IDbConnection

        Return ConnStr
    End Function

    Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object

        Dim sc As SqlCommand
        Try
            sc = New SqlCommand(SqlStr, ConnStr)
            MyBase.Open()
            ' ExecuteScalar yields the first column of the first row, or Nothing when the query
            ' returns no rows.
            Return sc.ExecuteScalar
        Catch ex As SqlException
            Throw New Exception(SqlStr, ex)
        Finally
            Disconnect()
        End Try

    End Function

    Public Overrides Function GetDataReader(ByVal SqlStr As String) As IDataReader
        Dim idr As IDataReader
        Try
            Dim SqlComm As New SqlCommand(SqlStr, ConnStr)
            MyBase.Open()
            ' CommandBehavior.CloseConnection ties the connection to the reader, so closing the
            ' reader closes it. That is why this method has no Finally, and Disconnect runs only
            ' on failure.
            idr = SqlComm.ExecuteReader(CommandBehavior.CloseConnection)

            Return idr
        Catch ex As SqlException
            Disconnect()
            Throw New Exception(SqlStr, ex)

        End Try
    End Function

    Public Overrides Sub RunSqlTransaction(ByVal SqlStr As String)

        Dim sc As New SqlCommand
        Dim trans As SqlTransaction

        sc.Connection = ConnStr
        ' The connection is opened directly rather than through Open, and only when it is closed,
        ' because BeginTransaction needs it open.
        If ConnStr.State = ConnectionState.Closed Then sc.Connection.Open()
        Try
            trans = ConnStr.BeginTransaction
        Catch ex As Exception
            MyBase.Disconnect()
            Throw
        End Try

        sc.Transaction = trans
        Try
            sc.CommandText = SqlStr
            sc.ExecuteNonQuery()
            trans.Commit()
        Catch ex As Exception
            trans.Rollback()
            Throw New Exception(SqlStr, ex)
        Finally
            MyBase.Disconnect()
        End Try
    End Sub

    Public Overrides Function GetDataView(ByVal SqlStr As String) As DataView

        Try
            Dim adapter As New SqlDataAdapter(SqlStr, CType(ConnStr, SqlConnection))
            _DA = adapter
            ' Example: on a fresh instance the first call fills Table1, and a later GetDataTable
            ' call without a name gets Table2.
            Index = Index + 1
            Dim tableName As String = "Table" & Index
            Dim ds As New DataSet
            adapter.Fill(ds, tableName)
            Return ds.Tables(tableName).DefaultView
        Catch ex As SqlException
            Throw New Exception(SqlStr, ex)
        Finally
            MyBase.Disconnect()
        End Try

    End Function

    Public Overrides Function GetDataTable(ByVal SqlStr As String, Optional ByVal TableName As String = "") As DataTable
        Dim ds As New DataSet

        ' An empty name takes the next generated name from the counter shared with GetDataView.
        If TableName = "" Then
            Index = Index + 1
            TableName = "Table" & Index
        End If
        Try
            Dim adapter As New SqlDataAdapter(SqlStr, CType(ConnStr, SqlConnection))
            _DA = adapter
            adapter.Fill(ds, TableName)
            Return ds.Tables(TableName)
        Catch ex As SqlException
            Throw New Exception(SqlStr, ex)
        Finally
            Disconnect()
        End Try

    End Function

    Public Overrides Sub ExecuteSQL(ByVal SqlStr As String)

        Dim cmd As New SqlCommand(SqlStr, ConnStr)
        Try
            MyBase.Open()
            Dim i As Integer
            i = cmd.ExecuteNonQuery()
        Catch ex As SqlException
            Throw New Exception(SqlStr, ex)
        Finally
            MyBase.Disconnect()
        End Try

    End Sub

    Public Overrides Function BackupDB(ByVal dbName As String, Optional ByVal backupPath As String = "") As String
        Dim result As String = Nothing
        Dim backupSql As String
        ' Example: dbName a]b becomes [a]]b], and a path of C:\bk with dbName Shop gives DISK
        ' ='C:\bk\Shop.bak'. WITH INIT overwrites existing backup sets in that file.
        backupSql = "BACKUP DATABASE [" & Replace(dbName, "]", "]]") & "] to  DISK ='" & Replace(backupPath, "'", "''") & "\" & Replace(dbName, "'", "''") & ".bak' with init"
        ExecuteSQL(backupSql)
        ' Returns Nothing on success. A failed backup reaches the caller as the exception thrown
        ' by ExecuteSQL.
        Return result
    End Function

#End Region

End Class
End Namespace
