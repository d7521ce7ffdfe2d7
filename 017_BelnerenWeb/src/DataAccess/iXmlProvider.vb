' Holds the program's configuration tables in memory as ADO.NET DataSets read from XML files: one
' shared set loaded from the site's xmldata folder when the class is first used, and one set per
' store id, read lazily from xmldata/<store id> and only for stores that allow customization.
' Reads and edits go through shared helpers that pick the shared set or a store set. The plain
' helpers load a table on first use through LoadDataTable and the map of table names to files.
' Edits stay in memory as pending row changes until a timer pass runs. Each pass imports XML files
' dropped in the importxml folder, then writes every table with pending changes back to its file
' and accepts those changes. The static constructor has to build the table map before the base
' load, because ReadXmlToDataSet records file paths into it.
Imports System.IO
Imports System.Xml
Imports System.Web
Imports Belneren.Web.Utility

Namespace DataAccess
Public Class iXmlProvider
    ''' <summary>
    ''' Shared base set that every non-store helper reads and edits. The static constructor replaces
    ''' it with the loaded set; if that load throws, it stays this empty DataSet.
    ''' </summary>
    Private Shared _ModularDataSet As New DataSet
    ''' <summary>
    ''' Maps a table name to its source file, keyed on TableName. A table listed here counts as
    ''' loaded, so LoadDataTable skips it.
    ''' </summary>
    Private Shared _DataTableMap As New DataTable
    ''' <summary>
    ''' Per-store cache of loaded sets, keyed by store id and filled only by GetDataSet. Entries are
    ''' never removed here, and each add to or copy of it takes SyncLock on the dictionary.
    ''' </summary>
    Private Shared _DataSetStores As New Dictionary(Of String, EntryStore)
    ''' <summary>
    ''' Tables read from &lt;name&gt;.xml at each load. aplanguageb is not listed because it is read
    ''' per language from the Languages folder.
    ''' </summary>
    Public Shared ReadOnly APTables() As String = New String() {"approcess", _
                                                                "apmenu", _
                                                                "apmodel", _
                                                                "apmodelg", _
                                                                "apmodelgtab", _
                                                                "apkey", _
                                                                "apfield", _
                                                                "apfieldquery", _
                                                                "aplanguageh", _
                                                                "approduct", _
                                                                "aphelp"}
    ''' <summary>
    ''' Auto-save timer; its Elapsed handler imports dropped files and then saves changed tables.
    ''' </summary>
    Private Shared _ServiceTimer As New Timers.Timer
    ''' <summary>
    ''' Process-wide override set through IsUserDefined; one value shared by every store.
    ''' </summary>
    Private Shared _IsUserDefined As Boolean = False
