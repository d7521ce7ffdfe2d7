' Wraps one PostgreSQL connection in helpers that run SQL text and return DataSets, DataTables,
' DataViews, readers, scalar values or affected-row counts. The connection is opened in the
' constructor, and most helpers close it when they finish; OpenConnection reopens it on the next
' call. ExecuteScalar, GetDataReader, ExecuteSQL and the transaction methods share one lazily
' created command, so BeginTransaction, then any number of ExecuteSQL calls, then
' CommitTransaction or RollbackTransaction all run in one transaction. The Index counter gives
' unnamed result tables distinct names.
Imports Npgsql
Imports System.Collections
Imports System.Collections.Specialized

Public Class PgSqlProvider

    ''' <summary>
    ''' Every method uses this one connection, so all calls on an instance share its open or closed
    ''' state.
    ''' </summary>
    Dim dbConnection As NpgsqlConnection
    ''' <summary>
    ''' Counter behind the automatic names Table1, Table2 and so on, shared by GetDataView and
    ''' GetDataTable.
    ''' </summary>
    Dim Index As Integer

    ''' <summary>  
    ''' 建構函式  
    ''' </summary>  
    ''' <param name="ConnString">連線字串</param>  
    ''' <remarks></remarks>  
    Public Sub New(ByVal ConnString As String)
        dbConnection = New NpgsqlConnection
        dbConnection.ConnectionString = ConnString
        ' The connection starts open, so a GetDataSet or GetDataTable called first leaves it open.
        dbConnection.Open() '建立連接  
    End Sub

    ''' <summary>  
    ''' 建立連接  
    ''' </summary>  
    ''' <remarks></remarks>  
    Public Sub OpenConnection()
        ' Only a Closed connection is opened, so calling this while the connection is already open
        ' does nothing.
        If (dbConnection.State = ConnectionState.Closed) Then
            dbConnection.Open()
        End If
    End Sub

    ''' <summary>  
    ''' 關閉資料庫  
    ''' </summary>  
    ''' <remarks></remarks>  
    Public Sub CloseConnection()
        If (dbConnection.State = ConnectionState.Open) Then
            dbConnection.Close()
        End If
    End Sub

    ''' <summary>  
    ''' 傳回Dataset，便於處理資料  
    ''' </summary>  
    ''' <param name="SqlStr">SQL命令</param>  
    ''' <param name="TableName">整個Dataset的表名稱</param>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function GetDataSet(ByVal SqlStr As String, ByVal TableName As String) As DataSet
        Try

            Dim DataAdap As New NpgsqlDataAdapter(SqlStr, dbConnection)
            DataAdap.SelectCommand.CommandText = SqlStr
            Dim DataSet As New DataSet
            ' The adapter opens and closes the connection itself only when it finds it closed, so
            ' the state after the call matches the state before. A PostgreSQL error is rethrown
            ' with the SQL text as the message and the original exception as the inner one.
            DataAdap.Fill(DataSet, TableName)
            Return DataSet
        Catch e As NpgsqlException
            Throw New Exception(SqlStr, e)
        End Try
    End Function

    ''' <summary>
    ''' Created on first use by GetCommand and kept for the life of the instance. Its Transaction
    ''' property carries state from BeginTransaction through ExecuteSQL to CommitTransaction or
    ''' RollbackTransaction.
    ''' </summary>
    Dim dbCommand As NpgsqlCommand

    ''' <summary>  
    '''  取得Command  
    ''' </summary>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function GetCommand() As NpgsqlCommand
        If dbCommand Is Nothing Then
            dbCommand = New NpgsqlCommand
            dbCommand.Connection = GetConnection()
        End If
        Return dbCommand
    End Function

    Public Function GetCommand(ByVal Sqlstr As String) As NpgsqlCommand
        GetCommand()
        ' This overwrites the shared command's text, so a caller still holding the command from an
        ' earlier call now sees the new SQL.
        dbCommand.CommandText = Sqlstr
        Return dbCommand
    End Function

    ''' <summary>  
    ''' 取得 DataAdapter  
    ''' </summary>  
    ''' <param name="SqlStr">SQl命令</param>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function GetDataAdapter(ByVal SqlStr As String) As NpgsqlDataAdapter
        Dim DataAdap As New NpgsqlDataAdapter(SqlStr, dbConnection)
        ' The connection is left open for the caller to fill or update through the adapter;
        ' nothing here closes it.
        OpenConnection()
        Return DataAdap
    End Function

    ''' <summary>  
    ''' 取得資料表結構  
    ''' </summary>  
    ''' <param name="TableName">資料表名稱</param>  
    ''' <returns>Datatable</returns>  
    ''' <remarks></remarks>  
    Public Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
        Try
            ' The "where 1=0" condition returns no rows, so FillSchema reads only the column
            ' definitions, and SchemaType.Source keeps the database's own column names. The
            ' connection is closed afterwards even if it was open before the call.
            Dim DataAdap As New NpgsqlDataAdapter("select * from  " & TableName & " where 1=0", dbConnection)
            Dim Dtb As New DataTable
            DataAdap.FillSchema(Dtb, SchemaType.Source)
            Return Dtb
        Catch e As NpgsqlException
            Throw New Exception("select * from  " & TableName, e)
        Finally
            CloseConnection()
        End Try
    End Function

    Public Function GetConnection() As NpgsqlConnection
        Return dbConnection
    End Function

    ''' <summary>  
    ''' 執行SQl語句，傳回第一列第一欄的值  
    ''' </summary>  
    ''' <param name="SqlStr">Sql命令</param>  
    ''' <remarks></remarks>  
    Public Function ExecuteScalar(ByVal SqlStr As String) As Object
        Try
            Dim oeCmd As NpgsqlCommand = GetCommand(SqlStr)
            OpenConnection()
            ' This runs on the shared command, so after BeginTransaction it uses that transaction.
            ' The Finally closes the connection in either case.
            Return oeCmd.ExecuteScalar
        Catch e As NpgsqlException
            Throw New Exception(SqlStr, e)
        Finally
            CloseConnection()
        End Try
    End Function

    ''' <summary>  
    ''' 傳回DataReader  
    ''' </summary>  
    ''' <param name="SqlStr">資料庫命令</param>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function GetDataReader(ByVal SqlStr As String) As NpgsqlDataReader
        Try
            Dim oeCmd As NpgsqlCommand = GetCommand(SqlStr)
            OpenConnection()
            ' With CloseConnection the connection stays open until the caller closes the reader,
            ' and closing the reader also closes the connection.
            Return oeCmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch e As NpgsqlException
            CloseConnection()
            Throw New Exception(SqlStr, e)
        End Try
    End Function

    ''' <summary>  
    ''' 事務處理855  
    ''' </summary>  
    ''' <param name="SqlStrArrayList">安排裝到ArrayList<string></string></param>  
    ''' <remarks></remarks>  
    Public Sub RunSqlTransaction(ByVal SqlStrArrayList As ArrayList)
        Dim cmd As New NpgsqlCommand()
        Dim Str As String

        OpenConnection()
        ' The statements run in list order on their own command, not on the shared one. The first
        ' failure rolls back everything before it and rethrows, and the transaction commits only
        ' after a full pass. An empty list commits an empty transaction.
        Dim Tra As NpgsqlTransaction = dbConnection.BeginTransaction()

        cmd.Connection = dbConnection
        cmd.Transaction = Tra

        Try
            For Each Str In SqlStrArrayList
                cmd.CommandText = Str
                cmd.ExecuteNonQuery()
            Next
            Tra.Commit()
        Catch e As Exception
            Tra.Rollback()
            Throw e
        Finally
            CloseConnection()
        End Try

    End Sub

    ''' <summary>  
    ''' 事務處理855  
    ''' </summary>  
    ''' <param name="SqlStrCollection">安排裝到NameValueCollection</param>  
    ''' <remarks></remarks>  
    Public Sub RunSqlTransaction(ByVal SqlStrCollection As Specialized.NameValueCollection)
        Dim cmd As New NpgsqlCommand()
        Dim i As Integer

        OpenConnection()
        Dim Tra As NpgsqlTransaction = dbConnection.BeginTransaction()

        cmd.Connection = dbConnection
        cmd.Transaction = Tra

        Try
            For i = 0 To SqlStrCollection.Count - 1
                ' Values are read by position. Values added twice under one key come back as a
                ' single comma-joined string: Add("a","x") followed by Add("a","y") runs "x,y" as
                ' one command.
                cmd.CommandText = SqlStrCollection(i)
                cmd.ExecuteNonQuery()
            Next
            Tra.Commit()
        Catch e As Exception
            Tra.Rollback()
            Throw e
        Finally
            CloseConnection()
        End Try

    End Sub

    ''' <summary>  
    ''' 傳回DataView  
    ''' </summary>  
    ''' <param name="SqlStr">資料庫命令</param>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function GetDataView(ByVal SqlStr As String) As System.Data.DataView
        Try
            Dim tmp As NpgsqlDataAdapter = New NpgsqlDataAdapter(SqlStr, dbConnection)
            ' Each call takes the next number, so the third automatic name is Table3; the name
            ' matters only inside this new DataSet. The Finally closes the connection even when it
            ' was open before the call.
            Index = Index + 1
            Dim tablename As String = "Table" & Index
            Dim drg As New DataSet
            tmp.Fill(drg, tablename)
            Return drg.Tables(tablename).DefaultView
        Catch e As NpgsqlException
            Throw New Exception(SqlStr, e)
        Finally
            CloseConnection()
        End Try
    End Function

    ''' <summary>  
    ''' 傳回Datatable  
    ''' </summary>  
    ''' <param name="SqlStr">資料庫命令</param>  
    ''' <param name="TableName">DataTable名稱 默認 TableN</param>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function GetDataTable(ByVal SqlStr As String, Optional ByVal TableName As String = "") As DataTable
        Dim DS As DataSet = New DataSet
        ' Automatic names share the Index counter with GetDataView. Unlike GetDataView, this
        ' method leaves the connection as the adapter found it.
        If TableName = "" Then
            Index = Index + 1
            TableName = "Table" & Index
        End If

        Try
            Dim tmp As NpgsqlDataAdapter = New NpgsqlDataAdapter(SqlStr, dbConnection)
            tmp.Fill(DS, TableName)
            Return DS.Tables(TableName)
        Catch e As NpgsqlException
            Throw New Exception(SqlStr, e)
        End Try
    End Function

    ''' <summary>  
    '''  執行傳回影響幾行的SQL  
    ''' </summary>  
    ''' <param name="SqlStr">資料庫命令</param>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function ExecuteSQL(ByVal SqlStr As String) As Integer
        GetCommand(SqlStr)
        dbCommand.CommandType = CommandType.Text
        Try
            OpenConnection()
            Return dbCommand.ExecuteNonQuery
        Catch e As NpgsqlException
            Throw New Exception(SqlStr, e)
        Finally
            ' While a transaction from BeginTransaction is still pending, the connection stays
            ' open for the next statement. Once that transaction is committed or rolled back, its
            ' Connection is Nothing and the connection is closed.
            If dbCommand.Transaction Is Nothing OrElse dbCommand.Transaction.Connection Is Nothing Then
                CloseConnection()
            End If
        End Try
    End Function

    ''' <summary>  
    ''' 開始事務處理Transaction  
    ''' </summary>  
    ''' <remarks></remarks>  
    Public Sub BeginTransaction()
        GetCommand()
        OpenConnection()
        ' The transaction is stored on the shared command, which is how later ExecuteSQL calls
        ' join it.
        dbCommand.Transaction = dbConnection.BeginTransaction()
    End Sub

    ''' <summary>  
    ''' 提交事務處理Commit  
    ''' </summary>  
    ''' <remarks></remarks>  
    Public Sub CommitTransaction()
        Dim Tra As NpgsqlTransaction = GetCommand().Transaction
        ' Only a transaction started by BeginTransaction is committed; without one, this call only
        ' closes the connection. GetCommand creates the shared command if needed, so Tra is read
        ' from an existing object.
        If Not (Tra Is Nothing Or IsDBNull(Tra)) Then
            Tra.Commit()
        End If
        CloseConnection()
    End Sub

    ''' <summary>  
    ''' 撤銷事務處理Rollback  
    ''' </summary>  
    ''' <remarks></remarks>  
    Public Sub RollbackTransaction()
        Dim Tra As NpgsqlTransaction = GetCommand().Transaction
        ' Rolls back the pending transaction if there is one, then closes the connection in either
        ' case.
        If Not (Tra Is Nothing Or IsDBNull(Tra)) Then
            Tra.Rollback()
        End If
        CloseConnection()
    End Sub

End Class
