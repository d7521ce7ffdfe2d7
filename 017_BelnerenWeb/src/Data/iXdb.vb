' Holds one process-wide DataSet built from an XSD schema and per-table XML files, and writes
' changed tables back to those files on a timer. The shared constructor reads the schema, loads
' five tables and starts the timer. The select, view, add, update and delete methods call
' LoadDataTable first, which loads a table's file on first request and uses _DataTableMap to
' remember what is loaded. The add, update and delete methods lock the DataTable while changing
' rows, and SaveDataSet holds that same lock while copying and accepting a table. Errors reading
' table files or saving are appended to xmldata/error.txt.
Imports System.IO
Imports System.Configuration.ConfigurationSettings

Namespace Data
Public Class iXdb

#Region "Private Members"
    ''' <summary>
    ''' The single DataSet that every caller shares. Methods hand out it and its tables live, not as
    ''' copies.
    ''' </summary>
    Private Shared _ModularDataSet As New DataSet
    ''' <summary>
    ''' Records each table loaded from a file, with its path. TableName is the primary key, so
    ''' registering the same name twice raises ConstraintException.
    ''' </summary>
    Private Shared _DataTableMap As New DataTable
    Private Shared _ServiceTimer As New System.Timers.Timer
    Private Shared _SavePath As String
    Shared Sub New()
        Dim dccol As DataColumn
        dccol = _DataTableMap.Columns.Add("TableName", System.Type.GetType("System.String"))
        _DataTableMap.PrimaryKey = New DataColumn() {dccol}
        _DataTableMap.Columns.Add("FilePath", System.Type.GetType("System.String"))
        ' The schema must be read first. The name-based AddDataTable refuses any table the set
        ' doesn't already hold, and only the XSD creates these tables.
        ReadXmlSchema(SavePath & "xmldata/oismodular.xsd")
        ' With constraints enforced, a merge that breaks a key or unique rule raises
        ' ConstraintException.
        _ModularDataSet.EnforceConstraints = True

        AddDataTable("approcess", SavePath & "xmldata/approcess.xml")
        AddDataTable("apmodel", SavePath & "xmldata/apmodel.xml")
        AddDataTable("apmodelg", SavePath & "xmldata/apmodelg.xml")
        AddDataTable("apfield", SavePath & "xmldata/apfield.xml")
        AddDataTable("approduct", SavePath & "xmldata/approduct.xml")

        ' AutoSaveInterval is in minutes: a setting of 5 gives 60000 × 5 = 300000 ms.
        ' System.Timers.Timer raises Elapsed on a thread-pool thread, so SaveDataSet runs
        ' alongside the other calls.
        _ServiceTimer.Interval = 60000 * CType(AppSettings("AutoSaveInterval"), Double)
        _ServiceTimer.Enabled = True
        AddHandler _ServiceTimer.Elapsed, AddressOf SaveDataSet
    End Sub
#End Region