#Region "xml modular operate"
    ''' <summary>
    ''' Returns the cached store entry and loads it through GetDataSet when it is absent. For a
    ''' store that does not allow customization GetDataSet caches nothing, so the dictionary lookup
    ''' then raises KeyNotFoundException.
    ''' </summary>
    Private Shared ReadOnly Property DataSetStores(ByVal Storeid As String) As EntryStore
        Get
            If Not _DataSetStores.Keys.Contains(Storeid) Then
                GetDataSet(Storeid)
            End If
            Return _DataSetStores(Storeid)
        End Get
    End Property
    ''' <summary>
    ''' Builds a fresh set for one folder. Schema tables come first, then rows are merged from each
    ''' APTables file and from each language file listed by that folder's aplanguageh rows. A
    ''' missing file is skipped and its table stays empty.
    ''' </summary>
    Private Shared Function ReadXmlToDataSet(ByVal XmlDirPath As String) As DataSet
        Dim xmlfile As String
        ' Starting from the schema gives every table its columns, keys and constraints even when
        ' the folder has no file for it, so later Find and Select calls work on empty tables.
        Dim tmpds As DataSet = ReadXmlSchema()

        For Each str As String In APTables
            xmlfile = Path.Combine(XmlDirPath, str & ".xml")
            If File.Exists(xmlfile) Then
                Dim xds As DataSet = ReadXml(xmlfile)
                ' A field row read without a text column that other rows of its file have takes ""
                ' there, as a new field row does (ReadXmlSchema).
                If (str = "apfield" Or str = "apfieldquery") AndAlso xds.Tables.Contains(str) Then
                    For Each row As DataRow In xds.Tables(str).Rows
                        For Each col As DataColumn In xds.Tables(str).Columns
                            ' Only columns that the schema also has with a "" default qualify. Key
                            ' columns and non-string columns have no such default, so their nulls
                            ' stay.
                            If row.IsNull(col) AndAlso tmpds.Tables(str).Columns.Contains(col.ColumnName) AndAlso "".Equals(tmpds.Tables(str).Columns(col.ColumnName).DefaultValue) Then row(col) = ""
                        Next
                    Next
                    ' Accepting here keeps the filled-in values from counting as changes when the
                    ' rows are merged.
                    xds.AcceptChanges()
                End If
                Try
                    ' Rows are matched on the schema table's primary key, and only columns present
                    ' in the file are copied. Tables the schema lacks are skipped, and a failure
                    ' is logged without stopping the next file.
                    MergeDataSet(tmpds, xds)
                    ' Only the base folder records file paths, so store tables never enter the
                    ' table map.
                    If XmlDirPath = BaseXmlPath Then
                        Dim row As DataRow = _DataTableMap.Rows.Find(str)

                        ' The first path recorded for a name is kept; a later load does not
                        ' overwrite it.
                        If row Is Nothing Then
                            row = _DataTableMap.NewRow
                            row.Item(0) = str
                            row.Item(1) = xmlfile
                            _DataTableMap.Rows.Add(row)
                        End If
                    End If
                Catch ex As Exception
                    LogErr("ReadXmlToDataSet tmpds Merge [" & str & "]" & vbNewLine & ex.ToString)
                End Try
                xds.Dispose()
            End If
        Next

        ' Language files are named after each aplanguageh row's lgtype. For example, an lgtype of
        ' "en" reads Languages/en.xml. Each file's aplanguageb table is merged into the one
        ' aplanguageb table.
        For Each row As DataRow In tmpds.Tables("aplanguageh").Rows
            xmlfile = Path.Combine(XmlDirPath, "Languages/" + row("lgtype") + ".xml")
            If (File.Exists(xmlfile)) Then
                Dim xds As DataSet = ReadXml(xmlfile)
                MergeDataTable(tmpds, xds.Tables("aplanguageb"))
                xds.Dispose()
            End If
            ' The aplanguageb entry is written even when the language file is missing, and it
            ' keeps only the first language's path. Its presence is what stops LoadDataTable from
            ' merging language files again.
            If XmlDirPath = BaseXmlPath Then
                Dim key As String = "aplanguageb"
                Dim row2 As DataRow = _DataTableMap.Rows.Find(key)

                If row2 Is Nothing Then
                    row2 = _DataTableMap.NewRow
                    row2.Item(0) = key
                    row2.Item(1) = xmlfile
                    _DataTableMap.Rows.Add(row2)
                End If
            End If
        Next

        ' Accepting all loaded rows leaves the set with no pending changes, so the saver writes
        ' nothing until a row is edited.
        tmpds.AcceptChanges()
        Return tmpds
    End Function

    Public Shared Function GetDataSet() As DataSet
        Return GetDataSet(String.Empty)
    End Function

    ''' <summary>
    ''' Gives the same set as GetDataSet(): both resolve the current application id and fall back to
    ''' the shared set when that id is empty or the store is not custom.
    ''' </summary>
    Public Shared Function GetDataSetStore() As DataSet
        Return GetDataSet(iUserInfo.ApplicationId)
    End Function

    ''' <summary>
    ''' Decides which set a store id uses. An empty id means the current application id. With no id,
    ''' or for a store that does not allow customization, the shared set is returned, so every Store
    ''' helper then works on shared rows.
    ''' </summary>
    Public Shared Function GetDataSet(ByVal Storeid As String) As DataSet
        If String.IsNullOrEmpty(Storeid) Then
            Storeid = iUserInfo.ApplicationId
        End If
        If String.IsNullOrEmpty(Storeid) Then
            Return ModularDataSet
        End If
        If iXmlProvider.AllowCustom(Storeid) Then
            ' The cache check sits inside the lock, so two requests for the same new store read
            ' its folder once and add it once; a second Add of the same key would throw.
            SyncLock _DataSetStores
                If _DataSetStores.ContainsKey(Storeid) Then
                    Return _DataSetStores(Storeid).DataSet
                End If
                ' A store set starts from the schema and holds only the rows in its own folder,
                ' with no copy of the shared rows. StoreXmlPath creates the folder when it is
                ' missing.
                Dim tmpds As DataSet = ReadXmlToDataSet(StoreXmlPath(Storeid))
                Dim newStore As EntryStore = New EntryStore
                newStore.DataSet = tmpds
                newStore.Storeid = Storeid
                newStore.AllowCustom = True
                _DataSetStores.Add(Storeid, newStore)
                Return tmpds
            End SyncLock
        End If
        Return ModularDataSet
    End Function
    Public Shared ReadOnly Property ModularDataSet() As DataSet
        Get
            Return _ModularDataSet
        End Get
    End Property
    ''' <summary>
    ''' Merges into the set GetDataSet picks for the id (the store set or the shared set) and
    ''' returns that set.
    ''' </summary>
    Public Shared Function MergeDataSet(ByVal ds As DataSet, ByVal Storeid As String) As DataSet
        MergeDataSet(GetDataSet(Storeid), ds)
        Return GetDataSet(Storeid)
    End Function
    Public Shared Function MergeDataSet(ByVal ds As DataSet) As DataSet
        MergeDataSet(_ModularDataSet, ds)
        Return _ModularDataSet
    End Function

    ''' <summary>
    ''' Merges table by table through MergeDataTable. Import tables whose names the target lacks are
    ''' ignored, and nothing is accepted, so changed rows stay pending for the saver.
    ''' </summary>
    Public Shared Sub MergeDataSet(ByVal SourceDataSet As DataSet, ByVal ImportDataSet As DataSet)
        For Each table As DataTable In ImportDataSet.Tables
            MergeDataTable(SourceDataSet, table)
        Next
    End Sub

    Public Shared Sub MergeDataTable(ByVal table As DataTable, ByVal Storeid As String)
        MergeDataTable(GetDataSet(Storeid), table)
    End Sub
    ''' <summary>
    ''' Upserts rows by the target table's primary key: each import row's key values are read from
    ''' same-named columns, a matching row is overwritten, and otherwise a new row is added.
    ''' Example: with key (fid, gid), an import row fid F1, gid G1 finds the row for {F1, G1} and
    ''' gives it every column both tables share. Columns that only the target has keep their value,
    ''' or their default on a new row.
    ''' </summary>
    Public Shared Sub MergeDataTable(ByVal SourceDataSet As DataSet, ByVal table As DataTable)
        If SourceDataSet.Tables.Contains(table.TableName) Then
            Dim local As DataTable = SourceDataSet.Tables(table.TableName)
            ' One slot per key column. The target needs a primary key for Rows.Find, and the
            ' import table needs every key column by name.
            Dim keys(local.PrimaryKey.Length - 1) As Object
            For Each row As DataRow In table.Rows
                Dim index As Integer = 0
                For Each column As DataColumn In local.PrimaryKey
                    keys(index) = row(column.ColumnName)
                    index += 1
                Next
                Dim ssrow As DataRow = local.Rows.Find(keys)
                Dim append As Boolean = False
                If ssrow Is Nothing Then
                    append = True
                    ssrow = local.NewRow
                End If
                ' Only columns present in both tables are written. An existing row that gets new
                ' values becomes Modified, which the saver picks up.
                For Each column As DataColumn In local.Columns
                    If table.Columns.Contains(column.ColumnName) Then
                        ssrow(column.ColumnName) = row(column.ColumnName)
                    End If
                Next
                If append Then
                    ' A new row that breaks a constraint, such as a null in a non-null column, is
                    ' logged and skipped; rows merged before it stay.
                    Try
                        local.Rows.Add(ssrow)
                    Catch ex As Exception
                        iMessage.ErrMsgLog("MergeDataTable " & table.TableName & " has a error:" & vbNewLine & ex.ToString)
                    End Try
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds an outside table to the shared set. A name that is already present raises an exception
    ''' instead of replacing the table.
    ''' </summary>
    Public Shared Sub AddDataTable(ByVal table As DataTable)
        If (Not _ModularDataSet.Tables.Contains(table.TableName)) Then
            _ModularDataSet.Tables.Add(table)
        Else
            Throw New Exception("The DataSet has the same TableName.Please first Change this DataTable's tablename and then add it into DataSet.")

        End If
    End Sub
    ''' <summary>
    ''' Loads one schema table's rows from its own file and records the file in the table map;
    ''' LoadDataTable uses it for tables the map lacks. When the file is missing it is first created
    ''' from the current table with its schema, so the read below finds one and a later save has a
    ''' target.
    ''' </summary>
    Public Shared Function AddDataTable(ByVal TableName As String, ByVal FilePath As String) As DataTable
        If (_ModularDataSet.Tables.Contains(TableName)) Then
            Dim row As DataRow
            If Not File.Exists(FilePath) Then
                Dim tmpds As DataSet = New DataSet(TableName)
                tmpds.Tables.Add(_ModularDataSet.Tables(TableName).Copy())
                tmpds.WriteXml(FilePath, XmlWriteMode.WriteSchema)
                tmpds.Dispose()
            End If
            Dim ds As DataSet = New DataSet
            Try
                ' A file written by this class carries its schema, so the read recreates the table
                ' under TableName with its key, and Merge matches rows on that key.
                ds.ReadXml(FilePath)
                Dim table As DataTable = ds.Tables(TableName)
                _ModularDataSet.Merge(table)
                ' Marks the loaded rows unchanged so the next save does not rewrite the file just
                ' because it was read.
                _ModularDataSet.Tables(TableName).AcceptChanges()
                row = _DataTableMap.NewRow
                row(0) = TableName
                row(1) = FilePath
                ' Adding a name already in the map raises ConstraintException, which is caught
                ' below after the merge has already happened.
                _DataTableMap.Rows.Add(row)

            Catch ex As ConstraintException
                LogErr("An error occurred when adding " & TableName & " Table." & vbNewLine & ex.ToString())
            Catch ex As Exception
                LogErr("An error occurred when adding " & TableName & " DataTable." & vbNewLine & ex.ToString())
            Finally
                row = Nothing
                ds.Dispose()
            End Try
            ' The table is returned whether or not the load succeeded; failures show up only in
            ' the log.
            Return _ModularDataSet.Tables(TableName)
        Else
            Throw New Exception("The DataSet hasn't the schema of datatable named " & TableName & ".Please first read this DataTable's schema and then add it into DataSet.")
        End If
    End Function
    ''' <summary>
    ''' Removes the table's map entry and then the table itself. For any name but aplanguageb, a
    ''' later LoadDataTable then raises the missing-schema exception from AddDataTable, because the
    ''' table is gone from the shared set too.
    ''' </summary>
    Public Shared Sub DropTable(ByVal TableName As String)
        Dim row As DataRow = _DataTableMap.Rows.Find(TableName)
        If (Not row Is Nothing) Then
            SyncLock _DataTableMap
                _DataTableMap.Rows.Remove(row)
            End SyncLock
        End If
        ' DataTableCollection.Remove raises ArgumentException when the set has no table of that
        ' name.
        _ModularDataSet.Tables.Remove(TableName)
    End Sub
    Public Shared Sub DropTable(ByVal table As DataTable)
        Dim row As DataRow = _DataTableMap.Rows.Find(table.TableName)
        If (Not row Is Nothing) Then
            SyncLock _DataTableMap
                _DataTableMap.Rows.Remove(row)
            End SyncLock
        End If
        _ModularDataSet.Tables.Remove(table)
    End Sub

    Public Shared Function ReadXmlSchema() As DataSet
        Return ReadXmlSchema(BaseSchemaFilePath)
    End Function
    ''' <summary>
    ''' Loads the XSD into an empty set, which gives every table its columns, keys and constraints
    ''' but no rows.
    ''' </summary>
    Public Shared Function ReadXmlSchema(ByVal filePath As String) As DataSet
        Dim ds As DataSet = New DataSet()
        ds.ReadXmlSchema(filePath)
        ds.EnforceConstraints = True
        ' A field row that the designer adds from fewer values than columns, or with Nothing
        ' (Business.AddApmodeg, ReportExcute), has "" in those text columns: the field pages and
        ' 021's Hdb read them as strings.
        For Each name As String In New String() {"apfield", "apfieldquery"}
            If ds.Tables.Contains(name) Then
                For Each col As DataColumn In ds.Tables(name).Columns
                    If col.DataType Is GetType(String) AndAlso Array.IndexOf(ds.Tables(name).PrimaryKey, col) < 0 Then col.DefaultValue = ""
                Next
            End If
        Next
        Return ds
    End Function
    ''' <summary>
    ''' Reads a data file with DTD processing prohibited and no resolver: a DOCTYPE raises
    ''' XmlException and no external resource is fetched. The default read mode uses an inline
    ''' schema when the file has one and infers a schema otherwise.
    ''' </summary>
    Public Shared Function ReadXml(ByVal filePath As String) As DataSet
        Dim ds As DataSet = New DataSet()
        Dim settings As New XmlReaderSettings()
        settings.DtdProcessing = DtdProcessing.Prohibit
        settings.XmlResolver = Nothing
        Using reader As XmlReader = XmlReader.Create(filePath, settings)
            ds.ReadXml(reader)
        End Using
        Return ds
    End Function
    ''' <summary>
    ''' Runs once before the first use of any member. The map's columns and key must exist before
    ''' ReadXmlToDataSet writes into the map. A failed load is logged and leaves the shared set
    ''' empty.
    ''' </summary>
    Shared Sub New()
        Dim col As DataColumn
        Try
            col = _DataTableMap.Columns.Add("TableName", GetType(String))
            _DataTableMap.PrimaryKey = New DataColumn() {col}
            _DataTableMap.Columns.Add("FilePath", GetType(String))
            _ModularDataSet = ReadXmlToDataSet(BaseXmlPath)
        Catch ex As Exception
            LogErr(ex.Message & vbNewLine & ex.StackTrace)
        End Try

        ' AutoSaveInterval is read in minutes: "10" gives 60000 * 10 = 600000 ms between passes,
        ' with the setting's string converted to a number implicitly.
        _ServiceTimer.Interval = 60000 * System.Configuration.ConfigurationManager.AppSettings.Item("AutoSaveInterval")
        _ServiceTimer.Enabled = True
        ' The first Elapsed comes one full interval after Enabled, so the handler is attached well
        ' before it fires.
        AddHandler _ServiceTimer.Elapsed, AddressOf SaveDataSet
    End Sub
#End Region
#Region "datatable operate"
    ''' <summary>
    ''' Returns the shared table as is, or Nothing for an unknown name. Unlike the Select helpers,
    ''' it does not call LoadDataTable.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal TableName As String) As DataTable
        Return _ModularDataSet.Tables(TableName)
    End Function
    ''' <summary>
    ''' Makes sure a shared table has its rows before use. A name already in the map counts as
    ''' loaded. Otherwise aplanguageb is merged from the base Languages files, and any other name
    ''' goes through AddDataTable on xmldata/&lt;name&gt;.xml, which raises an exception when the
    ''' schema has no such table.
    ''' </summary>
    Protected Shared Sub LoadDataTable(ByVal TableName As String)
        Dim rows() As DataRow = _DataTableMap.Select("TableName='" & TableName & "'")
        If (rows.Length = 0) Then
            If TableName = "aplanguageb" Then
                ' SelectRecords loads aplanguageh first when the map lacks it.
                rows = SelectRecords("aplanguageh", "")
                Dim xmlfile As String
                Dim row As DataRow
                For i As Integer = 0 To rows.Length - 1
                    row = rows(i)
                    xmlfile = Path.Combine(BaseXmlPath, "Languages/" + row("lgtype") + ".xml")
                    If (File.Exists(xmlfile)) Then
                        Dim xds As DataSet = ReadXml(xmlfile)
                        ' DataSet.Merge rather than MergeDataTable, so columns, or the table
                        ' itself, can be added from the file. This branch records no map entry, so
                        ' it runs again on each call until one exists.
                        _ModularDataSet.Merge(xds.Tables("aplanguageb"))
                        xds.Dispose()
                    End If
                Next
            Else
                AddDataTable(TableName, SavePath + "xmldata/" & TableName + ".xml")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Primary-key lookups on the shared table after loading it. The result is Nothing when no row
    ''' matches, and the number of keys must match the table's key columns.
    ''' </summary>
    Public Shared Function SelectSingleRecord(ByVal TableName As String, ByVal key As Object) As DataRow
        LoadDataTable(TableName)
        Return _ModularDataSet.Tables(TableName).Rows.Find(key)
    End Function
    Public Shared Function SelectSingleRecord(ByVal TableName As String, ByVal keys() As Object) As DataRow
        LoadDataTable(TableName)
        Return _ModularDataSet.Tables(TableName).Rows.Find(keys)
    End Function
    ''' <summary>
    ''' Select with a DataTable filter expression and, in the second overload, a sort. An empty
    ''' filter returns all current rows.
    ''' </summary>
    Public Shared Function SelectRecords(ByVal TableName As String, ByVal filterExpression As String) As DataRow()
        LoadDataTable(TableName)
        Return _ModularDataSet.Tables(TableName).Select(filterExpression)
    End Function
    Public Shared Function SelectRecords(ByVal TableName As String, ByVal filterExpression As String, ByVal sort As String) As DataRow()
        LoadDataTable(TableName)
        Return _ModularDataSet.Tables(TableName).Select(filterExpression, sort)
    End Function
    ''' <summary>
    ''' Store lookups resolve the set through GetDataSet and skip LoadDataTable, since every schema
    ''' table already exists in a store set. A store that is not custom falls back to the shared
    ''' table.
    ''' </summary>
    Public Shared Function SelectSingleRecordStore(ByVal TableName As String, ByVal key As Object, Optional ByVal Storeid As String = "") As DataRow
        Return GetDataTableStore(TableName, Storeid).Rows.Find(key)
    End Function
    Public Shared Function SelectSingleRecordStore(ByVal TableName As String, ByVal keys() As Object, Optional ByVal Storeid As String = "") As DataRow
        Return GetDataTableStore(TableName, Storeid).Rows.Find(keys)
    End Function
    Public Shared Function SelectRecordsStore(ByVal TableName As String, ByVal filterExpression As String, ByVal sort As String, Optional ByVal Storeid As String = "") As DataRow()
        Return GetDataTableStore(TableName, Storeid).Select(filterExpression, sort)
    End Function
    ''' <summary>
    ''' Returns Nothing when the chosen set has no table of that name.
    ''' </summary>
    Public Shared Function GetDataTableStore(ByVal TableName As String, Optional ByVal Storeid As String = "") As DataTable
        Return GetDataSet(Storeid).Tables(TableName)
    End Function
