' Declares the abstract data-access base iMdb and its Oracle implementation iOrdb over
' System.Data.OracleClient. The base owns one connection and the adapter created most recently. It
' also provides Open and Disconnect, which act only when the connection state differs, and
' disposes the connection. Each iOrdb query method builds a command or adapter on that shared
' connection and closes it in a Finally block. It also wraps OracleException in an Exception whose
' message is the SQL text. GetCommand, GetDataAdapter and GetDataReader instead return with the
' connection open.
Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Data.OracleClient


Namespace Data
Public Class iOrdb
    Inherits iMdb
    ''' <summary>
    ''' Counter shared by GetDataView and GetDataTable to name unnamed result tables Table1, Table2
    ''' and so on. It only grows for the life of the instance.
    ''' </summary>
    Private Index As Integer
    Public Sub New(ByVal Connectstring As String)
        ConnStr = New OracleConnection(Connectstring)
    End Sub

    Public Sub New()
        Dim strconnection As String
        ' Reads the connectstring application setting, whereas the other constructor takes the
        ' string directly.
        strconnection = System.Configuration.ConfigurationSettings.AppSettings("connectstring")
        ConnStr = New OracleConnection(strconnection)
    End Sub

    Public Overrides Function GetDataSet(ByVal SqlStr As String, ByVal TableName As String) As DataSet
        Dim ds As DataSet
        Try
            Dim CmdObj As New OracleDataAdapter(SqlStr, CType(ConnStr, OracleConnection))
            ' Kept in the base field so the parameterless GetDataAdapter can hand back the adapter
            ' used by the latest query.
            _DA = CmdObj
            ds = New DataSet
            ' Fill opens a closed connection itself and restores its state, so no Open call is
            ' needed; the Finally still closes a connection that was already open.
            CmdObj.Fill(ds, TableName)
            Return ds
        Catch e As OracleException
            ' Only OracleException is wrapped, with the SQL as message and the original as inner
            ' exception. Any other exception passes through unchanged after the Finally runs.
            Throw New Exception(SqlStr, e)
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetCommand() As IDbCommand
        Dim cmd As New OracleCommand()
        cmd.Connection = ConnStr
        ' The connection stays open for the caller to run the command, so calling Disconnect
        ' afterwards is the caller's job.
        Open()
        Return cmd
    End Function

    Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As IDbDataAdapter
        Dim da As New OracleDataAdapter(SqlStr, CType(ConnStr, OracleConnection))
        _DA = da
        Open()
        Return da
    End Function

    Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
        Dim SqlStr As String
        SqlStr = "select * from  " + TableName

        Dim DT As DataTable
        Try
            Dim CmdObj As New OracleDataAdapter(SqlStr, CType(ConnStr, OracleConnection))
            DT = New DataTable
            ' FillSchema loads only the column and key structure into DT, not rows, so the select
            ' over the whole table returns no data.
            CmdObj.FillSchema(DT, SchemaType.Mapped)
            Return DT
        Catch e As OracleException
            Throw New Exception(SqlStr, e)
        Finally
            Disconnect()
        End Try
    End Function
    Public Overrides Function GetConnection() As IDbConnection
        Return ConnStr
    End Function

    Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object
        Dim CmdObj As OracleCommand

        Try
            CmdObj = New OracleCommand(SqlStr, ConnStr)
            Open()
            Return CmdObj.ExecuteScalar()
        Catch ex As OracleException
            Throw New Exception(SqlStr, ex)
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetDataReader(ByVal SqlStr As String) As IDataReader
        Dim CmdObj As OracleCommand
        Try
            CmdObj = New OracleCommand(SqlStr, ConnStr)
            Open()
            ' No Finally here, because closing now would invalidate the returned reader.
            ' CloseConnection makes closing the reader close the shared connection instead.
            Return CmdObj.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As OracleException
            Disconnect()
            Throw New Exception(SqlStr, ex)
        End Try
    End Function

    Public Overrides Sub RunSqlTransaction(ByVal SqlStr As String)
        Dim MyCommand As New OracleCommand()
        Dim MyTrans As OracleTransaction

        MyCommand.Connection = ConnStr
        ' Opens directly rather than through Open, so the connection must be closed on entry; an
        ' already open connection makes this call throw.
        MyCommand.Connection.Open()
        MyTrans = ConnStr.BeginTransaction()
        MyCommand.Transaction = MyTrans
        Try
            MyCommand.CommandText = SqlStr
            MyCommand.ExecuteNonQuery()
            MyTrans.Commit()
        Catch e As Exception
            ' Any exception, not only OracleException, rolls back and is rethrown wrapped with the
            ' SQL text.
            MyTrans.Rollback()
            Throw New Exception(SqlStr, e)
        Finally
            Disconnect()
        End Try
    End Sub

    Public Overrides Function GetDataView(ByVal SqlStr As String) As DataView
        Dim DS As DataSet
        Try
            Dim CmdObj As New OracleDataAdapter(SqlStr, CType(ConnStr, OracleConnection))
            _DA = CmdObj
            Index += 1
            ' Example: the third unnamed request on this instance fills a fresh DataSet under the
            ' name Table3 and returns that table's default view.
            Dim TableName As String = "Table" & Index
            DS = New DataSet
            CmdObj.Fill(DS, TableName)
            Return DS.Tables(TableName).DefaultView
        Catch ex As OracleException
            Throw New Exception(SqlStr, ex)
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Function GetDataTable(ByVal SqlStr As String, Optional ByVal TableName As String = "") As DataTable
        Dim CmdObj As OracleDataAdapter
        Dim DS As New DataSet

        ' An empty TableName gets a generated name from Index, while a supplied name is used as
        ' given.
        If TableName = "" Then
            Index += 1
            TableName = "Table" & Index
        End If
        Try
            CmdObj = New OracleDataAdapter(SqlStr, CType(ConnStr, OracleConnection))
            _DA = CmdObj
            CmdObj.Fill(DS, TableName)
            Return DS.Tables(TableName)
        Catch e As OracleException
            Throw New Exception(SqlStr, e)
        Finally
            Disconnect()
        End Try
    End Function

    Public Overrides Sub ExecuteSQL(ByVal SqlStr As String)
        Dim CmdObj As OracleCommand
        Dim RecordsAffected As Integer

        CmdObj = New OracleCommand(SqlStr, ConnStr)
        Try
            Open()
            RecordsAffected = CmdObj.ExecuteNonQuery()
        Catch e As OracleException
            Throw New Exception(SqlStr, e)
        Finally
            Disconnect()
        End Try
    End Sub
    Public Overrides Function BackupDB(ByVal dbName As String, Optional ByVal backupPath As String = "") As String
        Dim Sql As String
        Sql = "BACKUP DATABASE " & dbName & " to  DISK ='" & backupPath & "\" & dbName & ".bak' with init"
        ExecuteSQL(Sql)
    End Function

