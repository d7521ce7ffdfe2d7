' Copies values between the controls on an iPanel and a table reached through iXmlProvider. Each
' method gets the table name, from ModularService.GetTableName or as a direct argument. It fetches
' a DataTable from iXmlProvider to learn the columns and primary key, and matches controls to
' columns by ID equal to column name. It then calls one iXmlProvider record operation. Insert,
' both query methods and update mark the key controls read-only.
Imports System
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Collections.Specialized
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports System.Data.SqlClient
Imports System.ComponentModel

Namespace DataAccess
Public Class iXmlProcess

    ''' <summary>
    ''' FieldsValues has one slot per column, in column order, so slot c lines up with
    ''' dt.Columns(c). Auto-increment columns, expression columns and columns without a matching
    ''' control get Nothing. For example, columns Id (auto-increment), Name and Qty, with no Qty
    ''' control, give {Nothing, Name value, Nothing}.
    ''' </summary>
    Public Shared Function db_Insert(ByVal _Panel As iPanel, ByVal _DataSchema As String) As DataRow


        Dim tablename As String = ModularService.GetTableName(_DataSchema)

        Dim dt As DataTable = iXmlProvider.GetDataTable(tablename)
        Dim ColumnLong As Integer = dt.Columns.Count - 1
        Dim c As Integer = 0
        Dim FieldsValues(ColumnLong) As Object
        Dim ctrl As iWebControl

        For Each Col As DataColumn In dt.Columns
            If Col.AutoIncrement = False And Col.Expression = "" Then
                ctrl = _Panel.FindControl(Col.ColumnName)
                If Not ctrl Is Nothing Then
                    FieldsValues(c) = ctrl.iValue
                Else
                    FieldsValues(c) = Nothing
                End If
            Else
                FieldsValues(c) = Nothing
            End If
            c += 1
        Next
        Dim dr As DataRow = iXmlProvider.AddRecord(tablename, FieldsValues)

        Dim arr(ColumnLong) As System.Web.UI.Control
        Dim _PrimaryKey As DataColumn() = dt.PrimaryKey
        c = 0
        ' Key controls are locked only after AddRecord has returned a row.
        For Each aCol As DataColumn In dt.PrimaryKey
            SetReadOnly(_Panel.FindControl(aCol.ColumnName))
        Next

        Return dr
    End Function

    ''' <summary>
    ''' Key values are read from _KeyValues by column name, in primary-key order. A name missing
    ''' from the collection puts Nothing in that slot. Key controls are locked before the lookup, so
    ''' they stay locked even when no row is found.
    ''' </summary>
    Public Shared Function db_Query(ByVal _Panel As iPanel, ByVal _DataSchema As String, ByVal _KeyValues As NameValueCollection) As DataRow


        Dim tablename As String = ModularService.GetTableName(_DataSchema)
        Dim dt As DataTable = iXmlProvider.GetDataTable(tablename)
        Dim ColumnLong As Integer = dt.Columns.Count - 1
        Dim arr(ColumnLong) As System.Web.UI.Control


        Dim pgid As String = ""
        Dim ctrl As iWebControl

        Dim c As Integer = 0

        Dim _PrimaryKey As DataColumn() = dt.PrimaryKey
        Dim arrKeyValues(_PrimaryKey.Length - 1) As String
        For Each aCol As DataColumn In dt.PrimaryKey
            arrKeyValues(c) = _KeyValues(aCol.ColumnName)
            ctrl = _Panel.FindControl(aCol.ColumnName)
            SetReadOnly(ctrl)
            c += 1
        Next
        ctrl = _Panel.FindControl("pgid")
        If Not ctrl Is Nothing Then
            pgid = ctrl.iValue
        End If

        c = 0

        ' The key values are passed in the same order as dt.PrimaryKey.
        Dim dr As DataRow = iXmlProvider.SelectSingleRecord(tablename, arrKeyValues)

        If Not dr Is Nothing Then

            For Each dc As DataColumn In dt.Columns

                ctrl = _Panel.FindControl(dc.ColumnName)

                ' A database null leaves the control unchanged, so it keeps whatever value it
                ' already had.
                If Not ctrl Is Nothing And Not IsDBNull(dr(dc.ColumnName)) Then
                    Try
                        ctrl.iValue = dr(dc.ColumnName)

                    Catch ex As Exception
                        ' The column name is added to the message after an HTML line break, for
                        ' display on the page.
                        Throw New Exception(ex.Message + "<br />" + "Column Name:" + dc.ColumnName)
                    End Try
                End If
                c += 1
            Next

        Else
            Throw New Exception("Can't find the record accourding to the key provided!")

        End If
        dt.Dispose()
        Return dr
    End Function

    ''' <summary>
    ''' Works like db_Query, but takes the table name directly instead of resolving a schema, and
    ''' passes Programid to SelectSingleRecordRunTime.
    ''' </summary>
    Public Shared Function db_Query_RunTime(ByVal _Panel As iPanel, ByVal Programid As String, ByVal TableName As String, ByVal KeyAndValues As NameValueCollection) As DataRow

        Dim dt As DataTable = iXmlProvider.GetDataTable(TableName)


        Dim c As Integer = 0
        Dim ctrl As iWebControl

        Dim _PrimaryKey As DataColumn() = dt.PrimaryKey
        Dim arrKeyValues(_PrimaryKey.Length - 1) As String
        For Each aCol As DataColumn In _PrimaryKey
            arrKeyValues(c) = KeyAndValues(aCol.ColumnName)

            ctrl = _Panel.FindControl(aCol.ColumnName)
            SetReadOnly(ctrl)
            c += 1
        Next


        c = 0

        Dim dr As DataRow = iXmlProvider.SelectSingleRecordRunTime(TableName, Programid, arrKeyValues)

        If Not dr Is Nothing Then

            For Each dc As DataColumn In dt.Columns

                ctrl = _Panel.FindControl(dc.ColumnName)

                If Not ctrl Is Nothing And Not IsDBNull(dr(dc.ColumnName)) Then
                    Try
                        ctrl.iValue = dr(dc.ColumnName)

                    Catch ex As Exception
                        Throw New Exception(ex.Message + "<br />" + "Column Name:" + dc.ColumnName)
                    End Try
                End If
                c += 1
            Next

        Else
            Throw New Exception("Can't find the record accourding to the key provided!")

        End If
        dt.Dispose()
        Return dr
    End Function


    ''' <summary>
    ''' Builds one value per column, in column order, the same way db_Insert does.
    ''' </summary>
    Public Shared Function db_Update(ByVal _Panel As iPanel, ByVal _DataSchema As String) As DataRow

        Dim tablename As String = ModularService.GetTableName(_DataSchema)
        Dim dt As DataTable = iXmlProvider.GetDataTable(tablename)
        Dim ColumnLong As Integer = dt.Columns.Count - 1
        Dim c As Integer = 0
        Dim FieldsValues(ColumnLong) As Object
        Dim IsKey As Boolean = False

        For Each Col As DataColumn In dt.Columns
            IsKey = False
            For Each keycol As DataColumn In dt.PrimaryKey
                If keycol.ColumnName = Col.ColumnName Then
                    IsKey = True
                    Exit For

                End If
            Next
            ' A column is skipped only when it is both AutoIncrement and ReadOnly and is not part
            ' of the key. Key columns are always read, so an identity key still identifies the
            ' row. For example, Id (auto-increment, read-only, key) is taken, while RowNo
            ' (auto-increment, read-only, non-key) gets Nothing.
            If Not (Col.AutoIncrement = True And Col.ReadOnly = True) Or IsKey Then
                Dim ctrl As iWebControl = _Panel.FindControl(Col.ColumnName)
                If Not ctrl Is Nothing Then
                    FieldsValues(c) = ctrl.iValue
                Else
                    FieldsValues(c) = Nothing
                End If
            Else
                FieldsValues(c) = Nothing
            End If
            c += 1
        Next

        Dim dr As DataRow = iXmlProvider.UpdateRecord(tablename, FieldsValues)

        Dim _PrimaryKey As DataColumn() = dt.PrimaryKey
        Dim arr(_PrimaryKey.Length - 1) As System.Web.UI.Control
        c = 0
        For Each aCol As DataColumn In _PrimaryKey
            SetReadOnly(_Panel.FindControl(aCol.ColumnName))
        Next

        Return dr

    End Function

    ''' <summary>
    ''' Every key column needs a matching control. One missing control throws, naming the column,
    ''' before DeleteRecord runs, so nothing is deleted.
    ''' </summary>
    Public Shared Sub db_Delete(ByVal _Panel As iPanel, ByVal DataSchema As String)

        Dim tablename As String = ModularService.GetTableName(DataSchema)
        Dim dt As DataTable = iXmlProvider.GetDataTable(tablename)
        Dim _PrimaryKey As DataColumn() = dt.PrimaryKey
        Dim strPKValues(_PrimaryKey.Length - 1) As String
        Dim c As Integer = 0
        For Each col As DataColumn In _PrimaryKey
            Dim ctrl As iWebControl = _Panel.FindControl(col.ColumnName)
            If Not ctrl Is Nothing Then
                strPKValues(c) = ctrl.iValue
            Else
                Throw New Exception("Can't find the key " + col.ColumnName + " in the panel!")
            End If
            c += 1
        Next

        iXmlProvider.DeleteRecord(tablename, strPKValues)

    End Sub

    ''' <summary>
    ''' FindControl returns Nothing when no control has the column's ID, so this helper ignores
    ''' Nothing.
    ''' </summary>
    Private Shared Sub SetReadOnly(ByVal ctrl As iWebControl)
        If Not ctrl Is Nothing Then
            ctrl.ReadOnly = True
        End If
    End Sub

End Class
End Namespace