#Region "custom model for programid"
    'whether allow customization according to products level for the program 
    Public Shared ReadOnly Property IsAllowCustom(Optional ByVal ProgramID As String = "") As Boolean
        Get
            ' True only when the current application's store allows customization and its own
            ' apmodel has a row for ProgramID. An empty ProgramID always gives False.
            Dim ok As Boolean = False
            If String.IsNullOrEmpty(ProgramID) Then
                Return False
            End If
            ok = iXmlProvider.AllowCustom()
            If ok Then
                ' The empty store id resolves to the current application id inside GetDataSet.
                Dim row As DataRow = iXmlProvider.SelectSingleRecordStore("apmodel", ProgramID)
                If row Is Nothing Then
                    ok = False
                Else
                    ok = True
                End If
            End If
            Return ok
        End Get
    End Property
    ''' <summary>
    ''' Customization flag of the current application's store.
    ''' </summary>
    Public Shared ReadOnly Property AllowCustom() As Boolean
        Get
            Return AllowCustom(iUserInfo.ApplicationId)
        End Get
    End Property
    ''' <summary>
    ''' An empty id resolves to the current application id, and with no id at all customization is
    ''' off. Otherwise the answer comes from iUserInfo.StoreAllowCustom.
    ''' </summary>
    Public Shared ReadOnly Property AllowCustom(ByVal Storeid As String) As Boolean
        Get
            If String.IsNullOrEmpty(Storeid) Then
                Storeid = iUserInfo.ApplicationId
            End If
            If String.IsNullOrEmpty(Storeid) Then
                Return False
            End If
            Return iUserInfo.StoreAllowCustom(Storeid)
        End Get
    End Property
    ''' <summary>
    ''' Lists programs as a copy of the shared apmodel with the store's rows merged over it. A store
    ''' row with the same key replaces the shared values only in this copy.
    ''' </summary>
    Public Shared Function GetDataTableProgramm() As DataTable
        ' Working on a copy keeps the store merge out of the shared apmodel table.
        Dim result As DataTable = GetDataTable("apmodel").Copy
        If iXmlProvider.AllowCustom Then
            result.Merge(GetDataTableStore("apmodel", iUserInfo.ApplicationId))
        End If
        Return result
    End Function
    Public Shared Function GetDataViewProgramm(ByVal filterExpression As String, ByVal sort As String) As DataView
        Dim dv As DataView = New DataView()
        With dv
            .Table = GetDataTableProgramm()
            .RowFilter = filterExpression
            .Sort = sort
        End With
        Return dv
    End Function
    ''' <summary>
    ''' Looks for the program in the current application's store first and then in the shared
    ''' apmodel. A program found in neither raises an exception.
    ''' </summary>
    Public Shared Function SelectDataRowProgramm(ByVal pgid As String) As DataRow
        Dim row As DataRow
        row = SelectSingleRecordStore("apmodel", pgid, iUserInfo.ApplicationId)
        If row Is Nothing Then
            row = SelectSingleRecord("apmodel", pgid)
        End If

        If row Is Nothing Then
            Throw New Exception("Can't find the Children with the parent ID:" & pgid & " in apmodel table")
        End If
        Return row
    End Function
    'you can also add lanuage logic as program logic
    Public Shared Function SelectDataRowsLanguage(ByVal filterExpression As String) As DataRow()
        ' Store rows win as a whole: if the store has any matching row, no shared row is returned,
        ' and only an empty result falls back to the shared aplanguageb. When the store is not
        ' custom, both reads hit the same shared table.
        Dim rows As DataRow() = GetDataSetStore.Tables("aplanguageb").Select(filterExpression)
        If rows Is Nothing Or rows.Count = 0 Then
            rows = ModularDataSet.Tables("aplanguageb").Select(filterExpression)
        End If
        Return rows
    End Function
#Region "choose datatable runtime"
    Public Shared Function SelectSingleRecordRunTime(ByVal TableName As String, ByVal ProgramID As String, _
                                                     ByVal key As Object) As DataRow
        Return GetDataTableRunTime(TableName, ProgramID).Rows.Find(key)
    End Function
    Public Shared Function SelectSingleRecordRunTime(ByVal TableName As String, ByVal ProgramID As String, _
                                                     ByVal keys() As Object) As DataRow
        Return GetDataTableRunTime(TableName, ProgramID).Rows.Find(keys)
    End Function
    Public Shared Function SelectRecordsRunTime(ByVal TableName As String, ByVal ProgramID As String, _
                                                ByVal filterExpression As String) As DataRow()
        Return GetDataTableRunTime(TableName, ProgramID).Select(filterExpression)
    End Function
    Public Shared Function SelectRecordsRunTime(ByVal TableName As String, ByVal ProgramID As String, _
                                                ByVal filterExpression As String, ByVal sort As String) As DataRow()
        Return GetDataTableRunTime(TableName, ProgramID).Select(filterExpression, sort)
    End Function
    ''' <summary>
    ''' Picks the table that a runtime read uses. approcess, apmenu and approduct always come from
    ''' the shared set. Other tables come from the store when IsAllowCustom holds for ProgramID, or
    ''' for aplanguageb with no program; everything else is shared. Example: apfield for a program
    ''' present in a custom store's apmodel reads the store's apfield.
    ''' </summary>
    Protected Shared Function GetDataTableRunTime(ByVal TableName As String, ByVal ProgramID As String) As DataTable
        Dim list As String = "approcess,apmenu,approduct,"
        ' The name plus a comma is looked up in the comma-terminated list; for example, "apmenu"
        ' matches "apmenu,".
        If list.Contains(TableName + ",") Then
            Return ModularDataSet.Tables(TableName)
        End If
        ' GetDataSet still falls back to the shared set for a store without customization, so the
        ' aplanguageb case is shared there as well.
        If IsAllowCustom(ProgramID) Or (TableName = "aplanguageb" And ProgramID = "") Then
            Return GetDataSet(iUserInfo.ApplicationId).Tables(TableName)
        End If
        Return ModularDataSet.Tables(TableName)
    End Function
    Public Shared Property [IsUserDefined](Optional ByVal Storeid As String = "") As Boolean
        Get
            ' True when the isuserdefined system setting is "1" or the shared flag has been set.
            ' The flag is one value for the whole process.
            Return SystemSettings.GetSetting("isuserdefined") = "1" Or _IsUserDefined
        End Get
        Set(ByVal value As Boolean)
            _IsUserDefined = value
        End Set
    End Property
    ''' <summary>
    ''' Live views over the table that GetDataTableRunTime picks: edits made through a view change
    ''' the underlying rows.
    ''' </summary>
    Public Shared Function GetDataViewRuntime(ByVal TableName As String, ByVal ProgramID As String, _
                                              ByVal filterExpression As String) As DataView
        Dim dv As DataView = New DataView()
        With dv
            .Table = GetDataTableRunTime(TableName, ProgramID)
            .RowFilter = filterExpression
        End With
        Return dv
    End Function
    Public Shared Function GetDataViewRuntime(ByVal TableName As String, ByVal ProgramID As String, _
                                              ByVal filterExpression As String, ByVal sort As String) As DataView
        Dim dv As DataView = New DataView()
        With dv
            .Table = GetDataTableRunTime(TableName, ProgramID)
            .RowFilter = filterExpression
            .Sort = sort
        End With
        Return dv
    End Function
#End Region
    ''' <summary>
    ''' Views over the shared table after loading it; the filter and sort are DataView expressions.
    ''' </summary>
    Public Shared Function GetDataView(ByVal TableName As String, ByVal filterExpression As String) As DataView
        LoadDataTable(TableName)
        Dim dv As DataView = New DataView()
        With dv
            .Table = _ModularDataSet.Tables(TableName)
            .RowFilter = filterExpression
        End With
        Return dv
    End Function
    Public Shared Function GetDataView(ByVal TableName As String, ByVal filterExpression As String, ByVal sort As String) As DataView
        LoadDataTable(TableName)
        Dim dv As DataView = New DataView()
        With dv
            .Table = _ModularDataSet.Tables(TableName)
            .RowFilter = filterExpression
            .Sort = sort
        End With
        Return dv
    End Function
    ''' <summary>
    ''' For the named tables, passes each row's title key and current name to iMessage.GetTitle and
    ''' writes the result back through the view; other tables are left alone.
    ''' </summary>
    Private Shared Sub ProcessDataView(ByVal dv As DataView, ByVal TableName As String)
        Select LCase(TableName)
            Case "approcess", "apmodel", "apmenu"
                For Each row As DataRowView In dv
                    row.Item("name") = iMessage.GetTitle(row.Item("titlekey"), row.Item("name"))
                Next
            Case "apfield", "apfieldquery"
                For Each row As DataRowView In dv
                    row.Item("fname") = iMessage.GetTitle(row.Item("titlekey1"), row.Item("fname"))
                    row.Item("fnameg") = iMessage.GetTitle(row.Item("titlekey2"), row.Item("fnameg"))
                Next
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Adds a row that was built with NewRow on the same shared table; a row from another table
    ''' raises ArgumentException. The row is Added, so the next save writes the table.
    ''' </summary>
    Public Shared Sub AddRecord(ByVal TableName As String, ByVal row As DataRow)
        LoadDataTable(TableName)
        Dim table As DataTable = _ModularDataSet.Tables(TableName)
        ' Writes lock the table object, the same lock that the saver holds while it copies, writes
        ' and accepts that table.
        SyncLock table
            table.Rows.Add(row)
        End SyncLock
    End Sub
    Public Shared Sub AddRecordStore(ByVal TableName As String, ByVal row As DataRow, ByVal Storeid As String)
        Dim table As DataTable = GetDataSet(Storeid).Tables(TableName)
        SyncLock table
            table.Rows.Add(row)
        End SyncLock
    End Sub
    ''' <summary>
    ''' Adds a row from values in column order. Columns past the end of the array keep their
    ''' defaults, such as "" for the text columns of apfield. Returning inside SyncLock still
    ''' releases the lock.
    ''' </summary>
    Public Shared Function AddRecord(ByVal TableName As String, ByVal values() As Object) As DataRow
        LoadDataTable(TableName)
        Dim table As DataTable = _ModularDataSet.Tables(TableName)
        SyncLock table
            Return table.Rows.Add(values)
        End SyncLock

    End Function
    Public Shared Function AddRecordStore(ByVal TableName As String, ByVal values() As Object, ByVal Storeid As String) As DataRow
        Dim table As DataTable = GetDataSet(Storeid).Tables(TableName)
        SyncLock table
            Return table.Rows.Add(values)
        End SyncLock
    End Function
    ''' <summary>
    ''' Replaces a whole shared row: values holds every column in column order, the key is read from
    ''' it, and the matching row is overwritten. A key with no row raises an exception.
    ''' </summary>
    Public Shared Function UpdateRecord(ByVal TableName As String, ByVal values() As Object) As DataRow
        LoadDataTable(TableName)
        Dim table As DataTable = _ModularDataSet.Tables(TableName)
        Dim pks() As DataColumn = table.PrimaryKey
        Dim keys(pks.Length - 1) As Object
        Dim index As Integer = 0
        For Each col As DataColumn In pks
            ' Key values are taken by column position. Example: key columns at ordinals 0 and 3
            ' with values {F1, x, y, G1} give keys {F1, G1}.
            keys(index) = values(col.Ordinal)
            If col.ReadOnly Or col.AutoIncrement Then
                ' ItemArray leaves a column unchanged where the array holds Nothing, so clearing
                ' read-only or auto-increment key slots keeps the write off those columns. The
                ' caller's array is changed as well.
                values(col.Ordinal) = Nothing
            End If
            index += 1
        Next
        Dim row As DataRow = SelectSingleRecord(TableName, keys)
        If row Is Nothing Then
            Throw New Exception("Can't find original record.Be sure primary key is correct.")
        Else
            SyncLock table
                ' BeginEdit and EndEdit apply all values as one edit, so constraints are checked
                ' once at EndEdit and the row becomes Modified.
                row.BeginEdit()
                row.ItemArray = values
                row.EndEdit()
            End SyncLock
        End If
        Return row
    End Function
    ''' <summary>
    ''' Store version of UpdateRecord, working on the set that GetDataSet picks.
    ''' </summary>
    Public Shared Function UpdateRecordStore(ByVal TableName As String, ByVal values() As Object, ByVal Storeid As String) As DataRow
        Dim table As DataTable = GetDataSet(Storeid).Tables(TableName)
        Dim pks() As DataColumn = table.PrimaryKey
        Dim keys(pks.Length - 1) As Object
        Dim index As Integer = 0
        For Each col As DataColumn In pks
            keys(index) = values(col.Ordinal)
            If col.ReadOnly Or col.AutoIncrement Then
                values(col.Ordinal) = Nothing
            End If
            index += 1
        Next
        Dim row As DataRow = SelectSingleRecordStore(TableName, keys, Storeid)
        If row Is Nothing Then
            Throw New Exception("Can't find original record.Be sure primary key is correct.")
        Else
            SyncLock table
                row.BeginEdit()
                row.ItemArray = values
                row.EndEdit()
            End SyncLock
        End If
        Return row
    End Function
    ''' <summary>
    ''' Marks the row Deleted so the next save leaves it out of the file; a row still in the Added
    ''' state is removed at once. Returns False when the key has no row.
    ''' </summary>
    Public Shared Function DeleteRecord(ByVal TableName As String, ByVal keyvalue As Object) As Boolean
        LoadDataTable(TableName)
        Dim table As DataTable = _ModularDataSet.Tables(TableName)
        Dim row As DataRow = table.Rows.Find(keyvalue)
        If (Not row Is Nothing) Then
            SyncLock table
                row.Delete()
            End SyncLock
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function DeleteRecordStore(ByVal TableName As String, ByVal keyvalue As Object, ByVal Storeid As String) As Boolean
        Dim table As DataTable = GetDataSet(Storeid).Tables(TableName)
        Dim row As DataRow = table.Rows.Find(keyvalue)
        If (Not row Is Nothing) Then
            SyncLock table
                row.Delete()
            End SyncLock
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function DeleteRecord(ByVal TableName As String, ByVal keyvalue() As Object) As Boolean
        LoadDataTable(TableName)
        Dim table As DataTable = _ModularDataSet.Tables(TableName)
        Dim row As DataRow = table.Rows.Find(keyvalue)
        If (Not row Is Nothing) Then
            SyncLock table
                row.Delete()
            End SyncLock
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared Function DeleteRecordStore(ByVal TableName As String, ByVal keyvalue() As Object, ByVal Storeid As String) As Boolean
        Dim table As DataTable = GetDataSet(Storeid).Tables(TableName)
        Dim row As DataRow = table.Rows.Find(keyvalue)
        If (Not row Is Nothing) Then
            SyncLock table
                row.Delete()
            End SyncLock
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Deletes every current row the filter matches. Select returns an empty array, not Nothing,
    ''' when nothing matches, and then nothing is deleted.
    ''' </summary>
    Public Shared Sub DeleteRecords(ByVal TableName As String, ByVal filterExpression As String)
        LoadDataTable(TableName)
        Dim rows() As DataRow
        Dim table As DataTable = _ModularDataSet.Tables(TableName)
        rows = table.Select(filterExpression)
        If (Not rows Is Nothing) Then
            SyncLock table
                For Each row As DataRow In rows
                    row.Delete()
                Next
            End SyncLock
        End If
    End Sub
    Public Shared Sub DeleteRecordsStore(ByVal TableName As String, ByVal filterExpression As String, ByVal Storeid As String)
        Dim rows() As DataRow
        Dim table As DataTable = GetDataSet(Storeid).Tables(TableName)
        rows = table.Select(filterExpression)
        If (Not rows Is Nothing) Then
            SyncLock table
                For Each row As DataRow In rows
                    row.Delete()
                Next
            End SyncLock
        End If
    End Sub
    ''' <summary>
    ''' Copies one program's rows from the shared set into a store set, matching rows by primary key
    ''' through DataSet.Merge.
    ''' </summary>
    Public Shared Sub CopyProgramToStore(ByVal Programid As String, ByVal Storeid As String)
        Dim ds As DataSet = iXmlProvider.GetProgramToDataSetFromModularDataSet(Programid)
        Dim storeds As DataSet = iXmlProvider.GetDataSet(Storeid)
        storeds.Merge(ds)
        For Each dt As DataTable In ds.Tables
            If dt.Rows.Count > 0 AndAlso storeds.Tables.Contains(dt.TableName) Then
                Try
                    ' The copied rows come from shared rows that may already be accepted, so they
                    ' can arrive unchanged and the saver would skip the table. Marking one row
                    ' Modified makes it write the whole table. SetModified throws unless the row
                    ' is unchanged, and that throw is ignored.
                    storeds.Tables(dt.TableName).Rows(0).SetModified()
                Catch ex As Exception
                End Try
            End If
        Next
        ds.Dispose()
    End Sub