End Class


''' <summary>
''' Base for provider-specific classes. Subclasses assign ConnStr in their constructors, and every
''' helper here assumes it is set.
''' </summary>
Public MustInherit Class iMdb
    Implements IDisposable

    Protected ConnStr As IDbConnection

    ''' <summary>
    ''' Holds whichever adapter a subclass created last. Each query replaces it without disposing
    ''' the previous one.
    ''' </summary>
    Protected _DA As IDataAdapter
    Private disposed As Boolean = False

    Public MustOverride Function GetDataSet(ByVal SqlStr As String, ByVal TableName As String) As DataSet
    Public MustOverride Function GetCommand() As IDbCommand
    Public MustOverride Function GetDataAdapter(ByVal SqlStr As String) As IDbDataAdapter
    Public MustOverride Function GetDataTableSchemaOnly(ByVal TableName As String) As DataTable
    Public MustOverride Function GetConnection() As IDbConnection
    Public MustOverride Function ExecuteScalar(ByVal SqlStr As String) As Object
    Public MustOverride Function GetDataReader(ByVal SqlStr As String) As IDataReader
    Public MustOverride Sub RunSqlTransaction(ByVal SqlStr As String)
    Public MustOverride Function GetDataView(ByVal SqlStr As String) As DataView

    Public MustOverride Function GetDataTable(ByVal SqlStr As String, Optional ByVal TableName As String = "") As DataTable

    Public MustOverride Sub ExecuteSQL(ByVal SqlStr As String)

    Public MustOverride Function BackupDB(ByVal dbName As String, Optional ByVal backupPath As String = "") As String

    ''' <summary>
    ''' Skipping an already open connection lets methods call this before each command without
    ''' tracking state.
    ''' </summary>
    Public Overridable Sub Open()
        If ConnStr.State <> ConnectionState.Open Then
            ConnStr.Open()
        End If
    End Sub

    ''' <summary>
    ''' Closes any state other than Closed, including Broken, so Finally blocks can call it after a
    ''' failure.
    ''' </summary>
    Public Overridable Sub Disconnect()
        If ConnStr.State <> ConnectionState.Closed Then
            ConnStr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the adapter from the most recent query method, or Nothing before any. Unlike the
    ''' abstract overload, it builds nothing new.
    ''' </summary>
    Public Function GetDataAdapter() As IDbDataAdapter
        Return _DA
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The connection is closed and disposed only for an explicit Dispose. The flag is set in every
    ''' case, so a second call does nothing.
    ''' </summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        If Me.disposed = False Then
            If disposing Then
                Disconnect()
                ConnStr.Dispose()
            End If
        End If
        Me.disposed = True
    End Sub
End Class
End Namespace
