' Writes page-definition rows into the apmodelg table for a generated page, and field rows into
' apfield. AddPgid stores the ids, table names and codes in the public fields. It then picks which
' row adders to run from the page-type code. Each list or form adder sets _gid and _formtype
' before calling apfieldSaveKey, which reads them to add one apfield row for each primary-key
' column not already recorded. Report, cube and batch adders write a single apmodelg row only.
' apfieldSaveSel adds apfield rows for a comma-separated list of chosen columns, taking its ids as
' arguments and the form type from the stored apmodelg row.
Imports System.Data
Imports Belneren.Web.Data
Imports Belneren.Web.Message
Public Class addapmodeg
    ''' <summary>
    ''' State shared by AddPgid and the adders. Each list or form adder overwrites _gid and
    ''' _formtype, so after AddPgid they describe the last part written.
    ''' </summary>
    Public _pid, _pgid, _gid, _tbnamem, _tbnames, _formtype, _codept, _codeap As String
    ''' <summary>
    ''' The parameters are untyped Objects, converted to String when assigned to the fields. The
    ''' fields are set before dispatch because every adder reads them. "01"/"06" add a head grid,
    ''' then a head form. "02"/"07" also add a body grid and a body form after those. "03", "04" and
    ''' "05" add one batch, cube or report row. Any other code writes nothing.
    ''' </summary>
    Public Sub AddPgid(ByVal pid, ByVal pgid, ByVal tbnamem, ByVal tbnames, ByVal codeap, ByVal codept)
        _codept = codept
        _codeap = codeap
        _tbnamem = tbnamem
        _tbnames = tbnames
        _pid = pid
        _pgid = pgid
        If _codept = "01" Or _codept = "06" Then
            AddHeadGrid()
            AddHeadForm()
        ElseIf _codept = "02" Or _codept = "07" Then
            AddHeadGrid()
            AddHeadForm()
            AddBodyGrid()
            AddBodyForm()
        ElseIf _codept = "03" Then
            AddBatchJob()
        ElseIf _codept = "04" Then
            AddCubeReport()
        ElseIf _codept = "05" Then
            AddReport()
        End If
    End Sub
    Public Sub AddHeadForm()
        ' The head form row is keyed by _pgid & "f" in column 6, so pgid "P1" gives "P1f". pid and
        ' pgid go in columns 1 and 0, and the remaining columns are filled on the DataRow returned
        ' by the insert.
        Dim Record(27) As Object
        Dim task As DataRow
        For i As Integer = 0 To 27
            Record(i) = Nothing
        Next
        Record(6) = _pgid & "f"
        Record(0) = _pgid
        Record(1) = _pid
        Try

            ' Any exception from AddRecord, the column assignments or apfieldSaveKey is passed on
            ' to the caller.
            task = iXdb.AddRecord("apmodelg", Record)
            task.Item(4) = _tbnamem
            task.Item(7) = "1"
            task.Item(8) = "1"
            task.Item(9) = "1"
            task.Item(11) = "1"
            task.Item(16) = "1"
            task.Item(24) = "1"
            task.Item(25) = "f"
            task.Item(26) = _codeap
            ' Column 27 holds a comma-separated list of part names: the head form lists
            ' bodygrid,bodyform, the head grid headform, the body grid bodyform and the body form
            ' nothing.
            task.Item(27) = "bodygrid,bodyform"
            ' _gid and _formtype must be set before apfieldSaveKey, which uses them as the apfield
            ' key part and to choose the per-type flags. Calling it first would tag the key fields
            ' with the previous part's id and type.
            _gid = _pgid & "f"
            _formtype = "f"
            apfieldSaveKey(_tbnamem)
        Catch ex As Exception
            Throw
        End Try
        Record = Nothing
    End Sub

    ''' <summary>
    ''' Follows the AddHeadForm pattern with suffix "g". Its "1" flags are columns 7, 8, 10, 11, 12,
    ''' 16 and 17 rather than 7, 8, 9, 11, 16 and 24, and it writes "10" into column 23 and "" into
    ''' column 5.
    ''' </summary>
    Public Sub AddHeadGrid()
        Dim Record(27) As Object
        Dim task As DataRow
        For i As Integer = 0 To 27
            Record(i) = Nothing
        Next
        Record(6) = _pgid & "g"
        Record(0) = _pgid
        Record(1) = _pid
        Try
            task = iXdb.AddRecord("apmodelg", Record)
            task.Item(4) = _tbnamem
            task.Item(5) = ""
            task.Item(7) = "1"
            task.Item(8) = "1"
            task.Item(10) = "1"
            task.Item(11) = "1"
            task.Item(12) = "1"
            task.Item(16) = "1"
            task.Item(17) = "1"
            task.Item(23) = "10"
            task.Item(25) = "g"
            task.Item(26) = _codeap
            task.Item(27) = "headform"
            _gid = _pgid & "g"
            _formtype = "g"
            apfieldSaveKey(_tbnamem)
        Catch ex As Exception
            Throw
        End Try
        Record = Nothing
    End Sub

    ''' <summary>
    ''' Body parts use the detail table _tbnames instead of _tbnamem, so their apfield rows come
    ''' from that table's primary key. Suffix "bf"; unlike the head form it leaves column 16 unset.
    ''' </summary>
    Public Sub AddBodyForm()
        Dim Record(27) As Object
        Dim task As DataRow
        For i As Integer = 0 To 27
            Record(i) = Nothing
        Next
        Record(6) = _pgid & "bf"
        Record(0) = _pgid
        Record(1) = _pid
        Try
            task = iXdb.AddRecord("apmodelg", Record)
            task.Item(4) = _tbnames
            task.Item(7) = "1"
            task.Item(8) = "1"
            task.Item(9) = "1"
            task.Item(11) = "1"
            task.Item(24) = "1"
            task.Item(25) = "bf"
            task.Item(26) = _codeap
            task.Item(27) = ""
            _gid = _pgid & "bf"
            _formtype = "bf"
            apfieldSaveKey(_tbnames)
        Catch ex As Exception
            Throw
        End Try
        Record = Nothing
    End Sub

    ''' <summary>
    ''' Suffix "bg" on the detail table. Unlike the head grid, it leaves columns 10 and 16 unset.
    ''' </summary>
    Public Sub AddBodyGrid()
        Dim Record(27) As Object
        Dim task As DataRow
        For i As Integer = 0 To 27
            Record(i) = Nothing
        Next
        Record(6) = _pgid & "bg"
        Record(0) = _pgid
        Record(1) = _pid
        Try
            task = iXdb.AddRecord("apmodelg", Record)
            task.Item(4) = _tbnames
            task.Item(5) = ""
            task.Item(7) = "1"
            task.Item(8) = "1"
            task.Item(11) = "1"
            task.Item(12) = "1"
            task.Item(17) = "1"
            task.Item(23) = "10"
            task.Item(25) = "bg"
            task.Item(26) = _codeap
            task.Item(27) = "bodyform"
            _gid = _pgid & "bg"
            _formtype = "bg"
            apfieldSaveKey(_tbnames)
        Catch ex As Exception
            Throw
        End Try
        Record = Nothing
    End Sub

    ''' <summary>
    ''' Report, cube and batch rows are built entirely in the array before the insert, and they use
    ''' _pgid itself, without a suffix, as the column 6 value. The report row has type "r", "02" in
    ''' column 26, and flags in columns 10, 12 and 13.
    ''' </summary>
    Public Sub AddReport()
        Dim Record(27) As Object
        For i As Integer = 0 To 27
            Record(i) = Nothing
        Next
        Record(0) = _pgid
        Record(1) = _pid
        Record(4) = ""
        Record(6) = _pgid
        Record(25) = "r"
        Record(26) = "02"
        Record(13) = "1"
        Record(10) = "1"
        Record(12) = "1"
        ' Report, cube and batch rows have no Try, so a failed insert reaches the caller, as in
        ' the list and form adders. No apfield rows are made for them.
        iXdb.AddRecord("apmodelg", Record)
        Record = Nothing
    End Sub

    ''' <summary>
    ''' The cube row carries the master table in column 4 and type "tj", the form type that
    ''' apfieldSaveSel checks for its tjcode branch.
    ''' </summary>
    Public Sub AddCubeReport()
        Dim Record(27) As Object
        For i As Integer = 0 To 27
            Record(i) = Nothing
        Next
        Record(0) = _pgid
        Record(1) = _pid
        Record(4) = _tbnamem
        Record(6) = _pgid
        Record(25) = "tj"
        Record(26) = "01"
        Record(10) = "1"
        iXdb.AddRecord("apmodelg", Record)
        Record = Nothing
    End Sub

    ''' <summary>
    ''' The batch row has type "b", "02" in column 26, and flags in columns 9 and 10.
    ''' </summary>
    Public Sub AddBatchJob()
        Dim Record(27) As Object
        For i As Integer = 0 To 27
            Record(i) = Nothing
        Next
        Record(0) = _pgid
        Record(1) = _pid
        Record(4) = ""
        Record(6) = _pgid
        Record(9) = "1"
        Record(10) = "1"
        Record(25) = "b"
        Record(26) = "02"
        iXdb.AddRecord("apmodelg", Record)
        Record = Nothing
    End Sub

    ''' <summary>
    ''' Reads the schema of tbname and, for each primary-key column not yet in apfield under (column
    ''' name, _gid), inserts one apfield row. Record is filled once with defaults and reused; only
    ''' columns 2, 6, 13, 17, 18, 22, 23, 36, 37, 38 and 43 change per column. Failures are
    ''' collected, so every column is tried before a single exception is raised.
    ''' </summary>
    Private Sub apfieldSaveKey(ByVal tbname)
        Dim keyColumn As DataColumn
        Dim er As String
        Dim sz As Integer
        Dim OK As Boolean = True
        Dim XDataType As String
        Dim Record(43) As Object
        ' Lookup key for apfield: column name first, then the part id.
        Dim fieldKey(1) As Object
        ' Sequence counter. It grows by 10 per attempted insert; columns that already exist do not
        ' advance it.
        Dim i As Integer = 0
        Dim dbclass As iMdb = DbSelector.GetDbClass()
        Dim schemaTable As DataTable = dbclass.GetDataTableSchemaOnly(tbname)
        Record(0) = _pid        'pid
        Record(1) = _pgid        'pgid
        Record(3) = ""        'sqlcolumn
        Record(4) = ""        'apgid
        Record(5) = _gid        'sdid
        Record(7) = "01"        '数据采集类型
        Record(8) = "1"        '数据采集标记
        Record(9) = ""               '数据采集序号
        Record(10) = ""      '选择条件
        Record(11) = ""        '默认语句
        Record(12) = "0"        '输入标记
        Record(13) = ""        '输入来源
        Record(14) = "0"        '输入框长度
        Record(15) = Nothing         '输入框行数
        Record(16) = ""      '输入框单位
        Record(17) = "0"        '表格标记
        Record(18) = ""      '表格来源
        Record(19) = ""        '表格校验语句
        Record(20) = ""        '表格默认数据
        Record(21) = ""        '特殊功能
        Record(22) = "0"             '必录标记
        Record(23) = "0"          '网格标记
        Record(24) = ""          '网格宽度
        Record(25) = ""        '列文本
        Record(26) = ""        '文档类型
        Record(27) = ""        '文件名存字段
        Record(28) = ""        '文件目录存字段
        Record(29) = ""        '语系列名
        Record(30) = "0"        '修改标记
        Record(31) = "0"        '增删标记
        Record(32) = ""        '最后更新时间
        Record(33) = ""        '更新人员
        Record(34) = ""        '操作人员
        Record(35) = ""        '更新电脑
        Record(38) = "1"        '字段是否处理标记
        Record(39) = ""        '外键数据库
        Record(40) = ""         '主档名称
        Record(41) = ""        '外键栏位
        Record(42) = ""        '显示栏位
        ' If the schema reports no primary key, the loop does not run, nothing is inserted and no
        ' exception is raised.
        For Each keyColumn In schemaTable.PrimaryKey
            fieldKey(0) = keyColumn.ColumnName
            fieldKey(1) = _gid
            Dim existingField As DataRow = iXdb.SelectSingleRecord("apfield", fieldKey)
            If existingField Is Nothing Then
                Record(2) = keyColumn.ColumnName    '栏位名称
                Record(37) = keyColumn.ColumnName        ' 栏位名称
                ' A three-digit sequence in steps of 10: i = 0, 10, 20 gives "000", "010", "020".
                Record(6) = Right("000" & i.ToString, 3) '栏位序号
                XDataType = schemaTable.Columns(keyColumn.ColumnName).DataType.ToString
                ' Maps the .NET type name to one of four type codes. Boolean counts as "int", and
                ' any other type, such as a byte array, leaves column 36 as Nothing.
                Select Case XDataType
                    Case "System.String", "System.Char", "System.Object", "System.Guid"
                        Record(36) = "string"            '栏位数据类型
                    Case "System.Decimal", "System.Double", "System.Single"
                        Record(36) = "numeric" '栏位数据类型
                    Case "System.DateTime"
                        Record(36) = "date"           '栏位数据类型
                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean"
                        Record(36) = "int"           '栏位数据类型
                    Case Else
                        Record(36) = Nothing           '栏位数据类型
                End Select
                ' Reset to the defaults on every pass, then overridden by _formtype. "g" sets
                ' columns 17, 23, 18, 13 and 22; "bg" only column 23; "f" and "bf" clear column
                ' 38.
                Record(17) = "0"
                Record(23) = "0"
                Record(18) = ""    '表格来源
                Record(13) = ""              '输入来源
                Record(22) = "0"
                Record(38) = "1"                      '字段是否处理标记
                If _formtype = "g" Then
                    Record(17) = "1"
                    Record(23) = "1"
                    Record(18) = "02"
                    Record(13) = "06"
                    Record(22) = "1"
                End If
                If _formtype = "bg" Then
                    Record(23) = "1"
                End If
                If _formtype = "f" Or _formtype = "bf" Then
                    Record(38) = "0"
                End If

                ' MaxLength sorts into 1, 3 or 5: 20 gives 1, 50 gives 3, 100 gives 5. Columns
                ' with no length limit report -1 and so get 1.
                sz = schemaTable.Columns(keyColumn.ColumnName).MaxLength
                If sz <= 30 Then
                    Record(43) = 1
                ElseIf sz > 30 And sz <= 60 Then
                    Record(43) = 3
                ElseIf sz > 60 Then
                    Record(43) = 5
                End If

                ' A ConstraintException adds the column name to er. Any other failure only clears
                ' OK, so it adds no name to the message.
                Try
                    iXdb.AddRecord("apfield", Record)
                Catch ex As ConstraintException
                    er = er & keyColumn.ColumnName & ","
                    OK = False
                Catch ex As Exception
                    OK = False
                End Try
                ' Advances whether or not the insert succeeded, so a failed column still uses up
                ' its sequence number.
                i = i + 10
            End If
        Next
        schemaTable.Dispose()
        Record = Nothing
        ' Raised once, after all columns have been tried. er keeps its trailing comma, e.g.
        ' "ID,CODE," followed by the message, and the calling adder passes it on to AddPgid's
        ' caller.
        If OK = False Then
            Throw New Exception(er & "出现错误，没有保存成功。请确认后，再试一次。")
        End If
    End Sub
    ''' <summary>
    ''' Adds apfield rows under part gid for the columns named in selectedValue. It uses its
    ''' arguments rather than the fields AddPgid sets, so it needs no prior AddPgid call. Errors are
    ''' returned, not thrown: "" means every new column was inserted.
    ''' </summary>
    Public Function apfieldSaveSel(ByVal pid, ByVal pgid, ByVal gid, ByVal tbname, ByVal selectedValue, ByVal tjcode) As String
        Dim fieldName As String
        Dim S As String
        Dim sz As Integer
        Dim OK As Boolean = True
        Dim XDataType As String
        Dim Record(43) As Object
        Dim i As Integer = 0
        Dim SelectList() As String
        Dim fieldKey(1) As Object
        Dim dbclass As iMdb = DbSelector.GetDbClass()
        Dim schemaTable As DataTable = dbclass.GetDataTableSchemaOnly(tbname)
        ' The part's apmodelg row, found by gid; its formtype column selects the per-type flags
        ' below.
        Dim rform As DataRow = iXdb.SelectSingleRecord("apmodelg", gid)
        Record(0) = pid        'pid
        Record(1) = pgid        'pgid
        Record(3) = ""        'sqlcolumn
        Record(4) = ""        'apgid
        Record(5) = gid        'sdid
        Record(7) = "01"        '数据采集类型
        Record(8) = "1"        '数据采集标记
        Record(9) = ""               '数据采集序号
        Record(10) = ""      '选择条件
        Record(11) = ""        '默认语句
        Record(12) = "0"        '输入标记
        Record(13) = ""        '输入来源
        Record(14) = "0"        '输入框长度
        Record(15) = Nothing         '输入框行数
        Record(16) = ""      '输入框单位
        Record(17) = "0"        '表格标记
        Record(18) = ""      '表格来源
        Record(19) = ""        '表格校验语句
        Record(20) = ""        '表格默认数据
        Record(21) = ""        '特殊功能
        Record(22) = "0"             '必录标记
        Record(23) = "0"          '网格标记
        Record(24) = ""          '网格宽度
        Record(25) = ""        '列文本
        Record(26) = ""        '文档类型
        Record(27) = ""        '文件名存字段
        Record(28) = ""        '文件目录存字段
        Record(29) = ""        '语系列名
        Record(30) = "0"        '修改标记
        Record(31) = "0"        '增删标记
        Record(32) = ""        '最后更新时间
        Record(33) = ""        '更新人员
        Record(34) = ""        '操作人员
        Record(35) = ""        '更新电脑
        Record(38) = "1"        '字段是否处理标记
        Record(39) = ""        '外键数据库
        Record(40) = ""         '主档名称
        Record(41) = ""        '外键栏位
        Record(42) = ""        '显示栏位
        ' Names are not trimmed, so "a, b" looks up " b". Each name must be a column of tbname,
        ' since Columns(fieldName) is used unchecked.
        SelectList = Split(selectedValue, ",")
        For Each fieldName In SelectList
            fieldKey(0) = fieldName
            fieldKey(1) = gid
            Dim existingField As DataRow = iXdb.SelectSingleRecord("apfield", fieldKey)
            If existingField Is Nothing Then
                Record(2) = fieldName    '栏位名称
                Record(37) = fieldName        ' 栏位名称
                Record(6) = Right("000" & i.ToString, 3) '栏位序号
                Record(17) = "0"
                Record(23) = "0"
                Record(18) = ""    '表格来源
                Record(13) = ""              '输入来源
                Record(22) = "0"
                Record(38) = "1"                      '字段是否处理标记
                XDataType = schemaTable.Columns(fieldName).DataType.ToString
                Select Case XDataType
                    Case "System.String", "System.Char", "System.Object", "System.Guid"
                        Record(36) = "string"            '栏位数据类型
                    Case "System.Decimal", "System.Double", "System.Single"
                        Record(36) = "numeric" '栏位数据类型
                    Case "System.DateTime"
                        Record(36) = "date"           '栏位数据类型
                    Case "System.Byte", "System.Int16", "System.Int32", "System.Int64", "System.Boolean"
                        Record(36) = "int"           '栏位数据类型
                    Case Else
                        Record(36) = Nothing           '栏位数据类型
                End Select
                ' Only for "tj" rows. tjcode "1" turns on columns 17, 18, 13 and 22; any other
                ' tjcode sets only column 22. This applies to every chosen column, not just keys.
                If rform("formtype") = "tj" Then
                    If tjcode = "1" Then
                        Record(17) = "1"
                        Record(18) = "02"
                        Record(13) = "06"
                        Record(22) = "1"
                    Else
                        Record(17) = "0"
                        Record(18) = ""    '表格来源
                        Record(13) = ""              '输入来源
                        Record(22) = "1"
                    End If
                End If
                ' For list and form types, the apfieldSaveKey overrides apply only when the chosen
                ' column is a primary key; other columns keep the defaults.
                If rform("formtype") = "f" Or rform("formtype") = "bf" Or rform("formtype") = "g" Or rform("formtype") = "bg" Then
                    For Each keyColumn As DataColumn In schemaTable.PrimaryKey
                        If fieldName = keyColumn.ColumnName Then
                            If rform("formtype") = "g" Then
                                Record(17) = "1"
                                Record(23) = "1"
                                Record(18) = "02"
                                Record(13) = "06"
                                Record(22) = "1"
                            End If
                            If rform("formtype") = "bg" Then
                                Record(23) = "1"
                            End If
                            If rform("formtype") = "f" Or rform("formtype") = "bf" Then
                                Record(38) = "0"
                            End If
                        End If
                    Next

                End If
                ' The size class is set only for form types. For other types, column 43 stays
                ' Nothing on every row because nothing else sets it.
                If rform("formtype") = "f" Or rform("formtype") = "bf" Then
                    sz = schemaTable.Columns(fieldName).MaxLength
                    If sz <= 30 Then
                        Record(43) = 1
                    ElseIf sz > 30 And sz <= 60 Then
                        Record(43) = 3
                    ElseIf sz > 60 Then
                        Record(43) = 5
                    End If
                End If
                Try
                    iXdb.AddRecord("apfield", Record)
                Catch ex As ConstraintException
                    S = S & fieldName & ","
                    OK = False
                Catch ex As Exception
                    OK = False
                End Try
                i = i + 10
            End If
        Next
        schemaTable.Dispose()
        Record = Nothing
        ' On failure, the names from constraint failures are returned without their final comma: S
        ' = "A,B," becomes "A,B" before the message. If only other errors occurred, S is still
        ' Nothing, which compares equal to "" in VB, so the plain message is returned.
        If OK = True Then
            Return ""
        Else
            If S = "" Then
                Return "出现错误，没有保存成功。请确认后，再试一次。"
            Else
                Return Left(S, Len(S) - 1) & "出现错误，没有保存成功。请确认后，再试一次。"
            End If


        End If

    End Function
End Class
