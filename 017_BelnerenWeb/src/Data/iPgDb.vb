Imports Npgsql

Namespace Data
''' <summary>
''' PostgreSQL implementation of iMdb (DatabaseType=pgsql), as iSqldb is for SQL Server. GetCommand,
''' GetDataAdapter and GetDataReader return with the connection open. The other methods call
''' Disconnect before returning.
''' </summary>
Public Class iPgdb
    Inherits iMdb

    ''' <summary>
    ''' Counter for generated table names, per instance.
    ''' </summary>
    Private Index As Integer

    Public Sub New(ByVal connectstring As String)
        ' The connection is created here but not opened. Each method opens it when it needs it.
        ConnStr = New NpgsqlConnection(connectstring)
    End Sub

    Public Sub New()
        ' The connect string is read from the "connectstring" app setting.
        Dim strConn As String = System.Configuration.ConfigurationSettings.AppSettings("connectstring")
        ConnStr = New NpgsqlConnection(strConn)
    End Sub

    Public Overrides Function GetDataSet(ByVal SqlStr As String, ByVal TableName As String) As DataSet
        Try
            Dim adapter As New NpgsqlDataAdapter(SqlStr, CType(ConnStr, NpgsqlConnection))
            ' The adapter is kept in _DA and replaces whatever adapter an earlier call left there.
            _DA = adapter
            Dim ds As New DataSet
            adapter.Fill(ds, TableName)
            Return ds
        Catch ex As NpgsqlException
            ' An Npgsql error is rethrown with the SQL text as its message and the original as its
            ' inner exception. Other exceptions pass through unchanged.
            Throw New Exception(SqlStr, ex)
        Finally
            MyBase.Disconnect()
        End Try
    End Function

    Public Overrides Function GetCommand() As IDbCommand
        Dim command As New NpgsqlCommand
        command.Connection = ConnStr
        ' The command comes back with its connection open. The caller must call Disconnect once it
        ' is done.
        MyBase.Open()
        Return command
    End Function

    Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As IDbDataAdapter
        Dim adapter As New NpgsqlDataAdapter(SqlStr, CType(ConnStr, NpgsqlConnection))
        _DA = adapter
        MyBase.Open()
        Return adapter
    End Function

    Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
        Try
            ' The "where 1=0" clause returns no rows, so FillSchema reads only the column
            ' definitions, such as types, keys and read-only flags.
            Dim adapter As New NpgsqlDataAdapter("select * from  " & TableName & " where 1=0", CType(ConnStr, NpgsqlConnection))
            _DA = adapter
            Dim dt As New DataTable
            adapter.FillSchema(dt, SchemaType.Source)
            Return dt
        Catch ex As NpgsqlException
            Throw New Exception("select * from  " & TableName, ex)
        Finally
            MyBase.Disconnect()
        End Try
    End Function

    Public Overrides Function GetConnection() As IDbConnection
        Return ConnStr
    End Function

    Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object
        Try
            Dim sc As New NpgsqlCommand(SqlStr, CType(ConnStr, NpgsqlConnection))
            MyBase.Open()
            ' The value is read before the Finally block closes the connection.
            Return sc.ExecuteScalar
        Catch ex As NpgsqlException
            Throw New Exception(SqlStr, ex)
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetDataReader(ByVal SqlStr As String) As IDataReader
        Try
            Dim command As New NpgsqlCommand(SqlStr, CType(ConnStr, NpgsqlConnection))
            MyBase.Open()
            ' Closing the reader closes the connection (not CommandBehavior.CloseConnection: see
            ' DataAccess.iPgSqlProvider.GetDataReader).
            Dim reader As NpgsqlDataReader = command.ExecuteReader()
            ' The connection stays open while the caller reads and is closed when the reader
            ' closes.
            AddHandler reader.ReaderClosed, Sub(sender, e) Disconnect()
            Return reader
        Catch ex As NpgsqlException
            ' When the command fails no reader exists to close the connection, so it is closed
            ' here before the rethrow.
            Disconnect()
            Throw New Exception(SqlStr, ex)
        End Try
    End Function

    Public Overrides Sub RunSqlTransaction(ByVal SqlStr As String)
        Dim sc As New NpgsqlCommand
        sc.Connection = ConnStr
        If ConnStr.State = ConnectionState.Closed Then sc.Connection.Open()
        Dim trans As NpgsqlTransaction
        Try
            trans = CType(ConnStr, NpgsqlConnection).BeginTransaction
        Catch ex As Exception
            ' If BeginTransaction fails, the connection is closed and the original exception is
            ' rethrown unchanged.
            MyBase.Disconnect()
            Throw
        End Try
        sc.Transaction = trans
        Try
            sc.CommandText = SqlStr
            sc.ExecuteNonQuery()
            trans.Commit()
        Catch ex As Exception
            ' The transaction is rolled back before the exception is wrapped with the SQL text.
            ' Finally then closes the connection.
            trans.Rollback()
            Throw New Exception(SqlStr, ex)
        Finally
            MyBase.Disconnect()
        End Try
    End Sub

    Public Overrides Function GetDataView(ByVal SqlStr As String) As DataView
        ' The counter is shared with GetDataTable, so names do not repeat within one instance: the
        ' first call gives "Table1" and the next one "Table2".
        Index = Index + 1
        Return GetDataTable(SqlStr, "Table" & Index).DefaultView
    End Function

    Public Overrides Function GetDataTable(ByVal SqlStr As String, Optional ByVal TableName As String = "") As DataTable
        ' Only an empty name draws on the counter. A name the caller gives leaves it unchanged.
        If TableName = "" Then
            Index = Index + 1
            TableName = "Table" & Index
        End If
        Return GetDataSet(SqlStr, TableName).Tables(TableName)
    End Function

    Public Overrides Sub ExecuteSQL(ByVal SqlStr As String)
        Dim cmd As New NpgsqlCommand(SqlStr, CType(ConnStr, NpgsqlConnection))
        Try
            MyBase.Open()
            cmd.ExecuteNonQuery()
        Catch ex As NpgsqlException
            Throw New Exception(SqlStr, ex)
        Finally
            MyBase.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' PostgreSQL has no BACKUP DATABASE statement: a database is dumped with pg_dump outside the
    ''' connection.
    ''' </summary>
    Public Overrides Function BackupDB(ByVal dbName As String, Optional ByVal backupPath As String = "") As String
        ' This always throws, so a caller that expects a backup path back must handle
        ' NotSupportedException.
        Throw New NotSupportedException("BACKUP DATABASE " & dbName & ": use pg_dump on PostgreSQL")
    End Function

End Class
End Namespace