#End Region
#Region "process program copy"
    ''' <summary>
    ''' Gathers one program into a new set: its apmodel row, the approcess row its pid points to,
    ''' its apmodelg rows with the apkey rows under each gid, and its apfield and apfieldquery rows.
    ''' Clone copies each table's columns and key but no rows, so ImportRow puts values and row
    ''' state into tables shaped like the shared ones.
    ''' </summary>
    Public Shared Function GetProgramToDataSetFromModularDataSet(ByVal Programid As String) As DataSet
        Dim ProgrammCopyds As New DataSet("ProgrammCopy")
        Dim modelTable As New DataTable, modelGTable As New DataTable
        Dim processTable As New DataTable, fieldTable As New DataTable
        Dim queryTable As New DataTable, keyTable As New DataTable
        Dim pfgid As String
        Dim row As DataRow
        processTable = GetDataTable("approcess").Clone
        modelTable = GetDataTable("apmodel").Clone
        modelGTable = GetDataTable("apmodelg").Clone
        fieldTable = GetDataTable("apfield").Clone
        queryTable = GetDataTable("apfieldquery").Clone
        keyTable = GetDataTable("apkey").Clone
        ProgrammCopyds.Tables.Add(processTable)
        ProgrammCopyds.Tables.Add(modelTable)
        ProgrammCopyds.Tables.Add(modelGTable)
        ProgrammCopyds.Tables.Add(fieldTable)
        ProgrammCopyds.Tables.Add(queryTable)
        ProgrammCopyds.Tables.Add(keyTable)

        'get model programm
        row = SelectSingleRecord("apmodel", Programid)
        modelTable.ImportRow(row)
        pfgid = row.Item("codept")
        ' The process row is found by the program row's pid value.
        row = SelectSingleRecord("approcess", row.Item("pid"))
        processTable.ImportRow(row)
        'get all program logic and object for orig-org
        Dim rows() As DataRow
        ' Filters are built by quoting the id; for example, Programid P1 gives pgid='P1'.
        rows = SelectRecords("apmodelg", "pgid='" & Programid & "'")
        For Each row In rows
            modelGTable.ImportRow(row)
            Dim krows() As DataRow
            ' apkey rows belong to each apmodelg row through parentgid matching its gid.
            krows = SelectRecords("apkey", _
                                       "parentgid='" + row("gid") + "'")
            For Each krow As DataRow In krows
                keyTable.ImportRow(krow)
            Next
        Next
        'get fields and query fields
        rows = SelectRecords("apfield", "pgid='" & Programid & "'")
        For Each row In rows
            fieldTable.ImportRow(row)
        Next
        rows = SelectRecords("apfieldquery", "pgid='" & Programid & "'")
        For Each row In rows
            queryTable.ImportRow(row)
        Next
        Return ProgrammCopyds
    End Function
