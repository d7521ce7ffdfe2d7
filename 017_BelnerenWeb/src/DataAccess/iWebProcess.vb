Imports Belneren.Web.DataAccess
Namespace DataAccess
''' <summary>
''' Placeholder process: every override has an empty body and does nothing with its arguments.
''' </summary>
Public Class iWebProcess
    Inherits BaseDataProcess


    ''' <summary>
    ''' The overload is chosen by the compile-time type of the first argument, so an iPanel call
    ''' lands here rather than in the NameValueCollection version below, and neither FieldValues nor
    ''' _DataSchema is read.
    ''' </summary>
    Public Overrides Sub db_Delete(ByVal FieldValues As UI.WebControls.iPanel, ByVal _DataSchema As String)


    End Sub

    ''' <summary>
    ''' Does nothing; no record is deleted.
    ''' </summary>
    Public Overrides Sub db_Delete(ByVal FieldValues As System.Collections.Specialized.NameValueCollection, ByVal _GID As String)

    End Sub

    ''' <summary>
    ''' With no Return, each Function here returns Nothing.
    ''' </summary>
    Public Overrides Function db_Insert(ByVal FieldValues As UI.WebControls.iPanel, ByVal _DataSchema As String) As System.Collections.Specialized.NameValueCollection
    End Function

    ''' <summary>
    ''' The String result is Nothing rather than an empty string, so code that uses the returned
    ''' value as an identifier gets a null reference.
    ''' </summary>
    Public Overrides Function db_Insert(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String) As String
    End Function

    ''' <summary>
    ''' The result is Nothing, not an empty array, so a For Each or a Length check on the returned
    ''' array throws NullReferenceException unless the caller first tests for Nothing.
    ''' </summary>
    Public Overrides Function db_Query(ByVal FieldValues As UI.WebControls.iPanel, ByVal _DataSchema As String, ByVal _KeyValues As System.Collections.Specialized.NameValueCollection) As System.Collections.Specialized.NameValueCollection()


    End Function

    ''' <summary>
    ''' Returns Nothing, so callers get no table name or result text.
    ''' </summary>
    Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, Optional ByVal _TableName As String = "") As String

    End Function

    ''' <summary>
    ''' The supplied dbCommand is never executed, changed or disposed here, so its connection and
    ''' any transaction stay exactly as the caller left them.
    ''' </summary>
    Public Overrides Function DB_SaveDataTable(ByVal FieldValues As System.Data.DataTable, ByVal dbCommand As System.Data.IDbCommand, Optional ByVal _TableName As String = "") As String

    End Function

    ''' <summary>
    ''' The result is Nothing for any panel or schema, so a caller that reads keys from the returned
    ''' collection must guard against a null reference.
    ''' </summary>
    Public Overrides Function db_Update(ByVal FieldValues As UI.WebControls.iPanel, ByVal _DataSchema As String) As System.Collections.Specialized.NameValueCollection

    End Function

    ''' <summary>
    ''' No row is changed, and the Table argument is left unread whatever it contains.
    ''' </summary>
    Public Overrides Sub db_Update(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String)

    End Sub

    ''' <summary>
    ''' The NV_ Functions return Boolean and, having no body, always return False. Callers cannot
    ''' tell this from a failed operation.
    ''' </summary>
    Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

    End Function

    ''' <summary>
    ''' The dbCommand argument is never run, so nothing is written even when a caller passes a
    ''' command it has prepared.
    ''' </summary>
    Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

    End Function

    ''' <summary>
    ''' The result is False whatever WhereKeysAndValues holds, whether it is empty, Nothing or full.
    ''' </summary>
    Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

    End Function

    ''' <summary>
    ''' This overload takes no where-collection, and it returns False just as the one above does.
    ''' </summary>
    Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

    End Function

    ''' <summary>
    ''' _GID is ignored, so the result does not depend on which key is passed.
    ''' </summary>
    Public Overrides Function NV_Delete(ByVal WhereKeysAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

    End Function

    ''' <summary>
    ''' _GID is ignored here as well, and no row is added.
    ''' </summary>
    Public Overrides Function NV_Insert(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

    End Function

    ''' <summary>
    ''' _GID is ignored here too, and the result is False for every input.
    ''' </summary>
    Public Overrides Function NV_Update(ByVal FieldsAndValues As System.Collections.Specialized.NameValueCollection, ByVal TableName As String, ByVal _GID As String, Optional ByVal dbCommand As System.Data.IDbCommand = Nothing) As Boolean

    End Function
End Class
End Namespace
