' Gives SQL Server the same helper set as the PostgreSQL provider: a single connection opened in
' the constructor, query helpers that return DataSets, DataTables, DataViews, readers and scalar
' values, and execute helpers that return affected-row counts. GetCommand builds one command on
' first use and keeps it, and BeginTransaction, ExecuteSQL, CommitTransaction and
' RollbackTransaction share that command's Transaction property, so statements between begin and
' commit form one unit. RunSqlTransaction instead runs a whole batch in a transaction of its own.
' Most helpers close the connection when they finish, and OpenConnection reopens it on demand.
Imports System.Data.SqlClient
Imports System.Collections
Imports System.Collections.Specialized

Public Class SqlProvider

    ''' <summary>
    ''' Held for the life of the instance and used by every method.
    ''' </summary>
    Dim dbConnection As SqlConnection
    ''' <summary>
    ''' Numbers the automatic table names Table1, Table2 and so on for GetDataView and GetDataTable.
    ''' </summary>
    Dim Index As Integer

    ''' <summary>  
    ''' 建構函式  
    ''' </summary>  
    ''' <param name="ConnString">連線字串</param>  
    ''' <remarks></remarks>  
    Public Sub New(ByVal ConnString As String)
        dbConnection = New SqlConnection
        dbConnection.ConnectionString = ConnString
        dbConnection.Open() '建立連接  
    End Sub

    ''' <summary>  
    ''' 建立連接  
    ''' </summary>  
    ''' <remarks></remarks>  
    Public Sub OpenConnection()
        ' Opens only from the Closed state, so extra calls while the connection is already open
        ' have no effect.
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

            Dim DataAdap As New SqlDataAdapter(SqlStr, dbConnection)
            DataAdap.SelectCommand.CommandText = SqlStr
            Dim DataSet As New DataSet
            ' Fill opens the connection only when it is closed and restores that state afterwards.
            ' A SQL Server error is rethrown as a plain Exception whose message is the failing
            ' SQL, with the original as the inner exception.
            DataAdap.Fill(DataSet, TableName)
            Return DataSet
        Catch e As SqlException
            Throw New Exception(SqlStr, e)
        End Try
    End Function

    ''' <summary>
    ''' While a transaction from BeginTransaction is pending, SqlClient rejects any command on this
    ''' connection that does not carry it, so during that time only helpers that use this shared
    ''' command can run.
    ''' </summary>
    Dim dbCommand As SqlCommand

    ''' <summary>  
    '''  取得Command  
    ''' </summary>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function GetCommand() As SqlCommand
        If dbCommand Is Nothing Then
            dbCommand = New SqlCommand
            dbCommand.Connection = GetConnection()
        End If
        Return dbCommand
    End Function

    Public Function GetCommand(ByVal Sqlstr As String) As SqlCommand
        GetCommand()
        ' The shared command's text is replaced on every call, so earlier references to the
        ' command see the new SQL.
        dbCommand.CommandText = Sqlstr
        Return dbCommand
    End Function

    ''' <summary>  
    ''' 取得 DataAdapter  
    ''' </summary>  
    ''' <param name="SqlStr">SQl命令</param>  
    ''' <returns></returns>  
    ''' <remarks></remarks>  
    Public Function GetDataAdapter(ByVal SqlStr As String) As SqlDataAdapter
        Dim DataAdap As New SqlDataAdapter(SqlStr, dbConnection)
        ' The connection is opened and left open; the caller closes it after using the adapter.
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
            ' "where 1=0" matches no rows, so only the column layout is loaded, under the source
            ' column names. The connection is closed in every case.
            Dim DataAdap As New SqlDataAdapter("select * from  " & TableName & " where 1=0", dbConnection)
            Dim Dtb As New DataTable
            DataAdap.FillSchema(Dtb, SchemaType.Source)
            Return Dtb
        Catch e As SqlException
            Throw New Exception("select * from  " & TableName, e)
        Finally
            CloseConnection()
        End Try
    End Function

    Public Function GetConnection() As SqlConnection
        Return dbConnection
    End Function

    ''' <summary>  
    ''' 執行SQl語句，傳回第一列第一欄的值  
    ''' </summary>  
    ''' <param name="SqlStr">Sql命令</param>  
    ''' <remarks></remarks>  
    Public Function ExecuteScalar(ByVal SqlStr As String) As Object
        Try
            Dim oeCmd As SqlCommand = GetCommand(SqlStr)
            OpenConnection()
            ' Returns the first column of the first row, or Nothing when there are no rows. The
            ' connection is closed afterwards.
            Return oeCmd.ExecuteScalar
        Catch e As SqlException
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
    Public Function GetDataReader(ByVal SqlStr As String) As SqlDataReader
        Try
            Dim oeCmd As SqlCommand = GetCommand(SqlStr)
            OpenConnection()
            ' The connection is released only when the caller closes the returned reader; closing
            ' the reader closes the connection too.
            Return oeCmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch e As SqlException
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
        Dim cmd As New SqlCommand()
        Dim Str As String

        OpenConnection()
        ' The batch gets its own command and transaction. Statements run in order, any exception
        ' rolls the whole batch back and is rethrown, and only a complete pass commits.
        Dim Tra As SqlTransaction = dbConnection.BeginTransaction()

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
        Dim cmd As New SqlCommand()
        Dim i As Integer

        OpenConnection()
        Dim Tra As SqlTransaction = dbConnection.BeginTransaction()

        cmd.Connection = dbConnection
        cmd.Transaction = Tra

        Try
            For i = 0 To SqlStrCollection.Count - 1
                ' The collection is read by index. Values added under a repeated key are merged
                ' with commas, so two Add calls under one key run as a single command.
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
            Dim tmp As SqlDataAdapter = New SqlDataAdapter(SqlStr, dbConnection)
            ' The name increments per call, for example Table4 after three earlier automatic
            ' names. The connection is closed afterwards whatever its prior state.
            Index = Index + 1
            Dim tablename As String = "Table" & Index
            Dim drg As New DataSet
            tmp.Fill(drg, tablename)
            Return drg.Tables(tablename).DefaultView
        Catch e As SqlException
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
        ' Automatic names use the same counter as GetDataView. The connection is left in whatever
        ' state the adapter found it.
        If TableName = "" Then
            Index = Index + 1
            TableName = "Table" & Index
        End If

        Try
            Dim tmp As SqlDataAdapter = New SqlDataAdapter(SqlStr, dbConnection)
            tmp.Fill(DS, TableName)
            Return DS.Tables(TableName)
        Catch e As SqlException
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
        Catch e As SqlException
            Throw New Exception(SqlStr, e)
        Finally
            ' An open transaction keeps the connection open until commit or rollback.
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
        ' Stores the transaction on the shared command, so ExecuteSQL picks it up and keeps the
        ' connection open until CommitTransaction or RollbackTransaction.
        dbCommand.Transaction = dbConnection.BeginTransaction()
    End Sub

    ''' <summary>  
    ''' 提交事務處理Commit  
    ''' </summary>  
    ''' <remarks></remarks>  
    Public Sub CommitTransaction()
        Dim Tra As SqlTransaction = GetCommand().Transaction
        ' Commits only when BeginTransaction has set a transaction; the connection is closed
        ' either way.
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
        Dim Tra As SqlTransaction = GetCommand().Transaction
        ' Rolls back the pending transaction if one was started, then closes the connection.
        If Not (Tra Is Nothing Or IsDBNull(Tra)) Then
            Tra.Rollback()
        End If
        CloseConnection()
    End Sub

End Class
