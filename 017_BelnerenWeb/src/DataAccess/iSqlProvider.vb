' Implements BaseDataProvider for SQL Server on top of one SqlConnection, one cached SqlCommand
' and one cached SqlDataAdapter, all held in the fields objDbConnection, objDbCommand and
' objDataAdapter. Most query methods pass the SQL text through GetCommand(SqlStr), which
' overwrites the shared command's text, then through GetDataAdapter, then fill or execute, and
' call Disconnect in a Finally block. The command is shared, so calls on one instance are not
' independent: the parameterless GetDataSet, GetDataTable and GetDataView run whatever text and
' parameters the command holds at that moment. The caller must therefore set them through
' GetCommand first.
Imports System.Data
Imports System.Data.SqlClient
Imports Belneren.Web.DataAccess

Namespace DataAccess
Public Class iSqlProvider
    Inherits BaseDataProvider

    ''' <summary>
    ''' Only builds the connection from the given string; nothing is opened until Open or an adapter
    ''' Fill runs.
    ''' </summary>
    Public Sub New(ByVal connectstring As String)
        objDbConnection = New SqlConnection(connectstring)
    End Sub
    Public Sub New()

        ' Uses the ConnectString value for the connection when no string is passed in.
        Dim connStr As String = ConnectString

        objDbConnection = New SqlConnection(connStr)

    End Sub

    ''' <summary>
    ''' Returns the one connection shared by every method of this instance, so closing or disposing
    ''' it affects all later calls.
    ''' </summary>
    Public Overrides Function GetConnection() As IDbConnection

        Return objDbConnection

    End Function

    Public Overrides Function GetDataSet(ByVal SqlStr As String) As DataSet

        Try

            Dim objDataSet As DataSet
            Dim objDataAdapter As SqlDataAdapter = CType(GetDataAdapter(SqlStr), SqlDataAdapter)

            'Create the DataSet object.
            objDataSet = New DataSet()

            'Populate the DataSet.
            objDataAdapter.Fill(objDataSet)

            Return objDataSet
        Catch ex As SqlException
            Throw (ex)
        Finally

            Disconnect()
        End Try

    End Function

    ''' <summary>
    ''' Runs the shared command as it is currently set up. Fill adds one table to the DataSet for
    ''' each result set the command returns.
    ''' </summary>
    Public Overrides Function GetDataSet() As DataSet

        Try
            Dim objDataSet As DataSet
            Dim objDataAdapter As SqlDataAdapter = CType(GetDataAdapter(GetCommand()), SqlDataAdapter)

            'Create the DataSet object.
            objDataSet = New DataSet()

            'Populate the DataSet.
            objDataAdapter.Fill(objDataSet)

            Return objDataSet

        Catch ex As SqlException
            Throw (ex)
        Finally
            Disconnect()
        End Try


    End Function


    ''' <summary>
    ''' Creates the command lazily and then keeps reusing it. Parameters added to its Parameters
    ''' collection therefore stay attached across later calls.
    ''' </summary>
    Public Overrides Function GetCommand() As IDbCommand

        If objDbCommand Is Nothing Then
            objDbCommand = New SqlCommand
            objDbCommand.Connection = objDbConnection
        End If
        Return objDbCommand

    End Function

    ''' <summary>
    ''' Replaces any earlier text on the shared command. Its parameters and transaction are kept.
    ''' </summary>
    Public Overrides Function GetCommand(ByVal SqlStr As String) As IDbCommand

        GetCommand()
        objDbCommand.CommandText = SqlStr
        Return objDbCommand

    End Function

    ''' <summary>
    ''' The adapter is stored in objDataAdapter, so the next GetDataAdapter call can reuse it.
    ''' </summary>
    Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As IDbDataAdapter

        Dim objCommand As SqlCommand = CType(GetCommand(SqlStr), SqlCommand)
        objDataAdapter = GetDataAdapter(objCommand)
        Return objDataAdapter


    End Function

    Public Overrides Function GetDataAdapter(ByVal objCommand As IDbCommand) As IDbDataAdapter

        ' The command passed in is normally objDbCommand itself, whose text was just set, so the
        ' first adapter is kept. Its SelectCommand is that same shared command, so it runs the
        ' new text. A new adapter is built only when the cached one is bound to another command.
        If objDataAdapter Is Nothing Then
            objDataAdapter = New SqlDataAdapter(CType(objCommand, SqlCommand))
        ElseIf objDataAdapter.SelectCommand IsNot objCommand Then
            objDataAdapter = New SqlDataAdapter(CType(objCommand, SqlCommand))
        End If

        Return objDataAdapter

    End Function

    ''' <summary>
    ''' The "where 1=0" filter matches no rows, so only the schema is read. FillSchema with
    ''' SchemaType.Source brings in the column types and the primary key.
    ''' </summary>
    Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable

        Dim dataT As DataTable
        Try
            ' "order" in any letter case is wrapped in double quotes, because ORDER is a reserved
            ' word in SQL.
            If TableName.ToLower() = "order" Then TableName = Chr(34) & TableName & Chr(34)
            Dim objDataAdapter As SqlDataAdapter
            objDataAdapter = CType(GetDataAdapter("select * from  " & TableName & " where 1=0"), SqlDataAdapter)
            dataT = New DataTable
            objDataAdapter.FillSchema(dataT, SchemaType.Source)
            Return dataT
        Catch ex As SqlException
            Throw (ex)

        Finally

            Disconnect()
        End Try

    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing if the query returns no rows.
    ''' Disconnect runs after the value has been read.
    ''' </summary>
    Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object

        Try

            Dim objCommand As SqlCommand = CType(GetCommand(SqlStr), SqlCommand)
            Open()

            Return objCommand.ExecuteScalar

        Catch ex As SqlException

            Throw (ex)


        Finally

            Disconnect()

        End Try

    End Function

    ''' <summary>
    ''' There is no Finally block here, because the connection must stay open while the reader is
    ''' consumed. CommandBehavior.CloseConnection closes it when the caller closes the reader. The
    ''' connection is closed here only when execution fails.
    ''' </summary>
    Public Overrides Function GetDataReader(ByVal SqlStr As String) As IDataReader

        Try
            Dim objCommand As SqlCommand = CType(GetCommand(SqlStr), SqlCommand)
            Open()
            Return objCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As SqlException
            Disconnect()
            Throw (ex)
        End Try

    End Function

    ''' <summary>
    ''' The connection must be open before BeginTransaction can run. While that local transaction is
    ''' pending, the command must carry it, or SqlClient refuses to execute. Any exception rolls the
    ''' work back and is rethrown. On success, the method returns the ExecuteNonQuery row count.
    ''' </summary>
    Public Overrides Function RunSqlTransaction(ByVal SqlStr As String) As Integer

        Dim _count As Integer

        Dim objCommand As SqlCommand = CType(GetCommand(SqlStr), SqlCommand)
        Open()
        Dim objTransaction As SqlTransaction = CType(objDbConnection.BeginTransaction, SqlTransaction)
        objCommand.Connection = CType(objDbConnection, SqlConnection)
        objCommand.Transaction = objTransaction

        Try

            _count = objCommand.ExecuteNonQuery()

            objTransaction.Commit()

        Catch Ex As Exception

            objTransaction.Rollback()

            Throw (ex)

        Finally

            Disconnect()
        End Try

        Return _count

    End Function

    ''' <summary>
    ''' Returns only the first table's view. A query that produces no result set leaves Tables
    ''' empty, so Tables(0) fails, but Disconnect still runs.
    ''' </summary>
    Public Overrides Function GetDataView(ByVal SqlStr As String) As DataView

        Try
            Dim objDataSet As DataSet
            Dim objDataAdapter As SqlDataAdapter = CType(GetDataAdapter(SqlStr), SqlDataAdapter)

            'Create the DataSet object.
            objDataSet = New DataSet()

            'Populate the DataSet.
            objDataAdapter.Fill(objDataSet)

            Return objDataSet.Tables(0).DefaultView

        Catch ex As SqlException
            Throw (ex)
        Finally

            Disconnect()

        End Try

    End Function

    Public Overrides Function GetDataView() As DataView

        Try
            Dim objDataSet As DataSet
            Dim objDataAdapter As SqlDataAdapter = CType(GetDataAdapter(GetCommand()), SqlDataAdapter)

            'Create the DataSet object.
            objDataSet = New DataSet()

            'Populate the DataSet.
            objDataAdapter.Fill(objDataSet)

            Return objDataSet.Tables(0).DefaultView


        Catch ex As SqlException
            Throw (ex)
        Finally

            Disconnect()

        End Try
    End Function

    ''' <summary>
    ''' Filling a single DataTable loads only the first result set.
    ''' </summary>
    Public Overrides Function GetDataTable(ByVal SqlStr As String) As DataTable
        Dim oTable As New DataTable
        Try

            Dim objDataAdapter As SqlDataAdapter = CType(GetDataAdapter(SqlStr), SqlDataAdapter)


            objDataAdapter.Fill(oTable)
            Return oTable
        Catch ex As SqlException
            Throw (ex)
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetDataTable() As DataTable
        Dim oTable As New DataTable
        Try

            Dim objDataAdapter As SqlDataAdapter = CType(GetDataAdapter(GetCommand()), SqlDataAdapter)


            objDataAdapter.Fill(oTable)
            Return oTable
        Catch ex As SqlException
            Throw (ex)
        Finally
            Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' Returns the affected-row count reported by ExecuteNonQuery.
    ''' </summary>
    Public Overrides Function ExecuteSQL(ByVal SqlStr As String) As Integer

        Dim objCommand As SqlCommand = CType(GetCommand(SqlStr), SqlCommand)

        Try

            Open()

            Return objCommand.ExecuteNonQuery()

        Catch ex As SqlException

            Throw (ex)

        Finally

            Disconnect()

        End Try

    End Function


    ''' <summary>
    ''' Returns a new, unattached parameter. The caller must add it to GetCommand().Parameters for
    ''' it to be used.
    ''' </summary>
    Public Overrides Function GetParameter() As System.Data.IDataParameter
        Return New SqlParameter()
    End Function

    ''' <summary>
    ''' Uses its own new SqlCommand, so the shared command's text is left unchanged. Statements run
    ''' in list order inside one transaction, and if any one fails, the earlier ones are rolled back
    ''' as well. The result counts statements executed, not rows affected. For example, three
    ''' successful statements return 3, and an empty list commits nothing and returns 0.
    ''' </summary>
    Public Overrides Function RunSqlTransaction(ByVal SqlStrCollection As ArrayList) As Integer

        Dim objCommand As New SqlCommand
        Dim objTransaction As SqlTransaction

        Open()

        objCommand.Connection = CType(objDbConnection, SqlConnection)

        objTransaction = CType(objDbConnection.BeginTransaction, SqlTransaction)

        objCommand.Transaction = objTransaction

        Dim _singleSql As String = ""
        Dim _count As Integer = 0
        Try
            For Each _singleSql In SqlStrCollection

                objCommand.CommandText = _singleSql

                objCommand.ExecuteNonQuery()
                _count += 1

            Next

            objTransaction.Commit()

        Catch Ex As Exception

            objTransaction.Rollback()

            Throw (ex)

        Finally
            MyBase.Disconnect()
        End Try

        Return _count

    End Function

End Class
End Namespace
