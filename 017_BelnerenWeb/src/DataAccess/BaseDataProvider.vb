Imports System.Data

Namespace DataAccess
    ''' <summary>
    ''' Base of the providers that DbSelector.GetDbClass returns (SQL Server, Oracle, MySQL, OleDb,
    ''' PostgreSQL, Web). Each provider keeps one connection, one shared command and one adapter.
    ''' </summary>
    Public MustInherit Class BaseDataProvider
        Implements IDisposable

        Protected objDbConnection As IDbConnection
        Protected objDbCommand As IDbCommand
        Protected objDataAdapter As IDbDataAdapter

        ''' <summary>
        ''' The connect string of a provider made without one: the logged-in user's store database,
        ''' else the ConnectString of web.config.
        ''' </summary>
        Public ReadOnly Property ConnectString() As String
            Get
                Dim context As System.Web.HttpContext = System.Web.HttpContext.Current
                If Not context Is Nothing AndAlso Not context.User Is Nothing AndAlso context.User.Identity.IsAuthenticated _
                    AndAlso Not iUserInfo.IsRedirecToLogin Then
                    Return iUserInfo.ConnectString
                End If
                Return iUserInfo.DefaultConnectString
            End Get
        End Property

        Public MustOverride Function GetConnection() As IDbConnection
        Public MustOverride Function GetCommand() As IDbCommand
        Public MustOverride Function GetCommand(ByVal SqlStr As String) As IDbCommand
        Public MustOverride Function GetParameter() As IDataParameter
        Public MustOverride Function GetDataAdapter(ByVal SqlStr As String) As IDbDataAdapter
        Public MustOverride Function GetDataAdapter(ByVal objCommand As IDbCommand) As IDbDataAdapter
        Public MustOverride Function GetDataSet(ByVal SqlStr As String) As DataSet
        Public MustOverride Function GetDataSet() As DataSet
        Public MustOverride Function GetDataTable(ByVal SqlStr As String) As DataTable
        Public MustOverride Function GetDataTable() As DataTable
        Public MustOverride Function GetDataView(ByVal SqlStr As String) As DataView
        Public MustOverride Function GetDataView() As DataView
        Public MustOverride Function GetDataReader(ByVal SqlStr As String) As IDataReader
        Public MustOverride Function ExecuteScalar(ByVal SqlStr As String) As Object
        Public MustOverride Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
        Public MustOverride Function ExecuteSQL(ByVal SqlStr As String) As Integer
        Public MustOverride Function RunSqlTransaction(ByVal SqlStr As String) As Integer
        Public MustOverride Function RunSqlTransaction(ByVal SqlStrCollection As ArrayList) As Integer

        ''' <summary>
        ''' Opens the connection unless it is open already.
        ''' </summary>
        Public Overridable Sub Open()
            If objDbConnection.State <> ConnectionState.Open Then objDbConnection.Open()
        End Sub

        ''' <summary>
        ''' Closes the connection unless it is closed already.
        ''' </summary>
        Public Overridable Sub Disconnect()
            If Not objDbConnection Is Nothing AndAlso objDbConnection.State <> ConnectionState.Closed Then objDbConnection.Close()
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Disconnect()
            If Not objDbCommand Is Nothing Then objDbCommand.Dispose()
            If Not objDbConnection Is Nothing Then objDbConnection.Dispose()
        End Sub
    End Class
End Namespace
