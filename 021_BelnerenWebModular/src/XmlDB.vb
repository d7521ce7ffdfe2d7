' Copies values between a panel's input controls and a table from iXdb, pairing each control with
' the column of the same name. The table name comes from ModularService.GetTableName applied to
' the schema argument. Insert and update build one value per column, in column order, and hand the
' array to iXdb. Query finds a row by primary-key values and fills the controls from it. Delete
' collects key values from the panel. After insert, query and update, the panel's key controls are
' made read-only through SetReadOnly.
Imports System
Imports System.Data
Imports System.Data.OracleClient
Imports Belneren.Web
Imports Belneren.Web.Data
Imports Belneren.Web.UI.WebControls

Public Class XmlDB
    Public Function db_Insert(ByVal FieldValues As System.Collections.Specialized.NameValueCollection, ByVal _PgID As String) As String
        Dim stmt As String = ""
        Return stmt
    End Function
    Public Function db_Update(ByVal FieldValues As System.Collections.Specialized.NameValueCollection, ByVal _PgID As String) As String
        Dim stmt As String = ""
        Return stmt
    End Function

    Public Sub db_Delete(ByVal SqlString As String)
    End Sub

#Region "Functions for Insert, Update, Query and Delete"
    ''' <summary>
    ''' Slot i of FieldValues holds the iValue of the control named like column i. It holds Nothing
    ''' when that column is auto-increment, is computed (non-empty Expression) or has no matching
    ''' control. Example: columns (ID auto-increment, Name, Qty) with controls Name and Qty give
    ''' {Nothing, Name.iValue, Qty.iValue}. The row returned by iXdb.AddRecord is passed back to the
    ''' caller.
    ''' </summary>
    Public Function db_Insert(ByVal _Panel As iPanel, ByVal _DataSchema As String) As DataRow
        Dim ctrl As iWebControl
        Dim ResultRecord As DataRow
        Dim tableName As String = ModularService.GetTableName(_DataSchema)
        Dim dbTable As DataTable
        Dim dbCol As DataColumn
        Dim dbIdx As Integer
        Dim dbLastIdx As Integer
        Dim dbkeys() As DataColumn
        Dim ctrlKeys() As System.Web.UI.Control
        dbTable = iXdb.GetDataTable(tableName)
        dbLastIdx = dbTable.Columns.Count - 1
        dbIdx = 0
        ' In VB the bound is the last index, so the array has exactly one slot per column.
        Dim FieldValues(dbLastIdx) As Object
        For Each dbCol In dbTable.Columns
            If (dbCol.AutoIncrement = False) And dbCol.Expression = "" Then
                ctrl = _Panel.FindControl(dbCol.ColumnName)
                If Not ctrl Is Nothing Then
                    FieldValues(dbIdx) = ctrl.iValue
                Else
                    FieldValues(dbIdx) = Nothing
                End If
            Else
                FieldValues(dbIdx) = Nothing
            End If
            ' dbIdx advances once per column on every branch, so each slot stays aligned with its
            ' column's position in Columns.
            dbIdx = dbIdx + 1
        Next
        ResultRecord = iXdb.AddRecord(tableName, FieldValues)
        ReDim ctrlKeys(dbLastIdx)
        dbkeys = dbTable.PrimaryKey
        dbIdx = 0
        Dim key As DataColumn
        ' Runs after the record is added. Key columns with no control on the panel are skipped,
        ' because SetReadOnly ignores Nothing.
        For Each key In dbTable.PrimaryKey
            SetReadOnly(_Panel.FindControl(key.ColumnName))
        Next
        Return ResultRecord
    End Function

    ''' <summary>
    ''' Key values are read from _KeyValues by primary-key column name, in PrimaryKey order, and the
    ''' key controls are locked. The row from SelectSingleRecord is then copied as strings into each
    ''' control whose name matches a column. Throws if no row matches.
    ''' </summary>
    Public Function db_Query(ByVal _Panel As iPanel, ByVal _DataSchema As String, ByVal _KeyValues As System.Collections.Specialized.NameValueCollection) As DataRow
        Dim ctrl As iWebControl
        Dim ResultRecord As DataRow
        Dim tableName As String = ModularService.GetTableName(_DataSchema)
        Dim dbTable As DataTable
        Dim dbCol As DataColumn
        Dim dbIdx As Integer
        Dim dbLastIdx As Integer
        Dim dbkeys() As DataColumn
        Dim ctrlKeys() As System.Web.UI.Control
        dbTable = iXdb.GetDataTable(tableName)
        dbLastIdx = dbTable.Columns.Count - 1
        ReDim ctrlKeys(dbLastIdx)
        dbIdx = 0
        dbkeys = dbTable.PrimaryKey
        ' One slot per key column. A key name missing from _KeyValues leaves Nothing in its slot,
        ' since the NameValueCollection indexer returns Nothing for an absent name.
        Dim KeyValues(dbkeys.Length - 1) As String
        Dim key As DataColumn
        For Each key In dbTable.PrimaryKey
            KeyValues(dbIdx) = _KeyValues(key.ColumnName)
            ctrl = _Panel.FindControl(key.ColumnName)
            SetReadOnly(ctrl)
            dbIdx = dbIdx + 1
        Next
        dbIdx = 0
        ResultRecord = iXdb.SelectSingleRecord(tableName, KeyValues)
        If Not ResultRecord Is Nothing Then
            For Each dbCol In dbTable.Columns
                ctrl = _Panel.FindControl(dbCol.ColumnName)
                ' DBNull columns are skipped, so their controls keep whatever value they already
                ' showed.
                If Not ctrl Is Nothing And Not IsDBNull(ResultRecord(dbCol.ColumnName)) Then
                    Try
                        ctrl.iValue = CStr(ResultRecord(dbCol.ColumnName))
                    Catch ex As Exception
                        ' The message is rethrown with an HTML line break and the column name
                        ' appended, so the caller can see which column failed to convert or
                        ' assign.
                        Throw New Exception(ex.Message & "<br>Column Name:" & dbCol.ColumnName)
                    End Try
                End If
                dbIdx = dbIdx + 1
            Next
        Else
            Throw New Exception("Can't find the record accourding to the key provided!")
        End If
        dbTable.Dispose()
        Return ResultRecord
    End Function

    ''' <summary>
    ''' Works like insert, but with a narrower skip rule. A column is left Nothing only when it is
    ''' both AutoIncrement and ReadOnly. Computed columns, and auto-increment columns that are not
    ''' read-only, are still read from their controls.
    ''' </summary>
    Public Function db_Update(ByVal _Panel As iPanel, ByVal _DataSchema As String) As DataRow
        Dim ctrl As iWebControl
        Dim ResultRecord As DataRow
        Dim tableName As String = ModularService.GetTableName(_DataSchema)
        Dim dbTable As DataTable
        Dim dbCol As DataColumn
        Dim dbIdx As Integer
        Dim dbLastIdx As Integer
        Dim dbkeys() As DataColumn
        Dim ctrlKeys() As System.Web.UI.Control
        dbTable = iXdb.GetDataTable(tableName)
        dbLastIdx = dbTable.Columns.Count - 1
        dbIdx = 0
        Dim FieldValues(dbLastIdx) As Object
        For Each dbCol In dbTable.Columns
            If Not (dbCol.AutoIncrement And dbCol.ReadOnly) Then
                ctrl = _Panel.FindControl(dbCol.ColumnName)
                If Not ctrl Is Nothing Then
                    FieldValues(dbIdx) = ctrl.iValue
                Else
                    FieldValues(dbIdx) = Nothing
                End If
            Else
                FieldValues(dbIdx) = Nothing
            End If
            dbIdx = dbIdx + 1
        Next
        ResultRecord = iXdb.UpdateRecord(tableName, FieldValues)
        dbkeys = dbTable.PrimaryKey
        ReDim ctrlKeys(dbkeys.Length - 1)
        dbIdx = 0
        Dim key As DataColumn
        For Each key In dbkeys
            SetReadOnly(_Panel.FindControl(key.ColumnName))
        Next
        Return ResultRecord
    End Function

    ''' <summary>
    ''' Collects each key control's iValue in PrimaryKey order. If a key control is missing, it
    ''' throws, naming that column, before DeleteRecord is called, so a partial key is never passed
    ''' on.
    ''' </summary>
    Public Sub db_Delete(ByVal _Panel As iPanel, ByVal DataSchema As String)
        Dim ctrl As iWebControl
        Dim tableName As String = ModularService.GetTableName(DataSchema)
        Dim dbTable As DataTable
        Dim dbIdx As Integer
        Dim dbkeys() As DataColumn
        Dim ctrlKeys() As String
        dbTable = iXdb.GetDataTable(tableName)
        dbkeys = dbTable.PrimaryKey
        ReDim ctrlKeys(dbkeys.Length - 1)
        dbIdx = 0
        Dim key As DataColumn
        For Each key In dbkeys
            ctrl = _Panel.FindControl(key.ColumnName)
            If Not ctrl Is Nothing Then
                ctrlKeys(dbIdx) = ctrl.iValue
            Else
                Throw New Exception("Can't find the key " & key.ColumnName & " in the panel!")
            End If
            dbIdx = dbIdx + 1
        Next
        iXdb.DeleteRecord(tableName, ctrlKeys)
    End Sub

    ''' <summary>
    ''' Accepts Nothing, so callers can pass FindControl results without checking them first.
    ''' </summary>
    Private Sub SetReadOnly(ByVal ctrl As iWebControl)
        If Not ctrl Is Nothing Then ctrl.ReadOnly = True
    End Sub
#End Region
End Class
