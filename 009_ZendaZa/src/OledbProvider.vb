' Wraps one OleDbConnection, which the constructor opens, and offers helpers that return DataSets,
' DataTables, DataViews, readers, scalars and affected-row counts. Most helpers catch an
' OleDbException and throw a plain Exception whose message is the SQL text and whose inner
' exception is the original. One lazily built OleDbCommand is shared by GetCommand, ExecuteScalar,
' GetDataReader, ExecuteSQL and the transaction methods, so a transaction started by
' BeginTransaction stays attached to it until CommitTransaction or RollbackTransaction. The
' RunSqlTransaction overloads use their own command and run a whole batch in one transaction.
Imports System.Data.OleDb

Public Class OledbProvider
    Private dbConnection As OleDbConnection

    ''' <summary>
    ''' Counter for generated table names. GetDataView and GetDataTable increment it before use, so
    ''' the first generated name is Table1 and the next is Table2.
    ''' </summary>
    Private Index As Integer
    ''' <summary>
    ''' Shared command. Its CommandText and Transaction carry over from one call to the next.
    ''' </summary>
    Private dbCommand As OleDbCommand

    Sub New(ByVal ConnString As String)
        dbConnection = New OleDbConnection()
        dbConnection.ConnectionString = ConnString
        ' The connection is open from construction, so the first query needs no OpenConnection
        ' call.
        dbConnection.Open()
    End Sub

    Public Sub OpenConnection()
        If dbConnection.State = ConnectionState.Closed Then
            dbConnection.Open()
        End If
    End Sub

    Public Sub CloseConnection()
        If dbConnection.State = ConnectionState.Open Then
            dbConnection.Close()
        End If
    End Sub

    '将DataTable缓存形式存储。这种形式如果返回上千行则浪费资源
    Public Function GetDataSet(ByVal SqlStr As String, ByVal TableName As String) As DataSet
        Dim DataAdapter As OleDbDataAdapter
        Dim DataSet As DataSet
        Try
            DataAdapter = New OleDbDataAdapter(SqlStr, dbConnection)
            DataAdapter.SelectCommand.CommandText = SqlStr
            DataSet = New DataSet
            ' Fill opens a closed connection and then restores the state it found, so the
            ' connection stays open if it was open.
            DataAdapter.Fill(DataSet, TableName)
            Return DataSet
        Catch ex As OleDbException
            Throw New Exception(SqlStr, ex)
        End Try
    End Function

    Public Function GetCommand() As OleDbCommand
        If dbCommand Is Nothing Then
            dbCommand = New OleDbCommand()
            dbCommand.Connection = GetConnection()
        End If
        Return dbCommand
    End Function

    Public Function GetCommand(ByVal Sqlstr As String) As OleDbCommand
        ' Makes sure the shared command exists. The new SQL replaces any earlier CommandText,
        ' while a pending Transaction stays set.
        GetCommand()
        dbCommand.CommandText = Sqlstr
        Return dbCommand
    End Function

    Public Function GetDataAdapter(ByVal SqlStr As String) As OleDbDataAdapter
        Dim DataAdapter As New OleDbDataAdapter(SqlStr, dbConnection)
        ' The connection is left open, and the caller must close it after using the adapter.
        OpenConnection()
        Return DataAdapter
    End Function

    '用于接收一个结构和某些约束(如主键、一个字段是否唯一等)与给定数据库中的表相同的DataTable，以方便的把静态数据合并到web程序中
    Public Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
        Try
            Dim DataAdapter As OleDbDataAdapter
            Dim DataTable As DataTable
            DataAdapter = New OleDbDataAdapter("select * from  " & TableName & " where 1=0", dbConnection)
            DataTable = New DataTable
            ' FillSchema with SchemaType.Source copies columns, the primary key and unique
            ' constraints without rows. The where 1=0 clause makes the query return nothing.
            DataAdapter.FillSchema(DataTable, SchemaType.Source)
            Return DataTable
        Catch ex As OleDbException
            Throw New Exception("select * from  " & TableName, ex)
        Finally
            ' Closes the connection after success as well as failure. The Fill-based helpers
            ' reopen it themselves.
            CloseConnection()
        End Try
    End Function


    Public Function GetConnection() As OleDbConnection
        Return dbConnection
    End Function

    Public Function ExecuteScalar(ByVal SqlStr As String) As Object
        Try
            Dim sqlcomm As OleDbCommand = GetCommand(SqlStr)
            OpenConnection()
            Return sqlcomm.ExecuteScalar()
        Catch ex As OleDbException
            Throw New Exception(SqlStr, ex)
        Finally
            CloseConnection()
        End Try
    End Function

    Public Function GetDataReader(ByVal SqlStr As String) As OleDbDataReader
        Try
            Dim sqlcomm As OleDbCommand = GetCommand(SqlStr)
            OpenConnection()
            ' CloseConnection behaviour closes the connection when the caller closes the reader,
            ' so the caller must close it. On failure no reader exists, so the connection is
            ' closed here.
            Return sqlcomm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As OleDbException
            CloseConnection()
            Throw New Exception(SqlStr, ex)
        End Try
    End Function

    Public Sub RunSqlTransaction(ByVal SqlStrArrayList As ArrayList)
        Dim sqlcomm As OleDbCommand = New OleDbCommand()
        OpenConnection()
        ' The transaction belongs to this local command, so the batch leaves the shared dbCommand
        ' untouched.
        Dim sTrans As OleDbTransaction = dbConnection.BeginTransaction
        sqlcomm.Connection = dbConnection
        sqlcomm.Transaction = sTrans
        Try
            Dim strSql As String
            ' Statements run in list order. The first failure rolls back everything already
            ' executed and rethrows the error. An empty list commits an empty transaction.
            For Each strSql In SqlStrArrayList
                sqlcomm.CommandText = strSql
                sqlcomm.ExecuteNonQuery()
            Next
            sTrans.Commit()
        Catch ex As Exception
            sTrans.Rollback()
            Throw ex
        Finally
            CloseConnection()
        End Try

    End Sub

    Public Sub RunSqlTransaction(ByVal SqlStrCollection As Collections.Specialized.NameValueCollection)
        Dim sqlcomm As OleDbCommand = New OleDbCommand()
        OpenConnection()
        Dim sTrans As OleDbTransaction = dbConnection.BeginTransaction
        sqlcomm.Connection = dbConnection
        sqlcomm.Transaction = sTrans
        Try
            Dim i As Integer
            Try
                For i = 0 To SqlStrCollection.Count - 1
                    ' Indexing a NameValueCollection by position returns every value stored under
                    ' that key, joined by commas. Each key therefore supplies one command text.
                    sqlcomm.CommandText = SqlStrCollection(i)
                    sqlcomm.ExecuteNonQuery()
                Next
                sTrans.Commit()
            Catch ex As Exception
                sTrans.Rollback()
                Throw ex
            End Try
        Finally
            CloseConnection()
        End Try

    End Sub

    '用了DataSet方式，在Web中不适合
    Public Function GetDataView(ByVal SqlStr As String) As DataView
        Dim DataAdapter As OleDbDataAdapter
        Dim DataSet As DataSet
        Dim sTableName As String

        Try
            DataAdapter = New OleDbDataAdapter(SqlStr, dbConnection)
            Index += 1
            ' Example: on the third generated name for this instance, Index goes from 2 to 3,
            ' giving Table3.
            sTableName = "Table" & Index
            DataSet = New DataSet
            DataAdapter.Fill(DataSet, sTableName)
            Return DataSet.Tables(sTableName).DefaultView

        Catch ex As OleDbException
            Throw New Exception(SqlStr, ex)
        Finally
            CloseConnection()
        End Try

    End Function

    '用了DataSet方式，在Web中不适合
    Public Function GetDataTable(ByVal SqlStr As String, Optional ByVal TableName As String = "") As DataTable
        Dim DataSet As New DataSet

        ' An empty TableName picks a generated name. Any other value is used as given.
        If TableName = "" Then
            Index += 1
            TableName = "Table" & Index
        End If

        Try
            Dim DataAdapter As New OleDbDataAdapter(SqlStr, dbConnection)
            DataAdapter.Fill(DataSet, TableName)
            Return DataSet.Tables(TableName)

        Catch ex As OleDbException
            Throw New Exception(SqlStr, ex)
        End Try
    End Function

    Public Function ExecuteSQL(ByVal SqlStr As String) As Integer
        GetCommand(SqlStr)
        Dim RecordsAffected As Integer = 0
        dbCommand.CommandType = CommandType.Text
        Try
            OpenConnection()
            RecordsAffected = dbCommand.ExecuteNonQuery()

        Catch ex As OleDbException
            Throw New Exception(SqlStr, ex)
        Finally
            ' OleDbTransaction.Connection becomes Nothing after commit or rollback. The connection
            ' therefore closes when no transaction is attached or the attached one is finished. It
            ' stays open while a BeginTransaction transaction is pending, so later ExecuteSQL
            ' calls share it.
            If dbCommand.Transaction Is Nothing OrElse dbCommand.Transaction.Connection Is Nothing Then
                CloseConnection()
            End If
        End Try

        Return RecordsAffected
    End Function

    Sub BeginTransaction()
        GetCommand()
        OpenConnection()
        ' The transaction is stored on the shared command, and that is how ExecuteSQL runs inside
        ' it. Call BeginTransaction first, then ExecuteSQL any number of times, then
        ' CommitTransaction or RollbackTransaction.
        dbCommand.Transaction = dbConnection.BeginTransaction
    End Sub

    Sub CommitTransaction()
        Dim ta As OleDbTransaction = GetCommand.Transaction
        ' If no transaction was begun, nothing is committed, but the connection is still closed.
        If Not (ta Is Nothing Or IsDBNull(ta)) Then
            ta.Commit()
        End If
        CloseConnection()
    End Sub

    Sub RollbackTransaction()
        Dim ta As OleDbTransaction = GetCommand.Transaction
        If Not (ta Is Nothing Or IsDBNull(ta)) Then
            ta.Rollback()
        End If
        CloseConnection()
    End Sub

End Class