#Region "Public Interface"

    Public Shared Function MergeDataSet(ByVal ds As DataSet) As DataSet
        _ModularDataSet.Merge(ds)
        Return _ModularDataSet
    End Function

    ''' <summary>
    ''' The table object itself joins the set, and a DataTable already owned by another DataSet
    ''' makes Tables.Add throw. Nothing is recorded in _DataTableMap.
    ''' </summary>
    Public Shared Sub AddDataTable(ByVal table As DataTable)
        If Not _ModularDataSet.Tables.Contains(table.TableName) Then
            _ModularDataSet.Tables.Add(table)
        Else
            Throw New Exception("The DataSet has the same TableName.Please first Change this DataTable's tablename and then add it into DataSet.")
        End If
    End Sub

    ''' <summary>
    ''' The rows are merged and then accepted, so they count as unchanged. The timer won't write
    ''' them back until they are edited.
    ''' </summary>
    Public Shared Sub AddDataTable(ByVal table As DataTable, ByVal FilePath As String)
        Dim TableName As String = table.TableName
        If _ModularDataSet.Tables.Contains(TableName) Then
            _ModularDataSet.Merge(table)
            _ModularDataSet.Tables(TableName).AcceptChanges()
            Dim row As DataRow = _DataTableMap.NewRow
            row.Item(0) = table.TableName
            row.Item(1) = FilePath
            _DataTableMap.Rows.Add(row)
        Else

            Throw New Exception("The DataSet hasn't the schema of " & TableName & " datatable.Please first read this DataTable's schema and then add it into DataSet.")
        End If
    End Sub

    Public Shared Function AddDataTable(ByVal TableName As String, ByVal FilePath As String) As DataTable
        If _ModularDataSet.Tables.Contains(TableName) Then
            Dim ds As New DataSet
            Dim row As DataRow
            Try
                ' The whole file is read into a throwaway set, but only the table with the
                ' matching name is merged in.
                ds.ReadXml(FilePath)
                _ModularDataSet.Merge(ds.Tables(TableName))
                _ModularDataSet.Tables(TableName).AcceptChanges()
                row = _DataTableMap.NewRow
                row.Item(0) = TableName
                row.Item(1) = FilePath
                _DataTableMap.Rows.Add(row)
            Catch ex As ConstraintException
                LogErr("An error occurred when adding " & TableName & " Table." & vbCrLf & ex.Message)
            Catch ex As Exception
                LogErr("An error occurred when adding " & TableName & " DataTable." & vbCrLf & ex.Message)
            Finally
                row = Nothing
                ds.Dispose()
            End Try
            Return _ModularDataSet.Tables(TableName)
        Else
            Throw New Exception("The DataSet hasn't the schema of datatable named " & TableName & ".Please first read this DataTable's schema and then add it into DataSet.")
        End If
    End Function

    Public Shared Sub MergeDataTable(ByVal table As DataTable)
        _ModularDataSet.Merge(table)
    End Sub

    ''' <summary>
    ''' Removing a name the set doesn't hold makes Tables.Remove throw. After a drop, LoadDataTable
    ''' can't bring the table back, because AddDataTable needs the table to be in the set already.
    ''' </summary>
    Public Shared Sub DropTable(ByVal TableName As String)
        Dim DataRow As DataRow = _DataTableMap.Rows.Find(TableName)
        If Not IsNothing(DataRow) Then
            SyncLock (_DataTableMap)
                _DataTableMap.Rows.Remove(DataRow)
            End SyncLock
        End If
        _ModularDataSet.Tables.Remove(TableName)
    End Sub

    Public Shared Sub DropTable(ByVal table As DataTable)
        Dim DataRow As DataRow = _DataTableMap.Rows.Find(table.TableName)
        If Not IsNothing(DataRow) Then
            SyncLock (_DataTableMap)
                _DataTableMap.Rows.Remove(DataRow)
            End SyncLock
        End If
        _ModularDataSet.Tables.Remove(table)
    End Sub

    Public Shared Function ReadXmlSchema(ByVal filePath As String) As DataSet
        _ModularDataSet.ReadXmlSchema(filePath)
        Return _ModularDataSet
    End Function

    ''' <summary>
    ''' Rows read here aren't recorded in _DataTableMap, so LoadDataTable still merges the table's
    ''' own file on first access.
    ''' </summary>
    Public Shared Function ReadXml(ByVal filePath As String) As DataSet
        _ModularDataSet.ReadXml(filePath)
        Return _ModularDataSet
    End Function

#End Region

