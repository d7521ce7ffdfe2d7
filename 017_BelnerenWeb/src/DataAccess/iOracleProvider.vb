' Provides Oracle data access for the BaseDataProvider contract, reusing one connection, one
' command and one data adapter held in inherited fields across calls. Methods that take a SQL
' string put it on the shared command, bind an adapter to that command, then fill or execute and
' call Disconnect in Finally. The parameterless overloads run whatever the shared command already
' holds, so callers prepare it first through GetCommand and its parameters. The transaction
' methods open the connection, commit on success and roll back on any exception.
Imports System
Imports System.Data
Imports System.Data.OracleClient
Imports System.Collections

Namespace DataAccess

    Public Class iOracleProvider
        Inherits BaseDataProvider

#Region "Contructor"

        Public Sub New(ByVal connectstring As String)
            objDbConnection = New OracleConnection(connectstring)
        End Sub

        ''' <summary>
        ''' Takes the connection string from the inherited ConnectString member instead of from the
        ''' caller.
        ''' </summary>
        Public Sub New()
            Dim constr As String = ConnectString
            objDbConnection = New OracleConnection(constr)
        End Sub

#End Region

#Region "Public Method"

        Public Overrides Function GetConnection() As IDbConnection
            ' Hands back the single connection made in the constructor, so every caller works on
            ' the same object.
            GetConnection = objDbConnection
        End Function

        ' Return DataSet based on SQL String
        Public Overrides Function GetDataSet(ByVal SqlStr As String) As DataSet
            Try
                ' Going through GetDataAdapter(SqlStr) overwrites the shared command's text, so
                ' any earlier text on it is lost.
                Dim objOleDbDataAdapter As OracleDataAdapter = GetDataAdapter(SqlStr)
                GetDataSet = New DataSet
                objOleDbDataAdapter.Fill(GetDataSet)
            Catch oleDbExcept As OracleException
                ' Only OracleException is caught here; other exceptions pass straight through, and
                ' Finally still runs Disconnect in both cases.
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataSet() As DataSet
            Try
                ' Uses the shared command as it stands. For example, a caller sets
                ' GetCommand("select * from t where id = :id"), adds a parameter from
                ' GetParameter, then calls this overload.
                Dim objOleDbDataAdapter As OracleDataAdapter = GetDataAdapter(GetCommand)
                GetDataSet = New DataSet
                objOleDbDataAdapter.Fill(GetDataSet)
            Catch oleDbExcept As OracleException
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        ' Return Command based on Global Counnect ObjDbConnection
        ' Whether use Transaction or not, we have to use same command for that period
        Public Overrides Function GetCommand() As IDbCommand
            ' When no command existing, create a new one
            If objDbCommand Is Nothing Then
                ' Created once and then cached, so later calls get the same command. Nothing here
                ' clears its Parameters, so parameters added for one query stay attached to the
                ' next.
                objDbCommand = New OracleCommand
                objDbCommand.Connection = objDbConnection
            End If
            GetCommand = objDbCommand
        End Function

        ' Return Command based on Global Counnect ObjDbConnection
        Public Overrides Function GetCommand(ByVal SqlStr As String) As IDbCommand
            ' Called for its side effect of making sure objDbCommand exists before its text is
            ' set.
            GetCommand()
            objDbCommand.CommandText = SqlStr
            GetCommand = objDbCommand
        End Function

        ' Get oleDbDataAdapter based on Commade
        ' IF IN Transaction, the Oacacdapter create by SqlStr cannot be used
        ' even though in right Transaction, the Data will not see when use Fill
        ' so need to use the same DataAdapter create by th Command Create
        Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As IDbDataAdapter
            Dim objOleDbCommand As OracleCommand = GetCommand(SqlStr)
            objDataAdapter = GetDataAdapter(objOleDbCommand)
            GetDataAdapter = objDataAdapter
        End Function

        Public Overrides Function GetDataAdapter(ByVal objCommand As IDbCommand) As IDbDataAdapter
            ' make sure they use the Same DBAdapter
            If objDataAdapter Is Nothing Then
                ' The adapter is tied to the command it was built with. Because GetCommand always
                ' returns the cached command, the adapter is normally built once and then reused.
                objDataAdapter = New OracleDataAdapter(CType(objCommand, OracleCommand))
            Else
                ' A new adapter is built only when the cached one is bound to another command.
                If objDataAdapter.SelectCommand IsNot objCommand Then
                    ' A new adapter is built only when the cached one is bound to a different
                    ' command object, such as one the caller made elsewhere.
                    objDataAdapter = New OracleDataAdapter(CType(objCommand, OracleCommand))
                End If
            End If
            GetDataAdapter = objDataAdapter
        End Function

        ' Purpose : Get Data Schema and no records
        Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
            Try
                ' The table name is joined directly into the SQL. FillSchema with
                ' SchemaType.Source reads columns and keys from the database but loads no rows.
                Dim objOleDbAdapter As OracleDataAdapter = GetDataAdapter("select * from  " & TableName)
                GetDataTableSchemaOnly = New DataTable
                'fill the schema
                objOleDbAdapter.FillSchema(GetDataTableSchemaOnly, SchemaType.Source)
            Catch oleDbExcept As OracleException
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object
            Try
                Dim objOleDbCommand As OracleCommand = GetCommand(SqlStr)
                ' Unlike adapter Fill, command execution needs an open connection, so Open comes
                ' first. ExecuteScalar gives the first column of the first row, or Nothing when
                ' there are no rows.
                Open()
                ExecuteScalar = objOleDbCommand.ExecuteScalar()
            Catch oleDbExcept As OracleException
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataReader(ByVal SqlStr As String) As IDataReader
            Try
                Dim objOleDbCommand As OracleCommand = GetCommand(SqlStr)
                Open()
                ' There is no Finally here, because the reader needs the connection to stay open.
                ' CloseConnection makes closing the reader close the connection, so the caller
                ' must close the reader. Disconnect is called only on failure.
                GetDataReader = objOleDbCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch oleDbExcept As OracleException
                Disconnect()
                Throw oleDbExcept
            End Try
        End Function

        Public Overrides Function RunSqlTransaction(ByVal SqlStr As String) As Integer
            Dim objTransaction As OracleTransaction
            Dim objOleDbCommand As OracleCommand = GetCommand(SqlStr)
            Open()
            ' The transaction needs an open connection, so it starts after Open. The command must
            ' carry it, or it would not run inside the transaction.
            objTransaction = objDbConnection.BeginTransaction()
            objOleDbCommand.Connection = objDbConnection
            objOleDbCommand.Transaction = objTransaction
            Try
                RunSqlTransaction = objOleDbCommand.ExecuteNonQuery()
                ' Commit is reached only when ExecuteNonQuery succeeds. Any exception, not just an
                ' OracleException, rolls the work back.
                objTransaction.Commit()
            Catch ex As Exception
                objTransaction.Rollback()
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataView(ByVal SqlStr As String) As DataView
            Try
                Dim objOleDbDataAdapter As OracleDataAdapter = GetDataAdapter(SqlStr)
                Dim objDataSet As DataSet = New DataSet
                objOleDbDataAdapter.Fill(objDataSet)
                ' A select that returns zero rows still produces a table, so Tables(0) exists and
                ' the view is just empty.
                GetDataView = objDataSet.Tables(0).DefaultView
            Catch oleDbExcept As OracleException
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataView() As DataView
            Try
                Dim objOleDbDataAdapter As OracleDataAdapter = GetDataAdapter(GetCommand)
                Dim objDataSet As DataSet = New DataSet
                objOleDbDataAdapter.Fill(objDataSet)
                GetDataView = objDataSet.Tables(0).DefaultView
            Catch oleDbExcept As OracleException
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataTable(ByVal SqlStr As String) As DataTable
            Dim objDataTable As DataTable = New DataTable
            Try
                Dim objOleDbDataAdapter As OracleDataAdapter = GetDataAdapter(SqlStr)
                objOleDbDataAdapter.Fill(objDataTable)
                GetDataTable = objDataTable
            Catch oleDbExcept As OracleException
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataTable() As DataTable
            Dim objDataTable As DataTable = New DataTable
            Try
                ' Fills from the shared command's current text and parameters, just as
                ' GetDataSet() does.
                Dim objOleDbDataAdapter As OracleDataAdapter = GetDataAdapter(GetCommand)
                objOleDbDataAdapter.Fill(objDataTable)
                GetDataTable = objDataTable
            Catch oleDbExcept As OracleException
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function ExecuteSQL(ByVal SqlStr As String) As Integer
            Dim objOleDbCommand As OracleCommand = GetCommand(SqlStr)
            Try
                Open()
                ' Runs with no explicit transaction and returns the number of rows affected.
                ExecuteSQL = objOleDbCommand.ExecuteNonQuery()
            Catch oleDbExcept As OracleException
                Throw oleDbExcept
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetParameter() As IDataParameter
            ' The new parameter is not attached to anything; the caller adds it to the command's
            ' Parameters.
            GetParameter = New OracleParameter
        End Function

        Public Overrides Function RunSqlTransaction(ByVal SqlStrCollection As ArrayList) As Integer
            ' A fresh command is used here, so the shared command's text and parameters are left
            ' as they were.
            Dim objOleDbCommand As OracleCommand = New OracleCommand
            Open()
            objOleDbCommand.Connection = objDbConnection
            Dim objTransaction As OracleTransaction = objDbConnection.BeginTransaction()
            objOleDbCommand.Transaction = objTransaction
            RunSqlTransaction = 0
            Try
                Dim strSql As String
                For Each objSql As Object In SqlStrCollection
                    ' Each element's ToString is taken as one SQL statement.
                    strSql = objSql.ToString
                    objOleDbCommand.CommandText = strSql
                    objOleDbCommand.ExecuteNonQuery()
                    ' Counts the statements that have run. For example, with three statements
                    ' where the second fails, the first is rolled back and the exception is
                    ' rethrown, so no count is returned. An empty list commits nothing and returns
                    ' 0.
                    RunSqlTransaction += 1
                Next
                objTransaction.Commit()
            Catch ex As Exception
                objTransaction.Rollback()
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

#End Region

    End Class

End Namespace
