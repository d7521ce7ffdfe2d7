Imports System.Collections.Specialized
Imports Belneren.Web.UI.WebControls

Namespace DataAccess
    ''' <summary>
    ''' Base of the processes that DbSelector.GetDbProcess returns: record insert, update, query and
    ''' delete from a form (Table or iPanel) or from name/value pairs, driven by the table schema.
    ''' </summary>
    Public MustInherit Class BaseDataProcess

        Public MustOverride Function db_Insert(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String) As String
        Public MustOverride Sub db_Update(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String)
        Public MustOverride Sub db_Delete(ByVal FieldValues As NameValueCollection, ByVal _GID As String)

        Public MustOverride Function db_Insert(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection
        Public MustOverride Function db_Update(ByVal FieldValues As iPanel, ByVal _GID As String) As NameValueCollection
        Public MustOverride Function db_Query(ByVal FieldValues As iPanel, ByVal _GID As String, ByVal _KeyValues As NameValueCollection) As NameValueCollection()
        Public MustOverride Sub db_Delete(ByVal FieldValues As iPanel, ByVal _GID As String)

        Public MustOverride Function NV_Insert(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Insert(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Update(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Update(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, ByVal WhereKeysAndValues As NameValueCollection, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Update(ByVal FieldsAndValues As NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Delete(ByVal WhereKeysAndValues As NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean
        Public MustOverride Function NV_Delete(ByVal WhereKeysAndValues As NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As IDbCommand = Nothing) As Boolean

        Public MustOverride Function DB_SaveDataTable(ByVal FieldValues As DataTable, Optional ByVal _TableName As String = "") As String
        Public MustOverride Function DB_SaveDataTable(ByVal FieldValues As DataTable, ByVal dbCommand As IDbCommand, Optional ByVal _TableName As String = "") As String

        ''' <summary>
        ''' The before/after insert, update and delete hooks (bi, ai, bu, au, bd, ad) of a gid, run on
        ''' the caller's command.
        ''' </summary>
        Protected Sub DB_Behavior(ByVal dbCommand As IDbCommand, ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String, ByVal OperationType As String, Optional ByVal dtSchema As DataTable = Nothing)
        End Sub

        Protected Sub DB_Behavior(ByVal dbCommand As IDbCommand, ByVal FieldValues As NameValueCollection, ByVal _GID As String, ByVal OperationType As String, Optional ByVal dtSchema As DataTable = Nothing)
        End Sub

        Protected Sub DB_Behavior(ByVal dbCommand As IDbCommand, ByVal FieldValues As iPanel, ByVal _GID As String, ByVal OperationType As String, Optional ByVal dtSchema As DataTable = Nothing)
        End Sub

        ''' <summary>
        ''' Sets every control in keyHash read-only, then clears the table.
        ''' </summary>
        Protected Shared Sub SetReadOnly(ByRef keyHash As Hashtable)
            Dim myEnum As IDictionaryEnumerator = keyHash.GetEnumerator
            While (myEnum.MoveNext())
                Dim wc As iWebControl = myEnum.Entry.Value
                wc.ReadOnly = True
            End While
            keyHash.Clear()
        End Sub
    End Class
End Namespace
