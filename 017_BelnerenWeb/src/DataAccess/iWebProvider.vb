' Provides a BaseDataProvider whose members do no data access. Both constructors ignore their
' arguments, and each override either returns Nothing explicitly or has an empty body. An empty
' body makes the method return its type's default value: Nothing for objects and 0 for Integer.
' Callers must be ready to receive Nothing for every command, connection, adapter, reader, table,
' set, view and parameter. They must also expect 0 from ExecuteSQL and from both RunSqlTransaction
' overloads.
Imports System.Data
Imports System.Collections
Imports Belneren.Web.DataAccess

Namespace DataAccess
Public Class iWebProvider
    Inherits BaseDataProvider


    Public Sub New()

    End Sub


    ''' <summary>
    ''' The connection string is discarded, so GetConnection still returns Nothing.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)

    End Sub


    ''' <summary>
    ''' The empty body returns Nothing.
    ''' </summary>
    Public Overrides Function ExecuteScalar(ByVal SqlStr As String) As Object
    End Function

    Public Overrides Function ExecuteSQL(ByVal SqlStr As String) As Integer
    End Function

    Public Overrides Function GetCommand() As System.Data.IDbCommand
        Return Nothing
    End Function

    Public Overrides Function GetCommand(ByVal SqlStr As String) As System.Data.IDbCommand
        Return Nothing
    End Function

    Public Overrides Function GetConnection() As System.Data.IDbConnection
        Return Nothing
    End Function

    Public Overrides Function GetDataAdapter(ByVal SqlStr As String) As System.Data.IDbDataAdapter
        Return Nothing
    End Function

    Public Overrides Function GetDataAdapter(ByVal objCommand As System.Data.IDbCommand) As System.Data.IDbDataAdapter
        Return Nothing
    End Function

    Public Overrides Function GetDataReader(ByVal SqlStr As String) As System.Data.IDataReader
        Return Nothing
    End Function

    Public Overrides Function GetDataSet() As System.Data.DataSet

    End Function

    Public Overrides Function GetDataSet(ByVal SqlStr As String) As System.Data.DataSet

    End Function

    Public Overrides Function GetDataTable() As System.Data.DataTable

    End Function

    Public Overrides Function GetDataTable(ByVal SqlStr As String) As System.Data.DataTable

    End Function
    Public Overrides Function GetDataTableSchemaOnly(ByVal TableName As String) As System.Data.DataTable
    End Function
    Public Overrides Function GetDataView() As System.Data.DataView

    End Function
    Public Overrides Function GetDataView(ByVal SqlStr As String) As System.Data.DataView

    End Function
    Public Overrides Function GetParameter() As System.Data.IDataParameter
        Return Nothing
    End Function

    ''' <summary>
    ''' The empty body returns 0, which a caller cannot tell apart from a statement that changed no
    ''' rows.
    ''' </summary>
    Public Overrides Function RunSqlTransaction(ByVal SqlStr As String) As Integer

    End Function

    Public Overrides Function RunSqlTransaction(ByVal SqlStrCollection As System.Collections.ArrayList) As Integer

    End Function

End Class
End Namespace