#Region "DataTabe Raw Operations"

    Public Shared Function GetDataSet() As DataSet
        Return _ModularDataSet
    End Function

    ''' <summary>
    ''' Returns the live table without calling LoadDataTable, so a table whose file hasn't been
    ''' loaded yet comes back empty. An unknown name gives Nothing.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal TableName As String) As DataTable
        Return _ModularDataSet.Tables(TableName)
    End Function
    Protected Shared Sub LoadDataTable(ByVal TableName As String)
        ' Only the first request for a name loads xmldata/<TableName>.xml. Later calls find the
        ' map row and do nothing.
        Dim rows() As DataRow = _DataTableMap.Select("TableName='" & TableName & "'")
        If rows.Length = 0 Then
            AddDataTable(TableName, SavePath & "xmldata/" & TableName & ".xml")
        End If

    End Sub

    ''' <summary>
    ''' Rows.Find searches the primary key. It returns Nothing when no row matches and throws if the
    ''' table has no primary key.
    ''' </summary>
    Public Shared Function SelectSingleRecord(ByVal TableName As String, ByVal key As Object) As DataRow
        LoadDataTable(TableName)
        Return _ModularDataSet.Tables(TableName).Rows.Find(key)
    End Function

    Public Shared Function SelectSingleRecord(ByVal TableName As String, ByVal keys() As Object) As DataRow
        LoadDataTable(TableName)
        Return _ModularDataSet.Tables(TableName).Rows.Find(keys)
    End Function

    Public Shared Function SelectRecords(ByVal TableName As String, ByVal filterExpression As String) As DataRow()
        LoadDataTable(TableName)
        ' Select returns current rows only, so rows marked deleted are left out.
        Return _ModularDataSet.Tables(TableName).Select(filterExpression)
    End Function

    Public Shared Function SelectRecords(ByVal TableName As String, ByVal filterExpression As String, ByVal sort As String) As DataRow()
        LoadDataTable(TableName)
        Return _ModularDataSet.Tables(TableName).Select(filterExpression, sort)
    End Function

    Public Shared Function GetDataView(ByVal TableName As String, ByVal filterExpression As String) As DataView
        LoadDataTable(TableName)
        ' The view wraps the live table, so edits made through it change the shared data that
        ' every caller sees.
        Dim dv As New DataView
        With dv
            .Table = _ModularDataSet.Tables(TableName)
            .RowFilter = filterExpression
        End With
        Return dv
    End Function

    Public Shared Function GetDataView(ByVal TableName As String, ByVal filterExpression As String, ByVal sort As String) As DataView
        LoadDataTable(TableName)
        Dim dv As New DataView
        With dv
            .Table = _ModularDataSet.Tables(TableName)
            .RowFilter = filterExpression
            .Sort = sort
        End With
        Return dv
    End Function

    ''' <summary>
    ''' The row must come from this table's NewRow, and a row owned by another table is refused.
    ''' </summary>
    Public Shared Sub AddRecord(ByVal TableName As String, ByVal row As DataRow)
        LoadDataTable(TableName)
        Dim DataTab As DataTable = _ModularDataSet.Tables(TableName)
        SyncLock (DataTab)
            DataTab.Rows.Add(row)
        End SyncLock
    End Sub

    Public Shared Function AddRecord(ByVal TableName As String, ByVal values() As Object) As DataRow
        LoadDataTable(TableName)
        Dim row As DataRow
        Dim DataTab As DataTable = _ModularDataSet.Tables(TableName)
        SyncLock (DataTab)
            row = DataTab.Rows.Add(values)
        End SyncLock
        Return row
    End Function

    ''' <summary>
    ''' values holds a whole row in column order, and the key values are picked out of it by
    ''' ordinal. Example: columns (id, name, price) with key id and values {7, x, 3} give vals {7},
    ''' which finds row 7 and replaces all three fields.
    ''' </summary>
    Public Shared Function UpdateRecord(ByVal TableName As String, ByVal values() As Object) As DataRow
        LoadDataTable(TableName)
        Dim row As DataRow
        Dim DataTab As DataTable = _ModularDataSet.Tables(TableName)
        Dim dccol As DataColumn
        Dim pks() As DataColumn = DataTab.PrimaryKey
        Dim vals(pks.Length - 1) As Object
        Dim i As Integer = 0
        For Each dccol In pks
            vals(i) = values(dccol.Ordinal)
            i += 1
        Next

        row = SelectSingleRecord(TableName, vals)
        If row Is Nothing Then
            Throw New Exception("Can't find original record.Be sure primary key is correct.")
        Else
            SyncLock (DataTab)
                row.BeginEdit()
                ' BeginEdit and EndEdit apply the whole ItemArray as one edit, so the constraints
                ' are checked once, at EndEdit.
                row.ItemArray = values
                row.EndEdit()
            End SyncLock
        End If

        Return row
    End Function

    Public Shared Sub DeleteRecord(ByVal TableName As String, ByVal keyvalue As Object)
        LoadDataTable(TableName)
        Dim row As DataRow
        Dim table As DataTable = _ModularDataSet.Tables(TableName)

        ' A key with no matching row is ignored. Delete removes a row added since the last
        ' AcceptChanges outright. Otherwise it marks the row Deleted, and the next save writes the
        ' file without it.
        row = table.Rows.Find(keyvalue)

        If Not row Is Nothing Then
            SyncLock (table)
                row.Delete()
            End SyncLock
        End If
    End Sub

    Public Shared Sub DeleteRecord(ByVal TableName As String, ByVal keyvalue() As Object)
        LoadDataTable(TableName)
        Dim row As DataRow
        Dim table As DataTable = _ModularDataSet.Tables(TableName)

        row = table.Rows.Find(keyvalue)

        If Not row Is Nothing Then
            SyncLock (table)
                row.Delete()
            End SyncLock
        End If
    End Sub


    Public Shared Sub DeleteRecords(ByVal TableName As String, ByVal filterExpression As String)
        LoadDataTable(TableName)
        Dim rows() As DataRow
        Dim drow As DataRow
        Dim table As DataTable = _ModularDataSet.Tables(TableName)
        ' The matches are gathered before any is deleted, so the loop doesn't walk a collection it
        ' is changing.
        rows = table.Select(filterExpression)
        If Not IsNothing(rows) Then
            SyncLock (table)
                For Each drow In rows
                    drow.Delete()
                Next
            End SyncLock
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Cached after the first call. Example: an assembly at C:\site\bin\app.dll gives C:\site plus
    ''' a slash, so the data files sit under C:\site/xmldata/.
    ''' </summary>
    Private Shared ReadOnly Property SavePath() As String

        Get
            If _SavePath = "" Then

                Dim Exeass As System.Reflection.Assembly
                Exeass = System.Reflection.Assembly.GetAssembly(GetType(iXdb))
                ' The site root is the folder above bin.
                _SavePath = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(New Uri(Exeass.CodeBase).LocalPath)) & "/"
            End If
            Return _SavePath
        End Get
    End Property

    ''' <summary>
    ''' Stopping the timer first keeps a slow save from overlapping the next tick, and Finally
    ''' restarts it even after an error.
    ''' </summary>
    Private Shared Sub SaveDataSet(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        Dim newds As New DataSet
        Dim newtab As New DataTable
        Dim ret As Boolean
        Dim i As Integer
        Try

            _ServiceTimer.Stop()
            ret = False

            If Not _ModularDataSet Is Nothing Then
                ' Checking the whole set first skips the table loop when nothing has changed.
                If Not _ModularDataSet.GetChanges() Is Nothing Then
                    Dim dbaTab As DataTable
                    For Each dbaTab In _ModularDataSet.Tables
                        If Not dbaTab.GetChanges() Is Nothing Then

                            ' A DataTable can belong to only one DataSet, so a copy goes into the
                            ' temporary set. The set is cleared after each table.
                            ' The writers' table lock is held from the copy to AcceptChanges, so a change made
                            ' meanwhile is neither left out of the file nor marked as saved.
                            SyncLock (dbaTab)
                            newtab = dbaTab.Copy
                            newds.Tables.Add(newtab)
                            ' Naming the temporary set after the table makes that name the root
                            ' element of the written XML.
                            newds.DataSetName = dbaTab.TableName
                            i = 0
                            ret = False
                            ' Up to five attempts per table; ret turns True after the first
                            ' successful write. After five failures AcceptChanges is never
                            ' reached, so the changes stay pending and the next tick tries again.
                            Do
                                Try

                                    newds.WriteXml(SavePath & "xmldata/" & dbaTab.TableName & ".xml")

                                    ret = True
                                    dbaTab.AcceptChanges()
                                Catch ex As System.Exception
                                    LogErr(ex.Message)
                                End Try

                                i = i + 1
                            Loop Until ret = True Or i = 5
                            End SyncLock

                        End If
                        newds.Tables.Clear()
                    Next
                End If
            End If


        Catch ex As System.Exception
            LogErr(ex.Message)
        Finally
            newtab.Dispose()
            newds.Dispose()
            _ServiceTimer.Start()

        End Try

    End Sub

    ''' <summary>
    ''' Appends a framed, timestamped entry to xmldata/error.txt, opening and closing the file on
    ''' each call.
    ''' </summary>
    Private Shared Sub LogErr(ByVal err As String)
        Dim writer As New StreamWriter(SavePath & "xmldata/error.txt", True)
        Dim errmsg As String
        errmsg = "**************************************************" & vbCrLf
        errmsg &= " An error occoured at " & Now.ToString & "." & vbCrLf
        errmsg &= "Error message is :" & vbCrLf
        errmsg &= err & vbCrLf
        errmsg &= "**************************************************" & vbCrLf
        writer.WriteLine(errmsg)
        writer.Close()
    End Sub

End Class
End Namespace