#End Region
#End Region
#Region "Save Data to Xml Regularly"
    ''' <summary>
    ''' Cached site root with a trailing separator, computed once on first use.
    ''' </summary>
    Private Shared _SavePath As String
    Public Shared ReadOnly Property SavePath() As String
        Get
            If (String.IsNullOrEmpty(_SavePath)) Then
                ' CodeBase names the assembly's original location rather than a shadow copy, so
                ' two GetDirectoryName steps from <root>\bin\<assembly>.dll give <root>.
                Dim ass As System.Reflection.Assembly = _
                    System.Reflection.Assembly.GetAssembly( _
                        GetType(iXmlProvider))
                ' The site root is the folder above bin.
                _SavePath = Path.GetDirectoryName(Path.GetDirectoryName(New Uri(ass.CodeBase).LocalPath))
            End If
            ' A "/" is appended when neither separator ends the path, so callers can concatenate
            ' names such as "xmldata/".
            If (Not _SavePath.EndsWith("/") And Not _SavePath.EndsWith("\")) Then
                _SavePath = _SavePath & "/"
            End If
            Return _SavePath
        End Get
    End Property
    Public Shared ReadOnly Property BaseSchemaFilePath() As String
        Get
            ' The one schema file used for every set, base and store.
            Return Path.Combine(BaseXmlPath, "oismodular.xsd")
        End Get
    End Property

    Public Shared ReadOnly Property BaseXmlPath() As String
        Get
            Return Path.Combine(SavePath, "xmldata")
        End Get
    End Property
    Public Shared ReadOnly Property BaseImportXmlPath() As String
        Get
            ' Drop folder for imports; it is created on first read of the property.
            Dim p As String = Path.Combine(SavePath, "importxml")
            If Not Directory.Exists(p) Then
                Directory.CreateDirectory(p)
            End If
            Return p
        End Get
    End Property
    Public Shared ReadOnly Property StoreImportXmlPath() As String
        Get
            ' Per-application drop folder under importxml. ImportXmlFromDirectory treats each such
            ' subfolder name as a store id.
            Dim p As String = Path.Combine(BaseImportXmlPath, iUserInfo.ApplicationId)
            If Not Directory.Exists(p) Then
                Directory.CreateDirectory(p)
            End If
            Return p
        End Get
    End Property
    ''' <summary>
    ''' A store's folder is xmldata/&lt;store id&gt;. An empty id resolves to the current
    ''' application id, and with no id the base folder is returned. Reading the property creates the
    ''' folder.
    ''' </summary>
    Public Shared ReadOnly Property StoreXmlPath(Optional ByVal _Storeid As String = "") As String
        Get
            If String.IsNullOrEmpty(_Storeid) Then
                _Storeid = iUserInfo.ApplicationId
            End If
            If String.IsNullOrEmpty(_Storeid) Then
                Return BaseXmlPath
            Else
                Dim dirPath As String = Path.Combine(BaseXmlPath, _Storeid)
                If Not Directory.Exists(dirPath) Then
                    Directory.CreateDirectory(dirPath)
                End If
                Return dirPath
            End If
        End Get
    End Property
    ''' <summary>
    ''' Top-level files go to the shared set and each subfolder's files to the store named by that
    ''' folder. The History subfolder holds archived copies and is skipped.
    ''' </summary>
    Public Shared Sub ImportXmlFromDirectory(ByVal ImportXmlDirPath As String)
        Dim Files() As String = Directory.GetFiles(ImportXmlDirPath, "*.xml")
        Dim newfile, historyfile, dirname As String
        ' If an import throws, the error is logged and the file is still archived and deleted, so
        ' the remaining files are imported and it is not picked up again on the next pass.
        For Each f As String In Files
            Try
                ' No store id is passed, so ImportXmlFromDataSet takes its shared-set branch even
                ' when an application id is set.
                ImportXmlFromFile(f)
            Catch ex As Exception
                LogErr("ImportXmlFromDirectory [" & f & "]" & vbNewLine & ex.ToString)
            End Try
            historyfile = Path.Combine(ImportXmlDirPath, "History")
            If Not Directory.Exists(historyfile) Then
                Directory.CreateDirectory(historyfile)
            End If
            ' Archive names get a timestamp prefix with second resolution, and Copy overwrites, so
            ' two imports of the same name within one second keep only the later copy.
            newfile = Now.ToString("yyyyMMddHHmmss") & "_" & Path.GetFileName(f)
            historyfile = Path.Combine(historyfile, newfile)
            File.Copy(f, historyfile, True)
            File.Delete(f)
        Next
        Dim dif As New DirectoryInfo(ImportXmlDirPath)
        Dim tmppath As String
        For Each di As DirectoryInfo In dif.GetDirectories
            dirname = di.Name
            If dirname <> "History" Then
                tmppath = Path.Combine(ImportXmlDirPath, dirname)
                Files = Directory.GetFiles(tmppath, "*.xml")
                For Each f As String In Files
                    Try
                        ' The folder name is passed as the store id. For a store without
                        ' customization, GetDataSet sends the rows to the shared set.
                        ImportXmlFromFile(f, dirname)
                    Catch ex As Exception
                        LogErr("ImportXmlFromDirectory [" & f & "]" & vbNewLine & ex.ToString)
                    End Try
                    historyfile = Path.Combine(tmppath, "History")
                    If Not Directory.Exists(historyfile) Then
                        Directory.CreateDirectory(historyfile)
                    End If
                    newfile = Now.ToString("yyyyMMddHHmmss") & "_" & Path.GetFileName(f)
                    historyfile = Path.Combine(historyfile, newfile)
                    File.Copy(f, historyfile, True)
                    File.Delete(f)
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' ReadSchema mode takes the inline schema from the file, so the imported tables carry their
    ''' own keys. DTDs are prohibited here as in ReadXml.
    ''' </summary>
    Public Shared Sub ImportXmlFromFile(ByVal ImportXmlFilePath As String, Optional ByVal Storeid As String = "")
        Dim importDS As New DataSet
        Dim settings As New XmlReaderSettings()
        settings.DtdProcessing = DtdProcessing.Prohibit
        settings.XmlResolver = Nothing
        Using reader As XmlReader = XmlReader.Create(ImportXmlFilePath, settings)
            importDS.ReadXml(reader, XmlReadMode.ReadSchema)
        End Using

        ImportXmlFromDataSet(importDS, Storeid)
    End Sub
    ''' <summary>
    ''' Applies an imported set to the shared set (empty Storeid) or to a store. A set with aphelp
    ''' is a help package: descriptive columns are copied onto matching rows, and the aphelp rows of
    ''' each imported program replace the existing ones. A set with aptable is handled apart; any
    ''' other set replaces the apmodel rows of its programs and is merged table by table.
    ''' </summary>
    Public Shared Sub ImportXmlFromDataSet(ByVal importDS As DataSet, Optional ByVal Storeid As String = "")
        If String.IsNullOrEmpty(Storeid) Then
            If importDS.Tables.IndexOf("aphelp") > -1 Then
                ' A help package needs approcess, apmodel, apfield and apfieldquery tables, which
                ' are read here and removed below. A missing one raises an exception that the
                ' directory import logs.
                Dim importdtp As DataTable = importDS.Tables("approcess")
                For Each importdr As DataRow In importdtp.Rows
                    Dim dr As DataRow = Nothing
                    Try
                        ' A lookup that throws leaves dr as Nothing, so that import row is
                        ' skipped.
                        dr = SelectSingleRecord("approcess", importdr("pid"))
                    Catch ex As Exception
                    End Try

                    If Not dr Is Nothing Then
                        dr("hplink") = importdr("hplink")
                    End If
                Next

                Dim importdtm As DataTable = importDS.Tables("apmodel")
                For Each importdr As DataRow In importdtm.Rows
                    Dim dr As DataRow = Nothing
                    Try
                        ' SelectDataRowProgramm looks in the current application's store before
                        ' the shared apmodel. It raises for an unknown pgid, and the empty catch
                        ' turns that into a skip.
                        dr = SelectDataRowProgramm(importdr("pgid"))
                    Catch ex As Exception
                    End Try

                    If Not dr Is Nothing Then
                        dr("pgmemo") = importdr("pgmemo")
                        dr("playmemo") = importdr("playmemo")
                    End If
                Next

                Dim importdtf As DataTable = importDS.Tables("apfield")
                For Each importdr As DataRow In importdtf.Rows
                    Dim dr As DataRow = Nothing
                    ' apfield rows are keyed by fid and gid, in that order.
                    Dim pk(1) As Object
                    pk(0) = importdr("fid")
                    pk(1) = importdr("gid")
                    Try
                        dr = SelectSingleRecord("apfield", pk)
                    Catch ex As Exception
                    End Try

                    If Not dr Is Nothing Then
                        dr("fieldtip") = importdr("fieldtip")
                        dr("memo") = importdr("memo")
                    End If
                Next

                Dim importdtq As DataTable = importDS.Tables("apfieldquery")
                For Each importdr As DataRow In importdtq.Rows
                    Dim dr As DataRow = Nothing
                    Dim pk(1) As Object
                    pk(0) = importdr("fid")
                    pk(1) = importdr("gid")
                    Try
                        dr = SelectSingleRecord("apfieldquery", pk)
                    Catch ex As Exception
                    End Try

                    If Not dr Is Nothing Then
                        dr("fieldtip") = importdr("fieldtip")
                        dr("memo") = importdr("memo")
                    End If
                Next
                ' Removing these four tables leaves aphelp and any other tables for the merge
                ' below. importdtm stays usable after removal for the loop that follows.
                importDS.Tables.Remove("apfieldquery")
                importDS.Tables.Remove("apfield")
                importDS.Tables.Remove("apmodel")
                importDS.Tables.Remove("approcess")
                ' Help rows whose pgid2 matches an imported program are deleted before the merge,
                ' so help rows the package no longer has for that program do not stay current.
                For Each importdr As DataRow In importdtm.Rows
                    DeleteRecords("aphelp", "pgid2='" & importdr("pgid") & "'")
                Next
                ' DataSet.Merge adds new rows and updates rows with matching keys in the shared
                ' set.
                Dim ds As DataSet = ModularDataSet()
                ds.Merge(importDS)

            Else
                ' With aptable, apmodel rows whose pgid already exists in the shared apmodel are
                ' deleted from the imported set. The ids are gathered first so that no row is
                ' deleted while the rows are being enumerated.
                If importDS.Tables.IndexOf("aptable") > -1 Then
                    Dim importdtp As DataTable = importDS.Tables("apmodel")
                    Dim pids As New Collections.ArrayList
                    For Each importdr As DataRow In importdtp.Rows
                        If SelectRecords("apmodel", "pgid='" & importdr("pgid") & "'").Length > 0 Then
                            pids.Add(importdr("pgid"))
                        End If
                    Next
                    For Each pid As String In pids
                        Dim dr As DataRow
                        dr = importdtp.Rows.Find(pid)
                        If Not dr Is Nothing Then
                            dr.Delete()
                        End If
                    Next
                    pids = Nothing

                Else
                    ' Programs in the import replace their shared apmodel rows, because the old
                    ' rows are deleted before the merge.
                    If importDS.Tables.Contains("apmodel") Then
                        Dim importdtmodel As DataTable = importDS.Tables("apmodel")
                        For Each importdr As DataRow In importdtmodel.Rows
                            DeleteRecords("apmodel", "pgid='" & importdr("pgid") & "'")
                        Next
                    End If
                    Dim ds As DataSet = ModularDataSet()
                    ds.Merge(importDS)
                    For Each dt As DataTable In importDS.Tables
                        If ds.Tables.Contains(dt.TableName) Then
                            Try
                                ' Marks the first row of each imported table Modified so the saver
                                ' writes the table even when the merge left no pending change.
                                ' SetModified throws for a row that is not unchanged, and Rows(0)
                                ' throws on an empty table; both are ignored.
                                GetDataTable(dt.TableName).Rows(0).SetModified()
                            Catch ex As Exception
                            End Try

                        End If
                    Next
                End If
            End If
        Else
            ' Store version of the help package: apmodel, apfield and apfieldquery are updated in
            ' the store set, and the store's aphelp rows are replaced. approcess is not applied
            ' but must still be present, since it is removed below.
            If importDS.Tables.IndexOf("aphelp") > -1 Then
                Dim importdtm As DataTable = importDS.Tables("apmodel")
                For Each importdr As DataRow In importdtm.Rows
                    Dim dr As DataRow = Nothing
                    Try
                        dr = SelectSingleRecordStore("apmodel", importdr("pgid"), Storeid)
                    Catch ex As Exception
                    End Try

                    If Not dr Is Nothing Then
                        dr("pgmemo") = importdr("pgmemo")
                        dr("playmemo") = importdr("playmemo")
                    End If
                Next

                Dim importdtf As DataTable = importDS.Tables("apfield")
                For Each importdr As DataRow In importdtf.Rows
                    Dim dr As DataRow = Nothing
                    Dim pk(1) As Object
                    pk(0) = importdr("fid")
                    pk(1) = importdr("gid")
                    Try
                        dr = SelectSingleRecordStore("apfield", pk, Storeid)
                    Catch ex As Exception
                    End Try

                    If Not dr Is Nothing Then
                        dr("fieldtip") = importdr("fieldtip")
                        dr("memo") = importdr("memo")
                    End If
                Next

                Dim importdtq As DataTable = importDS.Tables("apfieldquery")
                For Each importdr As DataRow In importdtq.Rows
                    Dim dr As DataRow = Nothing
                    Dim pk(1) As Object
                    pk(0) = importdr("fid")
                    pk(1) = importdr("gid")
                    Try
                        dr = SelectSingleRecordStore("apfieldquery", pk, Storeid)
                    Catch ex As Exception
                    End Try

                    If Not dr Is Nothing Then
                        dr("fieldtip") = importdr("fieldtip")
                        dr("memo") = importdr("memo")
                    End If
                Next
                importDS.Tables.Remove("apfieldquery")
                importDS.Tables.Remove("apfield")
                importDS.Tables.Remove("apmodel")
                importDS.Tables.Remove("approcess")
                For Each importdr As DataRow In importdtm.Rows
                    DeleteRecordsStore("aphelp", "pgid2='" & importdr("pgid") & "'", Storeid)
                Next
                Dim ds As DataSet = GetDataSet(Storeid)
                ds.Merge(importDS)

            Else
                If importDS.Tables.IndexOf("aptable") > -1 Then
                Else
                    If importDS.Tables.Contains("apmodel") Then
                        Dim importdtmodel As DataTable = importDS.Tables("apmodel")
                        For Each importdr As DataRow In importdtmodel.Rows
                            ' As in the shared branch, the store's old apmodel rows for imported
                            ' programs are deleted before the merge.
                            DeleteRecordsStore("apmodel", "pgid='" & importdr("pgid") & "'", Storeid)
                        Next
                    End If
                    Dim ds As DataSet = GetDataSet(Storeid)
                    ds.Merge(importDS)
                    For Each dt As DataTable In importDS.Tables
                        If ds.Tables.Contains(dt.TableName) Then
                            Try
                                ' Same first-row marking as in the shared branch, so the saver
                                ' writes each merged store table.
                                ds.Tables(dt.TableName).Rows(0).SetModified()
                            Catch ex As Exception
                            End Try

                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Import errors are logged here, so the timer pass still goes on to save.
    ''' </summary>
    Private Shared Sub ImportXml()
        Try
            ImportXmlFromDirectory(BaseImportXmlPath)
        Catch ex As Exception
            LogErr(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Splits aplanguageb by lgtype into one file per language under &lt;DirPath&gt;/Languages, the
    ''' same layout that ReadXmlToDataSet reads back.
    ''' </summary>
    Private Shared Sub SaveLanguagB(ByVal tmpDataSet As DataSet, ByVal DirPath As String)
        Dim dtB As DataTable = tmpDataSet.Tables("aplanguageb")

        ' The language list is the shared aplanguageh, also when a store's set is being saved.
        For Each lgh As DataRow In GetDataTable("aplanguageh").Rows
            Dim filePath As String
            Dim lgB As DataTable = New DataTable
            lgB = dtB.Clone
            lgB.TableName = "aplanguageb"
            ' Select returns current rows only, so deleted language rows are left out of the file.
            Dim rows() As DataRow = dtB.Select("lgtype='" + lgh("lgtype") + "'")
            For Each row As DataRow In rows
                lgB.ImportRow(row)
            Next

            filePath = Path.Combine(DirPath, "Languages")
            If Not Directory.Exists(filePath) Then
                Directory.CreateDirectory(filePath)
            End If

            filePath = Path.Combine(DirPath, "Languages/" + lgh.Item("lgtype") + ".xml")
            Dim tmpdsLB As DataSet = New DataSet()
            tmpdsLB.Tables.Add(lgB)
            ' DataSetName becomes the root element of the written file.
            tmpdsLB.DataSetName = "aplanguageb"
            Dim count As Integer = 0
            Dim isSaved As Boolean = False
            ' Up to five attempts: count ends the loop after the fifth failure, and each failure
            ' is logged.
            Do
                Try
                    tmpdsLB.WriteXml(filePath, XmlWriteMode.WriteSchema)
                    isSaved = True
                Catch ex As Exception
                    LogErr("SaveLanguagB" & vbNewLine & ex.Message)
                End Try
                count = count + 1
            Loop Until isSaved Or count = 5
            tmpdsLB.Dispose()
        Next

    End Sub
    Public Shared Sub SaveDataSetAll()
        ' The casts pick the (DataSet, String) overload; a bare Nothing, Nothing would also fit
        ' the timer handler.
        SaveDataSet(CType(Nothing, DataSet), CType(Nothing, String))
    End Sub

    ''' <summary>
    ''' Writes the shared set's changed tables to xmldata.
    ''' </summary>
    Public Shared Sub SaveModularDataSet()
        SaveDataSet(ModularDataSet, BaseXmlPath)
    End Sub
    Public Shared Sub SaveDataSet()
        SaveDataSet(iUserInfo.ApplicationId)
    End Sub

    ''' <summary>
    ''' Writes a store's changed tables to its folder. For a store without customization GetDataSet
    ''' returns the shared set, while the path is still xmldata/&lt;store id&gt;.
    ''' </summary>
    Public Shared Sub SaveDataSet(ByVal Storeid As String)
        Dim p As String = StoreXmlPath(Storeid)
        Dim ds As DataSet = GetDataSet(Storeid)
        iXmlProvider.SaveDataSet(ds, p)
    End Sub

    ''' <summary>
    ''' Writes each table with pending changes to &lt;dirPath&gt;/&lt;table&gt;.xml as a full
    ''' snapshot with its schema, then accepts its changes. aplanguageb goes to per-language files
    ''' instead. A table with no changes is not written.
    ''' </summary>
    Private Shared Sub SaveDataSet(ByVal tmpDataSet As DataSet, ByVal dirPath As String)
        Try
            Dim row As Integer = 0
            Dim tmpds As DataSet = New DataSet()

            If (Not tmpDataSet Is Nothing) Then
                If (Not tmpDataSet.GetChanges() Is Nothing) Then
                    For Each table As DataTable In tmpDataSet.Tables
                        Dim tmptable As DataTable = table.GetChanges()
                        If (Not tmptable Is Nothing) Then
                            If LCase(table.TableName) = "aplanguageb" Then
                                SaveLanguagB(tmpDataSet, dirPath)
                            Else
                                ' Holding the table's lock through copy, write and AcceptChanges
                                ' stops the record helpers, which lock the same table, from adding
                                ' a change in between that AcceptChanges would then mark as saved.
                                SyncLock table
                                    ' The copy lets the table join tmpds, since a DataTable can
                                    ' belong to only one DataSet.
                                    Dim dir As DataTable = table.Copy()
                                    tmpds.Tables.Add(dir)
                                    ' The set name becomes the file's root element, matching the
                                    ' files that AddDataTable creates.
                                    tmpds.DataSetName = table.TableName
                                    Dim isSaved As Boolean = False
                                    row = 0
                                    Do
                                        Try
                                            tmpds.WriteXml(Path.Combine(dirPath, table.TableName + ".xml"), XmlWriteMode.WriteSchema)
                                            isSaved = True
                                            ' AcceptChanges runs only after a successful write, so
                                            ' a table that fails five times keeps its changes and
                                            ' is written again on the next pass.
                                            table.AcceptChanges()
                                        Catch ex As Exception
                                            LogErr("SaveDataSet:DO" & vbNewLine & ex.Message)
                                        End Try
                                        row = row + 1
                                    Loop Until isSaved = True Or row = 5
                                End SyncLock
                            End If

                        End If
                        ' Clearing after each table keeps one table per file and frees tmpds for
                        ' the next copy.
                        tmpds.Tables.Clear()
                    Next
                End If
            End If
        Catch ex As Exception
            LogErr("SaveDataSet(ByVal tmpDataSet As DataSet, ByVal dirPath As String):" & vbNewLine & dirPath & vbNewLine & ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' One pass imports dropped files, saves the shared set, and then saves each cached store.
    ''' </summary>
    Private Shared Sub SaveDataSet(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        Dim tmpDataSet As DataSet = New DataSet()
        Dim tmptable As DataTable = New DataTable()

        Try
            ' System.Timers raises Elapsed on pool threads, so stopping here keeps a slow pass
            ' from overlapping the next one. The Finally block restarts the timer even after an
            ' error.
            _ServiceTimer.Stop()
            ' Import runs first so that imported rows are written in the same pass.
            ImportXml()

            'Save all other xml
            Dim dirPath As String = BaseXmlPath
            ' The shared set is saved before the stores, each to its own folder.
            SaveDataSet(_ModularDataSet, dirPath)

            ' The keys are copied under the lock, so stores added by requests during the pass do
            ' not disturb the enumeration.
            Dim storeids As List(Of String)
            SyncLock _DataSetStores
                storeids = New List(Of String)(_DataSetStores.Keys)
            End SyncLock
            For Each Storeid As String In storeids
                SaveDataSet(Storeid)
            Next
        Catch ex As Exception
            LogErr("SaveDataSet:" & vbNewLine & ex.ToString)
        Finally
            tmptable.Dispose()
            tmpDataSet.Dispose()
            _ServiceTimer.Start()
        End Try

    End Sub


    ''' <summary>
    ''' Appends a framed entry to xmldata/error.txt and also passes the text to iMessage.ErrMsgLog
    ''' under "xml". A failure to open the file propagates to the caller.
    ''' </summary>
    Private Shared Sub LogErr(ByVal err As String)
        Dim errFile As StreamWriter = New StreamWriter(SavePath + "xmldata/error.txt", True)
        Dim msg As String = ""
        msg += "**************************************************" + vbNewLine
        msg += " An error occoured at " & Now().ToString() & "." + vbNewLine
        msg += "Error message is :" & vbNewLine
        msg += err & vbNewLine
        msg += "**************************************************" + vbNewLine
        errFile.WriteLine(msg)
        errFile.Close()
        iMessage.ErrMsgLog(err, "xml")
    End Sub


#End Region
End Class
End Namespace
