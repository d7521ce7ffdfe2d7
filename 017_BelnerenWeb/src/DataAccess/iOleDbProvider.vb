' Wraps an OLE DB connection behind the shared data-provider interface, so callers can run
' queries, fetch tables, views, readers or scalars, and execute statements with or without a
' transaction. Almost every method goes through one cached command and one cached adapter, both
' bound to the single connection made in the constructor. Because that command is shared, the
' parameterless GetDataSet, GetDataView and GetDataTable run whatever text and parameters the
' caller last put on it through GetCommand. Most calls end by calling Disconnect in a Finally
' block; GetDataReader instead leaves the connection open until its reader is closed.
Imports System.Data.OleDb

Namespace DataAccess
    Public Class iOledbProvider
        Inherits BaseDataProvider

        Public Sub New(ByVal connectstring As String)
            objDbConnection = New OleDbConnection(connectstring)
        End Sub

        ''' <summary>
        ''' Uses the ConnectString inherited from the base class, so that value must be set before
        ''' this constructor runs.
        ''' </summary>
        Public Sub New()
            Dim mystring As String = ConnectString
            objDbConnection = New OleDbConnection(mystring)
        End Sub

        Public Overrides Function GetConnection() As System.Data.IDbConnection
            Return objDbConnection
        End Function
        Public Overrides Function GetDataSet(ByVal SqlStr As String) As System.Data.DataSet
            Try
                Dim DtAdap As OleDbDataAdapter = GetDataAdapter(SqlStr)
                Dim DtDataSet As New DataSet()
                DtAdap.Fill(DtDataSet)
                Return DtDataSet
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataSet() As System.Data.DataSet
            Try
                Dim DtAdap As OleDbDataAdapter = GetDataAdapter(GetCommand())
                Dim DtDataSet As New DataSet()
                DtAdap.Fill(DtDataSet)
                Return DtDataSet
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

        ''' <summary>
        ''' The command is created only once and kept for the life of this object, so each later
        ''' call returns the same instance.
        ''' </summary>
        Public Overrides Function GetCommand() As System.Data.IDbCommand
            If objDbCommand Is Nothing Then
                objDbCommand = New OleDbCommand()
                objDbCommand.Connection = objDbConnection
            End If
            Return objDbCommand
        End Function

        ''' <summary>
        ''' Replaces the text on the shared command, so any earlier command text is lost, while
        ''' parameters already added to it stay.
        ''' </summary>
        Public Overrides Function GetCommand(ByVal SqlStr As String) As System.Data.IDbCommand
            GetCommand()
            objDbCommand.CommandText = SqlStr
            Return objDbCommand
        End Function

        ''' <summary>
        ''' Since GetCommand always returns the cached command, the adapter is normally reused after
        ''' the first call and simply picks up the new CommandText.
        ''' </summary>
        Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As System.Data.IDbDataAdapter
            Dim DtComman As OleDbCommand = GetCommand(SqlStr)
            objDataAdapter = GetDataAdapter(DtComman)
            Return objDataAdapter
        End Function

        ''' <summary>
        ''' Reuses the cached adapter unless none exists yet or it is bound to another command.
        ''' </summary>
        Public Overrides Function GetDataAdapter(ByVal objCommand As System.Data.IDbCommand) As System.Data.IDbDataAdapter
            If objDataAdapter Is Nothing Then
                objDataAdapter = New OleDbDataAdapter(objCommand)
            Else
                If objDataAdapter.SelectCommand IsNot objCommand Then
                    objDataAdapter = New OleDbDataAdapter(objCommand)
                End If
            End If
            Return objDataAdapter
        End Function

        ''' <summary>
        ''' The "where 1=0" filter matches no rows, so FillSchema reads column names, types and keys
        ''' from the source without loading data; for "Orders" the text is "select * from  Orders
        ''' where 1=0".
        ''' </summary>
        Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As System.Data.DataTable
            Try
                Dim DtAdp As OleDbDataAdapter = GetDataAdapter("select * from  " & TableName & " where 1=0")
                Dim DtTable As New DataTable()
                DtAdp.FillSchema(DtTable, SchemaType.Source)
                Return DtTable
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object
            Try
                Dim dc As OleDbCommand = GetCommand(SqlStr)
                ' The connection must be open before ExecuteScalar, which returns the first column
                ' of the first row; Disconnect in Finally still runs after that value is read.
                Me.Open()
                Return dc.ExecuteScalar()
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

        Public Overrides Function GetDataReader(ByVal SqlStr As String) As System.Data.IDataReader
            Try
                Dim dc As OleDbCommand = GetCommand(SqlStr)
                Me.Open()
                ' No Finally is used here, because CloseConnection keeps the connection open for
                ' the reader and closes it only when the caller closes the reader.
                Return dc.ExecuteReader(CommandBehavior.CloseConnection)
            Catch ex As OleDbException
                Disconnect()
                Throw ex
            End Try
        End Function

        Public Overrides Function RunSqlTransaction(ByVal SqlStr As String) As Integer
            Dim returnValue As Integer
            Dim dc As OleDbCommand = GetCommand(SqlStr)
            Me.Open()
            Dim dt As OleDbTransaction
            ' The transaction can only begin after Open, and the shared command must be enlisted
            ' in it before it runs.
            dt = objDbConnection.BeginTransaction()
            dc.Connection = objDbConnection
            dc.Transaction = dt
            Try
                returnValue = dc.ExecuteNonQuery()
                dt.Commit()
            Catch ex As Exception
                dt.Rollback()
                Throw ex
            Finally
                Disconnect()
            End Try
            Return returnValue
        End Function

        Public Overrides Function GetDataView(ByVal SqlStr As String) As System.Data.DataView
            Try
                Dim DtAdap As OleDbDataAdapter = GetDataAdapter(SqlStr)
                Dim DtDataSet As New DataSet()
                DtAdap.Fill(DtDataSet)
                ' Only the first result set is exposed; a statement that returns no result set has
                ' no Tables(0), and the resulting exception is not caught here, though Disconnect
                ' still runs.
                Return DtDataSet.Tables(0).DefaultView
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

        ''' <summary>
        ''' Runs the command already prepared through GetCommand, so the caller must set its text
        ''' first.
        ''' </summary>
        Public Overrides Function GetDataView() As System.Data.DataView
            Try
                Dim DtAdap As OleDbDataAdapter = GetDataAdapter(GetCommand())
                Dim DtDataSet As New DataSet()
                DtAdap.Fill(DtDataSet)
                Return DtDataSet.Tables(0).DefaultView
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function


        Public Overrides Function GetDataTable(ByVal SqlStr As String) As System.Data.DataTable
            Dim DtTable As New DataTable()
            Try
                Dim DtAdp As OleDbDataAdapter = GetDataAdapter(SqlStr)
                DtAdp.Fill(DtTable)
                Return DtTable
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

        ''' <summary>
        ''' Like GetDataSet(), this depends on text already set on the shared command.
        ''' </summary>
        Public Overrides Function GetDataTable() As System.Data.DataTable
            Dim DtTable As New DataTable()
            Try
                Dim DtAdp As OleDbDataAdapter = GetDataAdapter(GetCommand())
                DtAdp.Fill(DtTable)
                Return DtTable
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function


        ''' <summary>
        ''' Returns the ExecuteNonQuery count of affected rows, which is -1 for statements that do
        ''' not change rows.
        ''' </summary>
        Public Overrides Function ExecuteSQL(ByVal SqlStr As String) As Integer
            Dim DtComman As OleDbCommand = GetCommand(SqlStr)
            Try
                Me.Open()
                Return DtComman.ExecuteNonQuery()
            Catch ex As OleDbException
                Throw ex
            Finally
                Disconnect()
            End Try
        End Function

        ''' <summary>
        ''' The parameter comes back unattached; the caller must add it to the command's Parameters.
        ''' </summary>
        Public Overrides Function GetParameter() As System.Data.IDataParameter
            Return New OleDbParameter()
        End Function


        ''' <summary>
        ''' Uses its own new command rather than the shared one, so the cached command text is left
        ''' unchanged.
        ''' </summary>
        Public Overrides Function RunSqlTransaction(ByVal SqlStrCollection As System.Collections.ArrayList) As Integer
            Dim dc As New OleDbCommand()
            Me.Open()
            dc.Connection = objDbConnection
            Dim dtran As OleDbTransaction = objDbConnection.BeginTransaction()
            dc.Transaction = dtran
            Dim myStr As String = ""
            Dim n As Integer = 0
            Try
                For Each myStr In SqlStrCollection
                    ' Empty entries are skipped, and a Nothing entry also equals "" in this
                    ' comparison; n counts statements executed, not rows, so {"UPDATE ...", "",
                    ' "DELETE ..."} returns 2.
                    If Not myStr = "" Then
                        dc.CommandText = myStr
                        dc.ExecuteNonQuery()
                        n += 1
                    End If
                Next
                dtran.Commit()
            Catch ex As Exception
                dtran.Rollback()
                Throw ex
            Finally
                Disconnect()
            End Try
            Return n
        End Function
    End Class

End Namespace
