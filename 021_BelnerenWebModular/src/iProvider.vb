Imports System.Collections.Specialized
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls

''' <summary>
''' 各資料庫產生Grid SQL的基底(iSqlHdb、iPgSqlHdb、iOracleHdb、iMySqlHdb),由iSelector.GetDbClass依DatabaseType選出。
''' Hdb.GenerateGridSQL把Gid、Grid、GridView、QueryWindowType、RequestValue、DataPanel、FormTable交給它;
''' Pgid與FormType由Gid取得。
''' </summary>
Public MustInherit Class iProvider

    Private _Gid As String
    Public Overridable Property Gid() As String
        Get
            Return _Gid
        End Get
        Set(ByVal value As String)
            ' Changing Gid clears the cached Pgid and FormType so both are looked up again for the
            ' new Gid; setting the same Gid keeps them.
            If value <> _Gid Then
                _Pgid = ""
                _FormType = ""
            End If
            _Gid = value
        End Set
    End Property

    Private _Pgid As String
    Public ReadOnly Property Pgid() As String
        Get
            ' Looked up from Gid on first read and kept until Gid changes.
            If _Pgid = "" Then _Pgid = ModularService.GetPgid(Gid)
            Return _Pgid
        End Get
    End Property

    Private _FormType As String
    Public ReadOnly Property FormType() As String
        Get
            If _FormType = "" Then _FormType = ModularService.GetFormType(Gid)
            Return _FormType
        End Get
    End Property

    ''' <summary>
    ''' Set by the caller before GenerateGridSQL and copied into the Hdb that AsHdb builds.
    ''' </summary>
    Public Grid As iDataGrid
    Public GridView As GridView
    Public QueryWindowType As String
    Public RequestValue As NameValueCollection
    Public DataPanel As Panel
    Public FormTable As Table

    ''' <summary>
    ''' 與Hdb同一規則,經由同Gid的Hdb取得
    ''' </summary>
    Protected Function GetGridDisabledSQL(ByVal MainTable As String) As String
        Return AsHdb().GetGridDisabledSQL(MainTable)
    End Function

    Protected Function GetRealSQL(ByVal SqlString As String, ByVal NewLoad As Boolean, ByVal Table As Table, ByVal FieldsAndValue As NameValueCollection) As String
        Return AsHdb().GetRealSQL(SqlString, NewLoad, Table, FieldsAndValue)
    End Function

    ''' <summary>
    ''' A fresh Hdb per call with this provider's Gid, form type, input table, request values and
    ''' query window type, so SQL built here sees the same input as Hdb.
    ''' </summary>
    Private Function AsHdb() As Hdb
        Dim h As New Hdb
        h.Gid = Gid
        h.FormType = FormType
        h.FormTable = FormTable
        h.RequestValue = RequestValue
        h.QueryWindowType = QueryWindowType
        Return h
    End Function

    ''' <summary>
    ''' Implemented by each subclass that iSelector.GetDbClass can return.
    ''' </summary>
    Public MustOverride Function GenerateGridSQL(ByVal _Gid As String) As String
    Public MustOverride Function GenerateQueryGridSQL(ByVal _Gid As String) As String
    Public MustOverride Function GetTreeViewSql(Optional ByVal WhereString As String = "") As String
    Public MustOverride Function SendMessage(ByVal ExecSqlstring As String) As String
    Public MustOverride Function CheckIsFinished(ByVal BatchID As String) As Boolean

End Class
