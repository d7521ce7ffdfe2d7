Imports Belneren.Web.DataAccess
Imports System.Collections.Specialized

''' <summary>
''' ModularService.GetDbService的PostgreSQL(DatabaseType=pgsql)存檔類別:交給DbSelector.GetDbProcess()的iPgSqlProcess
''' </summary>
Public Class PgSqlDB
    Inherits ModularDB

    ''' <summary>
    ''' Each override calls DbSelector.GetDbProcess() on every call and passes its arguments through
    ''' unchanged. PgSqlDB keeps no state of its own. The Table and NameValueCollection overloads
    ''' take a gid; the iPanel overloads take a data schema string.
    ''' </summary>
    Overrides Function db_Insert(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String) As String
        Return DbSelector.GetDbProcess().db_Insert(FieldValues, _GID)
    End Function
    Overrides Sub db_Update(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String)
        DbSelector.GetDbProcess().db_Update(FieldValues, _GID)
    End Sub
    Overrides Sub db_Delete(ByVal FieldValues As NameValueCollection, ByVal _GID As String)
        DbSelector.GetDbProcess().db_Delete(FieldValues, _GID)
    End Sub
    ''' <summary>
    ''' Returns whatever collection the process object produces for the inserted record.
    ''' </summary>
    Overrides Function db_Insert(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _DataSchema As String) As NameValueCollection
        Return DbSelector.GetDbProcess().db_Insert(FieldValues, _DataSchema)
    End Function
    ''' <summary>
    ''' _KeyValues is passed along as given, and the array of result collections is returned without
    ''' change.
    ''' </summary>
    Overrides Function db_Query(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _DataSchema As String, ByVal _KeyValues As NameValueCollection) As NameValueCollection()
        Return DbSelector.GetDbProcess().db_Query(FieldValues, _DataSchema, _KeyValues)
    End Function
    Overrides Function db_Update(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _DataSchema As String) As NameValueCollection
        Return DbSelector.GetDbProcess().db_Update(FieldValues, _DataSchema)
    End Function
    Overrides Sub db_Delete(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, ByVal _DataSchema As String)
        DbSelector.GetDbProcess().db_Delete(FieldValues, _DataSchema)
    End Sub
End Class
