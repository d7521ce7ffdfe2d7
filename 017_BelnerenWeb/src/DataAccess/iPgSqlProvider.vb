' Runs SQL against PostgreSQL through Npgsql behind the BaseDataProvider members, returning
' results as DataSets, DataTables, DataViews, scalars, readers or affected-row counts. Each
' instance builds one connection in its constructor and keeps one command and one adapter in
' base-class fields that every method reuses, so each SQL string replaces the previous command
' text. The parameterless GetDataSet, GetDataView and GetDataTable run whatever the caller set on
' that shared command through GetCommand first. Every method disconnects when it finishes, except
' a successful GetDataReader, which leaves that to the reader's closing.
Imports Npgsql
Namespace DataAccess
Public Class iPgSqlProvider
    Inherits BaseDataProvider

    Public Sub New(ByVal connectstring As String)
        objDbConnection = New NpgsqlConnection(connectstring)
    End Sub

    ''' <summary>
    ''' The connection string comes from the base class's ConnectString property.
    ''' </summary>
    Public Sub New()
        Dim strConx As String = Me.ConnectString
        objDbConnection = New NpgsqlConnection(strConx)
    End Sub

    Public Overrides Function GetConnection() As System.Data.IDbConnection
        Return objDbConnection
    End Function

    ''' <summary>
    ''' Fill opens the connection itself when it is closed, so no Open call comes first here;
    ''' Disconnect in Finally runs whether Fill succeeds or throws.
    ''' </summary>
    Public Overrides Function GetDataSet(ByVal SqlStr As String) As System.Data.DataSet
        Try
            Dim listDapter As NpgsqlDataAdapter = GetDataAdapter(SqlStr)
            Dim ds As New System.Data.DataSet
            listDapter.Fill(ds)
            Return ds
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' The caller must set CommandText and any parameters through GetCommand beforehand, because
    ''' the cached command is run as it stands.
    ''' </summary>
    Public Overrides Function GetDataSet() As System.Data.DataSet
        Try
            Dim listDapter As NpgsqlDataAdapter = GetDataAdapter(GetCommand)
            Dim ds As New System.Data.DataSet
            listDapter.Fill(ds)
            Return ds
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' The command is created once per instance and bound to this instance's connection, and later
    ''' calls return the same object. Parameters added to it therefore stay on it until removed.
    ''' </summary>
    Public Overrides Function GetCommand() As System.Data.IDbCommand
        If objDbCommand Is Nothing Then
            objDbCommand = New NpgsqlCommand
            objDbCommand.Connection = objDbConnection
        End If
        Return objDbCommand
    End Function

    ''' <summary>
    ''' The new text overwrites the text of the shared command. For example, GetDataTable("select
    ''' a") followed by ExecuteSQL("delete ...") leaves the command holding the delete text.
    ''' </summary>
    Public Overrides Function GetCommand(ByVal SqlStr As String) As System.Data.IDbCommand
        GetCommand()
        objDbCommand.CommandText = SqlStr
        Return objDbCommand
    End Function

    ''' <summary>
    ''' GetCommand always returns the same cached command, so a repeated call finds that command
    ''' already bound to the cached adapter and reuses the adapter with the new text.
    ''' </summary>
    Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As System.Data.IDbDataAdapter
        Dim objAdapter As NpgsqlCommand = GetCommand(SqlStr)
        objDataAdapter = GetDataAdapter(objAdapter)
        Return objDataAdapter
    End Function

    Public Overrides Function GetDataAdapter(ByVal objCommand As System.Data.IDbCommand) As System.Data.IDbDataAdapter
        If objDataAdapter Is Nothing Then
            objDataAdapter = New NpgsqlDataAdapter(objCommand)
        Else
            ' The cached adapter is kept for the command it is bound to, and is rebuilt for another.
            If objDataAdapter.SelectCommand IsNot objCommand Then
                objDataAdapter = New NpgsqlDataAdapter(objCommand)
            End If
        End If

        Return objDataAdapter
    End Function

    Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
        Try
            ' The always-false condition returns no rows, so FillSchema builds the table's columns
            ' and key constraints from the source metadata without loading data. TableName is
            ' inserted into the SQL as given.
            Dim listDapter As NpgsqlDataAdapter = GetDataAdapter("select * from  " + TableName + " where 1=0")
            Dim newDataTable As DataTable = New DataTable()
            listDapter.FillSchema(newDataTable, SchemaType.Source)
            Return newDataTable
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' ExecuteScalar gives the first column of the first row, or Nothing when the query yields no
    ''' rows; Disconnect runs after the value is read.
    ''' </summary>
    Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object
        Try
            Dim objCommand As NpgsqlCommand = GetCommand(SqlStr)
            Open()
            Return objCommand.ExecuteScalar()
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetDataReader(ByVal SqlStr As String) As System.Data.IDataReader
        Try
            Dim objCommand As NpgsqlCommand = GetCommand(SqlStr)
            Open()
            ' The connection stays open after this returns and closes only when the caller closes
            ' the reader, so Disconnect runs here only on failure. Not CommandBehavior.CloseConnection:
            ' with it Npgsql 4.1 gives a failing statement's connection back to the pool while the
            ' error still runs through it, and a concurrent request then gets a broken connection.
            Dim reader As NpgsqlDataReader = objCommand.ExecuteReader()
            ' Disconnect runs once the caller closes or disposes the reader, so a reader that is
            ' never closed keeps the connection open.
            AddHandler reader.ReaderClosed, Sub(sender, e) Disconnect()
            Return reader
        Catch exp As NpgsqlException
            Disconnect()
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' Returns the affected-row count from ExecuteNonQuery. Open comes before BeginTransaction
    ''' because a transaction needs an open connection. Any exception, not only NpgsqlException,
    ''' rolls back and is rethrown.
    ''' </summary>
    Public Overrides Function RunSqlTransaction(ByVal SqlStr As String) As Integer
        Dim IntResult As Integer

        Dim objCommand As NpgsqlCommand = GetCommand(SqlStr)
        Open()
        Dim trans As NpgsqlTransaction = objDbConnection.BeginTransaction
        objCommand.Connection = objDbConnection
        objCommand.Transaction = trans
        Try
            IntResult = objCommand.ExecuteNonQuery()
            trans.Commit()
        Catch ex As Exception
            trans.Rollback()
            Throw ex
        Finally
            Disconnect()
        End Try
        Return IntResult
    End Function

    Public Overrides Function GetDataView(ByVal SqlStr As String) As System.Data.DataView
        Try
            Dim listDapter As NpgsqlDataAdapter = GetDataAdapter(SqlStr)
            Dim ds As New System.Data.DataSet
            listDapter.Fill(ds)
            ' A statement with no result set leaves the DataSet without tables, so Tables(0)
            ' throws IndexOutOfRangeException. That escapes the NpgsqlException catch, but Finally
            ' still disconnects.
            Return ds.Tables(0).DefaultView
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetDataView() As System.Data.DataView
        Try
            Dim listDapter As NpgsqlDataAdapter = GetDataAdapter(GetCommand)
            Dim ds As New System.Data.DataSet
            listDapter.Fill(ds)
            Return ds.Tables(0).DefaultView
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetDataTable(ByVal SqlStr As String) As System.Data.DataTable
        Dim dt As New DataTable
        Try
            Dim listDapter As NpgsqlDataAdapter = GetDataAdapter(SqlStr)
            ' Filling a single DataTable loads only the first result set when the SQL returns
            ' several.
            listDapter.Fill(dt)
            Return dt
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetDataTable() As System.Data.DataTable
        Dim dt As New DataTable
        Try
            Dim listDapter As NpgsqlDataAdapter = GetDataAdapter(GetCommand)
            listDapter.Fill(dt)
            Return dt
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function ExecuteSQL(ByVal SqlStr As String) As Integer
        Dim objCommand As NpgsqlCommand = GetCommand(SqlStr)
        Try
            Open()
            Return objCommand.ExecuteNonQuery()
        Catch exp As NpgsqlException
            Throw exp
        Finally
            Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' The new parameter is attached to nothing; the caller adds it to the shared command's
    ''' Parameters before running a parameterless query method.
    ''' </summary>
    Public Overrides Function GetParameter() As System.Data.IDataParameter
        Dim p As NpgsqlParameter = New NpgsqlParameter
        Return p
    End Function

    ''' <summary>
    ''' Uses its own new command rather than the shared one, so the cached command text is left
    ''' unchanged. The result counts statements run, not rows affected: three items give 3, and if
    ''' the second fails the first is rolled back and the exception rethrown. An empty list commits
    ''' an empty transaction and returns 0.
    ''' </summary>
    Public Overrides Function RunSqlTransaction(ByVal SqlStrCollection As System.Collections.ArrayList) As Integer
        Dim IntResult As Integer
        Dim objCommand As NpgsqlCommand = New NpgsqlCommand
        Open()
        objCommand.Connection = objDbConnection
        Dim trans As NpgsqlTransaction = objDbConnection.BeginTransaction
        objCommand.Transaction = trans
        Dim item As Object
        Dim SqlStr As String = ""
        IntResult = 0
        Try
            For Each item In SqlStrCollection
                ' Each item runs as SQL in its ToString form, so non-string items contribute their
                ' string representation.
                SqlStr = item.ToString
                objCommand.CommandText = SqlStr
                objCommand.ExecuteNonQuery()
                IntResult += 1
            Next
            trans.Commit()
        Catch ex As Exception
            trans.Rollback()
            Throw ex
        Finally
            Disconnect()
        End Try
        Return IntResult
    End Function
End Class
End Namespace
