' Runs SQL against MySQL for the BaseDataProvider contract, using one connection, one lazily
' created MySqlCommand and one cached adapter, all held in inherited fields and shared by every
' method. Query methods put the SQL on the shared command through GetCommand(SqlStr), then fill a
' DataSet or DataTable or execute the command, and call the base Disconnect in Finally.
' GetDataReader instead leaves the connection open and hands closing to the reader. The
' parameterless overloads run whatever text and parameters are already on the shared command, so
' callers set those through GetCommand first.
Imports MySql.Data.MySqlClient

Namespace DataAccess

    Public Class iMySqlProvider
        Inherits BaseDataProvider

        ''' <summary>
        ''' Creates the connection from the given string but does not open it; the base Open is
        ''' called later by the methods that execute commands.
        ''' </summary>
        Public Sub New(ByVal connectstring As String)
            MyBase.New()
            objDbConnection = New MySqlConnection(connectstring)
        End Sub


        ''' <summary>
        ''' Builds the connection from the inherited ConnectString value instead of a
        ''' caller-supplied string.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Dim connectStr As String
            connectStr = ConnectString
            objDbConnection = New MySqlConnection(connectStr)
        End Sub
        Public Overrides Function GetConnection() As IDbConnection
            Return objDbConnection
        End Function

        Public Overrides Function GetDataSet(ByVal SqlStr As String) As DataSet
            Try
                Dim objDataAdapter As MySqlDataAdapter
                objDataAdapter = GetDataAdapter(SqlStr)
                Dim ds As New DataSet
                ' Fill opens a closed connection itself, so this method needs no explicit Open.
                objDataAdapter.Fill(ds)
                Return ds
            Catch exp As MySqlException
                Throw exp
            Finally
                MyBase.Disconnect()
            End Try
        End Function
        Public Overrides Function GetDataSet() As DataSet
            Try
                Dim objDataAdapter As MySqlDataAdapter
                ' Passing the shared command without new text reruns whatever SQL and parameters
                ' earlier calls left on it.
                objDataAdapter = GetDataAdapter(GetCommand())
                Dim ds As New DataSet
                objDataAdapter.Fill(ds)
                Return ds
            Catch exp As MySqlException
                Throw exp
            Finally
                MyBase.Disconnect()
            End Try
        End Function
        Public Overrides Function GetCommand() As IDbCommand
            ' Created once and then kept, so CommandText and parameters set by one call stay in
            ' place for the next call on this provider.
            If objDbCommand Is Nothing Then
                objDbCommand = New MySqlCommand
                objDbCommand.Connection = objDbConnection
            End If
            Return objDbCommand
        End Function
        Public Overrides Function GetCommand(ByVal SqlStr As String) As IDbCommand
            ' Makes sure the shared command exists before its text is overwritten.
            GetCommand()
            objDbCommand.CommandText = SqlStr
            Return objDbCommand
        End Function
        Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As IDbDataAdapter
            Dim objCommand As MySqlCommand
            objCommand = GetCommand(SqlStr)
            ' The command passed here is the shared one, so after the first call the cached
            ' adapter normally matches it and is reused.
            objDataAdapter = GetDataAdapter(objCommand)
            Return objDataAdapter
        End Function
        Public Overrides Function GetDataAdapter(ByVal objCommand As IDbCommand) As IDbDataAdapter
            If objDataAdapter Is Nothing Then
                objDataAdapter = New MySqlDataAdapter(objCommand)
            Else
                ' A new adapter is built only when the cached one is bound to another command.
                ' Otherwise the adapter from an earlier call is reused.
                If objDataAdapter.SelectCommand IsNot objCommand Then
                    objDataAdapter = New MySqlDataAdapter(objCommand)
                End If
            End If
            Return objDataAdapter
        End Function
        Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
            Try
                Dim objDataAdapter As MySqlDataAdapter
                ' The condition 1=0 matches no rows, so only column metadata comes back.
                objDataAdapter = GetDataAdapter("select * from  " & TableName & " where 1=0")
                Dim dt As New DataTable
                ' SchemaType.Source keeps the column names and key information the server reports
                ' for the table.
                objDataAdapter.FillSchema(dt, SchemaType.Source)
                Return dt
            Catch exp As MySqlException
                Throw exp
            Finally
                MyBase.Disconnect()
            End Try
        End Function
        Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object
            Try
                Dim objCommand As MySqlCommand
                objCommand = GetCommand(SqlStr)
                MyBase.Open()
                ' Returns the first column of the first row; if there are no rows, ExecuteScalar
                ' returns Nothing.
                Return objCommand.ExecuteScalar()
            Catch exp As MySqlException
                Throw exp
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataReader(ByVal SqlStr As String) As IDataReader
            Try
                Dim objCommand As MySqlCommand
                objCommand = GetCommand(SqlStr)
                MyBase.Open()
                ' There is no Finally here because the connection must stay open while the caller
                ' reads. CloseConnection closes it when the reader is closed.
                Return objCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch exp As MySqlException
                ' Closes the connection only on failure, since no reader exists to close it.
                Disconnect()
                Throw exp
            End Try
        End Function
        Public Overrides Function RunSqlTransaction(ByVal SqlStr As String) As Integer
            Dim objCommand As MySqlCommand
            objCommand = GetCommand(SqlStr)
            MyBase.Open()
            Dim MyTransaction As MySqlTransaction
            ' The transaction starts after Open because BeginTransaction needs an open connection.
            MyTransaction = objDbConnection.BeginTransaction
            objCommand.Connection = objDbConnection
            objCommand.Transaction = MyTransaction
            Dim Result As Integer
            Try
                ' Result holds the affected-row count. It is returned only after a successful
                ' commit, because on failure the exception is rethrown.
                Result = objCommand.ExecuteNonQuery()
                MyTransaction.Commit()
            Catch ex As Exception
                MyTransaction.Rollback()
                Throw ex
            Finally
                MyBase.Disconnect()
            End Try
            Return Result
        End Function
        Public Overrides Function GetDataView(ByVal SqlStr As String) As DataView
            Try
                Dim objDataAdapter As MySqlDataAdapter
                objDataAdapter = GetDataAdapter(SqlStr)
                Dim ds As New DataSet
                objDataAdapter.Fill(ds)
                ' Only the first result table is exposed. A statement that returns no result set
                ' leaves the DataSet empty, so Tables(0) throws, and that exception is not a
                ' MySqlException, so it is not caught here.
                Return ds.Tables(0).DefaultView
            Catch exp As MySqlException
                Throw exp
            Finally
                MyBase.Disconnect()
            End Try
        End Function
        Public Overrides Function GetDataView() As DataView
            Try
                Dim objDataAdapter As MySqlDataAdapter
                objDataAdapter = GetDataAdapter(GetCommand)
                Dim ds As New DataSet
                objDataAdapter.Fill(ds)
                Return ds.Tables(0).DefaultView
            Catch exp As MySqlException
                Throw exp
            Finally
                MyBase.Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataTable(ByVal SqlStr As String) As DataTable
            Dim dt As New DataTable
            Try
                Dim objDataAdapter As MySqlDataAdapter
                objDataAdapter = GetDataAdapter(SqlStr)
                ' Filling a DataTable directly loads only the first result set.
                objDataAdapter.Fill(dt)
                Return dt
            Catch exp As MySqlException
                Throw exp
            Finally
                Disconnect()
            End Try
        End Function
        Public Overrides Function GetDataTable() As DataTable
            Dim dt As New DataTable
            Try
                Dim objDataAdapter As MySqlDataAdapter
                objDataAdapter = GetDataAdapter(GetCommand)
                objDataAdapter.Fill(dt)
                Return dt
            Catch exp As MySqlException
                Throw exp
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function ExecuteSQL(ByVal SqlStr As String) As Integer
            Dim objCommand As MySqlCommand
            objCommand = GetCommand(SqlStr)
            Try
                MyBase.Open()
                ' Returns the number of rows affected, as reported by the server.
                Return objCommand.ExecuteNonQuery
            Catch exp As MySqlException
                Throw exp
            Finally
                MyBase.Disconnect()
            End Try
        End Function
        Public Overrides Function GetParameter() As IDataParameter
            ' Returns a new, detached parameter; the caller adds it to the shared command's
            ' Parameters before a parameterless query runs.
            Return New MySqlParameter
        End Function

        Public Overrides Function RunSqlTransaction(ByVal SqlStrCollection As ArrayList) As Integer
            ' Uses a fresh command rather than the shared one, so the batch does not overwrite the
            ' shared command's text.
            Dim objCommand As New MySqlCommand
            Open()
            objCommand.Connection = objDbConnection
            Dim MyTransaction As MySqlTransaction
            MyTransaction = objDbConnection.BeginTransaction
            objCommand.Transaction = MyTransaction
            Dim i As Integer
            i = 0
            Try
                Dim SqlStr As String
                ' Statements run in list order inside one transaction. For example, with three
                ' statements where the second fails, the first is rolled back and the exception
                ' propagates. If all three succeed, the method returns 3.
                For Each SqlStr In SqlStrCollection
                    objCommand.CommandText = SqlStr
                    objCommand.ExecuteNonQuery()
                    i = i + 1
                Next
                MyTransaction.Commit()
            Catch ex As Exception
                MyTransaction.Rollback()
                Throw ex
            Finally
                MyBase.Disconnect()
            End Try
            ' After a commit, i equals the number of statements in the list, which is 0 for an
            ' empty list.
            Return i
        End Function

    End Class
End Namespace
