''' <summary>
''' Keeps an in-memory DataSet whose schema is read from an XSD and whose tables are filled from one
''' XML file per table under SavePath. Each table is loaded on first use. _DataTableMap records
''' which tables are loaded and from which file. LoadDataTable checks it before each select, add,
''' update or delete, and AddDataTable adds to it. Callers set SavePath and then call LoadXml, which
''' builds the map's columns, reads the schema and preloads the seven system tables. Edits stay in
''' memory until SaveDataSet writes the system tables back. Load and save failures are appended to
''' error.txt instead of thrown.
''' </summary>
Public Class iXmlProvider

    ''' <summary>
    ''' The one DataSet shared by every method. Its schema comes from ReadXmlSchema, and its tables
    ''' are returned to callers and edited in place.
    ''' </summary>
    Dim _ModularDataSet As New DataSet
    ''' <summary>
    ''' Registry of loaded tables, with TableName as the primary key plus a FilePath column. A row
    ''' here means that table's file has already been merged.
    ''' </summary>
    Dim _DataTableMap As New DataTable
    ''' <summary>
    ''' Base folder prefix. It is joined directly with names such as xmldata/apmenu.xml, so it needs
    ''' a trailing separator.
    ''' </summary>
    Dim _SavePath As String

    Public Sub New()

    End Sub

    Public Function MergeDataSet(ByVal ds As DataSet) As DataSet
        ' Merge matches rows by primary key but records nothing in _DataTableMap. Lazy loading
        ' therefore still treats those tables as not loaded.
        _ModularDataSet.Merge(ds)
        Return _ModularDataSet
    End Function

    Public Sub AddDataTable(ByVal table As DataTable)
        '判断是否DataSet中已有同名的datatable
        If Not _ModularDataSet.Tables.Contains(table.TableName) Then
            ' This overload requires the name to be absent and adds the table itself, not a copy.
            ' It does not update the map. A table that already belongs to another DataSet is
            ' rejected by Tables.Add.
            _ModularDataSet.Tables.Add(table)
        Else
            Throw (New Exception("The DataSet has the same TableName.Please first Change this DataTable's tablename and then add it into DataSet."))
        End If
    End Sub

    Public Sub AddDataTable(ByVal table As DataTable, ByVal FilePath As String)
        Dim TableName As String = table.TableName

        '判断是否是DataSet的Schema里有相应的DataTable，如果有就添加到DataSet的相应的DataTable
        If (_ModularDataSet.Tables.Contains(TableName)) Then

            '如果datatable已经加载，并已更新，但没有保存将导致冲突，统一将所有的datatable都在更新后接收更新
            _ModularDataSet.Merge(table)
            ' AcceptChanges marks the merged rows Unchanged, so later saves and edits do not treat
            ' them as new.
            _ModularDataSet.Tables(TableName).AcceptChanges()

            '将datatable添加到缓存列表，表示数据已加载
            Dim newrow As DataRow = _DataTableMap.NewRow
            newrow(0) = table.TableName
            newrow(1) = FilePath
            ' A second row with the same TableName breaks the map's primary key, and the
            ' ConstraintException leaves this overload uncaught.
            _DataTableMap.Rows.Add(newrow)
        Else
            Throw (New Exception("The DataSet hasn't the schema of " & TableName & " datatable.Please first read this DataTable's schema and then add it into DataSet."))
        End If
    End Sub

    Public Function AddDataTable(ByVal TableName As String, ByVal FilePath As String) As DataTable
        '判断是否是DataSet的Schema里有相应的DataTable，如果有就添加到DataSet的相应的DataTable
        If (_ModularDataSet.Tables.Contains(TableName)) Then
            Dim newrow As DataRow
            Dim _FileDataSet As New DataSet
            Try
                ' File errors, a table missing from the file and constraint violations are all
                ' caught and logged below, so bad data never fails the call. The map row is added
                ' only when every step succeeds, so a failed load is retried on the next
                ' LoadDataTable.
                _FileDataSet.ReadXml(FilePath)

                'DataSet中有datatable，从Dataset中取出datatable，并把它merge到datatable中
                _ModularDataSet.Merge(_FileDataSet.Tables(TableName))

                '如果datatable已经加载，并已更新，但没有保存将导致冲突，统一将所有的datatable都在更新后接收更新
                _ModularDataSet.Tables(TableName).AcceptChanges()

                '将datatable添加到缓存列表，表示数据已加载
                newrow = _DataTableMap.NewRow
                newrow(0) = TableName
                newrow(1) = FilePath
                _DataTableMap.Rows.Add(newrow)
            Catch ex As ConstraintException
                LogErr("An error occurred when adding " & TableName & " Table." & vbCrLf & ex.Message)
            Catch ex As Exception
                LogErr("An error occurred when adding " & TableName & " DataTable." & vbCrLf & ex.Message)
            Finally
                newrow = Nothing
                _FileDataSet.Dispose()
            End Try
            ' Returned in every outcome. After a logged error it may be empty or only partly
            ' filled.
            Return _ModularDataSet.Tables(TableName)
        Else
            Throw (New Exception("The DataSet hasn't the schema of datatable named " & TableName & ".Please first read this DataTable's schema and then add it into DataSet."))
        End If

    End Function

    Public Sub MergeDataTable(ByVal table As DataTable)
        '将datatable合并到Dataset中，如果Dataset中有相应的DataTable,调用方法要判断表数据是否已加载，避免Merge覆盖未保存的数据
        _ModularDataSet.Merge(table)
    End Sub

    Public Sub DropTable(ByVal TableName As String)
        ' Find works because LoadXml made TableName the map's primary key.
        Dim delRow As DataRow = _DataTableMap.Rows.Find(TableName)
        If delRow IsNot Nothing Then
            SyncLock (_DataTableMap)
                _DataTableMap.Rows.Remove(delRow)
            End SyncLock
        End If
        ' The table also leaves the DataSet. A later LoadDataTable for this name then reaches
        ' AddDataTable's schema check and throws until the schema is read again.
        _ModularDataSet.Tables.Remove(TableName)
    End Sub

    Public Sub DropTable(ByVal table As DataTable)
        Dim delRow As DataRow = _DataTableMap.Rows.Find(table.TableName)
        If delRow IsNot Nothing Then
            SyncLock (_DataTableMap)
                _DataTableMap.Rows.Remove(delRow)
            End SyncLock
        End If
        _ModularDataSet.Tables.Remove(table)
    End Sub

    Public Function ReadXmlSchema(ByVal filePath As String) As DataSet
        _ModularDataSet.ReadXmlSchema(filePath)
        Return _ModularDataSet
    End Function

    Public Function ReadXml(ByVal filePath As String) As DataSet
        ' Loads data into the shared DataSet without registering anything in the map.
        _ModularDataSet.ReadXml(filePath)
        Return _ModularDataSet
    End Function

    Public Sub LoadXml()
        Try
            '定义DataTable的主键
            Dim dcm As DataColumn = _DataTableMap.Columns.Add("TableName", Type.GetType("System.String"))
            ' The primary key on TableName lets DropTable use Rows.Find and rejects a second
            ' registration of the same table.
            _DataTableMap.PrimaryKey = New DataColumn() {dcm}
            _DataTableMap.Columns.Add("FilePath", Type.GetType("System.String"))


            '读取xml的Schema
            ReadXmlSchema(SavePath & "xmldata/oismodular.xsd")
            ' With constraints enforced, rows that break a key or unique rule from the schema
            ' raise ConstraintException during merging.
            _ModularDataSet.EnforceConstraints = True

            '将作为初始化加载的DataTable添加到Dataset，这些DataTable必须是系统必显数据，不能多，可分布在不同的xml文件，一定要小
            AddDataTable("approcess", SavePath & "xmldata/approcess.xml")
            AddDataTable("apmodel", SavePath & "xmldata/apmodel.xml")
            AddDataTable("apmodelg", SavePath & "xmldata/apmodelg.xml")
            AddDataTable("apfield", SavePath & "xmldata/apfield.xml")
            AddDataTable("apfieldquery", SavePath & "xmldata/apfieldquery.xml")
            AddDataTable("apkey", SavePath & "xmldata/apkey.xml")
            AddDataTable("apmenu", SavePath & "xmldata/apmenu.xml")

        Catch ex As Exception
            LogErr(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Public Function GetDataSet() As DataSet
        Return _ModularDataSet
    End Function

    Public Function GetDataTable(ByVal TableName As String) As DataTable
        Return _ModularDataSet.Tables(TableName)
    End Function

    Protected Sub LoadDataTable(ByVal TableName As String)
        '在查询DataTable时，先查看是否已加载
        Dim ResultRows() As DataRow = _DataTableMap.Select("TableName='" & TableName & "'")
        If ResultRows.Length = 0 Then '如果还没有加载，执行加载
            AddDataTable(TableName, SavePath & "xmldata/" & TableName & ".xml")
        End If
    End Sub


    Public Function SelectSingleRecord(ByVal TableName As String, ByVal key As Object) As DataRow
        Dim rowresult As DataRow
        LoadDataTable(TableName)
        ' Rows.Find searches by the schema's primary key and returns Nothing when no row matches.
        rowresult = _ModularDataSet.Tables(TableName).Rows.Find(key)

        Return rowresult
    End Function

    Public Function SelectSingleRecord(ByVal TableName As String, ByVal keys() As Object) As DataRow
        Dim rowresult As DataRow
        LoadDataTable(TableName)
        ' The array holds one value per primary-key column, in the order of the key's columns.
        rowresult = _ModularDataSet.Tables(TableName).Rows.Find(keys)

        Return rowresult
    End Function
    Public Function SelectRecords(ByVal TableName As String, ByVal filterExpression As String) As DataRow()
        Dim rowsresult() As DataRow

        LoadDataTable(TableName)
        ' Select returns an empty array when no rows match.
        rowsresult = _ModularDataSet.Tables(TableName).Select(filterExpression)

        Return rowsresult
    End Function

    Public Function SelectRecords(ByVal TableName As String, ByVal filterExpression As String, ByVal sort As String) As DataRow()
        Dim rowsresult() As DataRow
        LoadDataTable(TableName)

        rowsresult = _ModularDataSet.Tables(TableName).Select(filterExpression, sort)

        Return rowsresult
    End Function

    Public Function GetDataView(ByVal TableName As String, ByVal filterExpression As String) As DataView
        LoadDataTable(TableName)
        Dim DataView As New DataView
        With DataView
            .Table = _ModularDataSet.Tables(TableName)
            ' The view reads the live table, so later edits in the DataSet show through it.
            .RowFilter = filterExpression
        End With
        Return DataView
    End Function

    Public Function GetDataView(ByVal TableName As String, ByVal filterExpression As String, ByVal sort As String) As DataView
        LoadDataTable(TableName)
        Dim DataView As New DataView
        With DataView
            .Table = _ModularDataSet.Tables(TableName)
            .RowFilter = filterExpression
            .Sort = sort
        End With
        Return DataView
    End Function

    Public Sub AddRecord(ByVal TableName As String, ByVal row As DataRow)
        LoadDataTable(TableName)

        '加锁
        Dim dt As DataTable = _ModularDataSet.Tables(TableName)
        SyncLock dt
            ' The row must come from this table's NewRow. The lock serialises concurrent adds to
            ' the same table.
            dt.Rows.Add(row)
        End SyncLock
    End Sub

    Public Function AddRecord(ByVal TableName As String, ByVal values() As Object) As DataRow
        '只需要在AddRow方法执行时将数据行的RowState设置为DataRowState.Added
        Dim rowresult As DataRow
        LoadDataTable(TableName)

        '加锁
        Dim dt As DataTable = _ModularDataSet.Tables(TableName)
        SyncLock dt
            ' Builds the row from values in column order and leaves it Added until AcceptChanges.
            rowresult = dt.Rows.Add(values)
        End SyncLock

        Return rowresult
    End Function

    Public Function UpdateRecord(ByVal TableName As String, ByVal values() As Object) As DataRow
        Dim rowresult As DataRow
        LoadDataTable(TableName)

        Dim dt As DataTable = _ModularDataSet.Tables(TableName)
        Dim i As Integer

        ' values is indexed by column ordinal. Key values are copied out first. Read-only or
        ' auto-increment entries are then set to Nothing, which ItemArray skips when assigning, so
        ' those columns keep their values. Example: an AutoIncrement key at ordinal 0 with values
        ' {7, "x"} gives pk {7} and values {Nothing, "x"}, so row 7 is found and only column 1
        ' changes. The caller's array is modified too.
        Dim dcs() As DataColumn = dt.PrimaryKey
        Dim pk(dcs.Length - 1) As Object
        Dim dc As DataColumn
        i = 0
        For Each dc In dcs
            pk(i) = values(dc.Ordinal)
            If dc.ReadOnly Or dc.AutoIncrement Then
                values(dc.Ordinal) = Nothing
            End If
            i = i + 1
        Next

        rowresult = SelectSingleRecord(TableName, pk)

        If rowresult Is Nothing Then
            ' A key that matches no row throws here instead of inserting a row.
            Throw (New Exception("Can't find original record.Be sure primary key is correct."))
        End If

        '加锁
        SyncLock dt
            ' Between BeginEdit and EndEdit all values go in as one edit, and constraints are
            ' checked once at EndEdit.
            rowresult.BeginEdit()
            rowresult.ItemArray = values
            rowresult.EndEdit()
        End SyncLock

        Return rowresult
    End Function

    Public Function DeleteRecord(ByVal TableName As String, ByVal keyvalue As Object) As Boolean
        Dim rowresult As DataRow

        LoadDataTable(TableName)

        Dim dt As DataTable = _ModularDataSet.Tables(TableName)
        rowresult = dt.Rows.Find(keyvalue)
        '加锁
        If rowresult IsNot Nothing Then
            SyncLock dt
                ' Delete marks the row Deleted, which drops it from Select results and saved XML.
                ' A row still in the Added state is removed outright.
                rowresult.Delete()
            End SyncLock
            Return True
        End If
        Return False
    End Function

    Public Function DeleteRecord(ByVal TableName As String, ByVal keyvalue() As Object) As Boolean
        Dim rowresult As DataRow

        LoadDataTable(TableName)

        Dim dt As DataTable = _ModularDataSet.Tables(TableName)
        rowresult = dt.Rows.Find(keyvalue)

        If rowresult IsNot Nothing Then
            '加锁
            SyncLock dt
                rowresult.Delete()
            End SyncLock
            Return True
        End If
        Return False
    End Function

    Public Sub DeleteRecords(ByVal TableName As String, ByVal filterExpression As String)
        Dim rowData As DataRow
        Dim rowsresult() As DataRow

        LoadDataTable(TableName)

        Dim dt As DataTable = _ModularDataSet.Tables(TableName)
        ' Every matching row is marked deleted under one lock on the table.
        rowsresult = dt.Select(filterExpression)
        If rowsresult IsNot Nothing Then
            SyncLock dt
                For Each rowData In rowsresult
                    rowData.Delete()
                Next
            End SyncLock
        End If
    End Sub

    Public Property SavePath() As String
        Set(ByVal value As String)
            _SavePath = value
        End Set
        Get
            Return _SavePath
        End Get
    End Property

    Public Sub SaveDataSet()
        Dim _Dataset As New DataSet
        Dim _Datatable As New DataTable
        Try
            Dim hasSaved As Boolean = False
            Dim i As Integer
            If _ModularDataSet IsNot Nothing Then
                For Each dt As DataTable In _ModularDataSet.Tables

                    ' Appending a comma to the name keeps a mere prefix of a listed name, such as
                    ' apmode, from matching.
                    Dim systables As String = "approcess,apmodel,apmodelg,apfield,apfieldquery,apkey,apmenu,"
                    If systables.IndexOf(dt.TableName & ",") > -1 Then
                        ' A copy is written because a DataTable can belong to only one DataSet,
                        ' and the live table must stay in _ModularDataSet.
                        _Datatable = dt.Copy
                        _Dataset.Tables.Add(_Datatable)
                        ' WriteXml uses DataSetName as the root element, so each file's root is
                        ' named after its table.
                        _Dataset.DataSetName = dt.TableName
                        '如果保存不成功需要重试，超过重试次数就跳出循环，并记录到log备查
                        i = 0
                        hasSaved = False
                        ' Up to five write attempts are made. Changes on the live table are
                        ' accepted only after a successful write, so a table that never saved
                        ' keeps its pending row states.
                        Do
                            Try
                                _Dataset.WriteXml(SavePath & "xmldata/" & dt.TableName & ".xml", XmlWriteMode.WriteSchema)
                                hasSaved = True
                                dt.AcceptChanges()
                            Catch ex As Exception
                                LogErr(ex.Message)
                            End Try
                            i = i + 1
                        Loop Until hasSaved Or i = 5
                    End If
                    ' Clearing after every table, whether listed or not, leaves the next file
                    ' holding only its own table.
                    _Dataset.Tables.Clear()
                Next

            End If

        Catch ex As Exception
            LogErr(ex.Message)
        Finally
            _Datatable.Dispose()
            _Dataset.Dispose()
        End Try

    End Sub

    Private Sub LogErr(ByVal err As String)
        ' The True argument opens error.txt for appending, so it grows across calls. Each entry is
        ' framed by star lines and stamped with the current time.
        Dim sw As New IO.StreamWriter(SavePath & "error.txt", True)
        Dim outtxt As String
        outtxt = "**************************************************" & vbCrLf
        outtxt = outtxt & " An error occoured at " & Now.ToString & "." & vbCrLf
        outtxt = outtxt & "Error message is :" & vbCrLf
        outtxt = outtxt & err & vbCrLf
        outtxt = outtxt & "**************************************************" & vbCrLf
        sw.WriteLine(outtxt)
        sw.Close()
    End Sub

End Class
