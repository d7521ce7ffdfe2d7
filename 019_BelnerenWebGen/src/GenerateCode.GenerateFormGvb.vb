Imports System.Text
Imports Belneren.Web.DataAccess
Imports Belneren.Web.DataAccess.DbSelector
Imports System.Xml

Partial Public Class GenerateCode

#Region "生成表单vb文件Form"
    ''' <summary>
    ''' *************************************************
    ''' 描述:生成表单vb文件
    ''' *************************************************
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GenerateFormGvb(Optional ByVal FileName As String = "generate_G.aspx.vb.txt") As String

        ' Opens the template under the server path as gen\<Language>\<FileName>, by default
        ' generate_G.aspx.vb.txt, for reading only while letting other readers share it. If the
        ' file is missing, the exception is thrown before the Try block, so the Finally below
        ' never runs for it.
        Dim fs As New IO.FileStream(_ServerMapPath & "gen\" & Language & "\" & FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        ' Encoding.Default reads the template in the system's ANSI code page, so a template saved
        ' in a different encoding would come through with garbled non-ASCII text.
        Dim sr As New IO.StreamReader(fs, System.Text.Encoding.Default)
        ' Collects every template line after its placeholders have been substituted; its text is
        ' the method's return value.
        Dim sb_File As New StringBuilder
        ' Everything from here to the end of the loop runs inside Try, so the reader and stream
        ' are closed in Finally even when a metadata lookup or a substitution throws.
        Try
        '第一步:连接数据库,读表结构.取主键值
        Dim dv As New DataView
        ' stbName is the table name returned for the current _gid. It prefixes every column in the
        ' generated SELECT list and WHERE terms, and it also names the FROM table.
        Dim stbName = ModularService.GetTableName(_gid)
        Dim isquery As String = ""

        Dim strLine As String
        ' Gets the data provider for the configured database. Here it is used only to read the
        ' table's schema.
        Dim dp As BaseDataProvider = GetDbClass()

        ' Reads only the schema of _tbname with no rows. Only its PrimaryKey columns are used
        ' below, to build the hpstr column.
        Dim sch As DataTable = dp.GetDataTableSchemaOnly(_tbname)
        Dim ixmlp As iXmlProvider
        ' ParamTables is reused for each metadata query below, so each new SelectRecords call
        ' replaces the rows the previous step read.
        Dim ParamTables As DataRow()

        ixmlp = New iXmlProvider
        '生成GridSQL

        While sr.Peek > -1
            ' Processes the template one line at a time until Peek reports end of stream. A single
            ' line may carry several placeholders, and they are replaced in the order they are
            ' checked.
            strLine = sr.ReadLine
            ' InStr returns 0 when the text is absent, which If treats as False. Any non-zero
            ' position counts as a hit. A replaced line gets a vbCrLf here and another when it is
            ' appended below, so it is followed by an empty line in the output.
            If (InStr(strLine, "{DataSchema}")) Then
                strLine = Replace(strLine, "{DataSchema}", _gid) & vbCrLf
            End If

            ' {ProgID} becomes _pgid. For example, "Dim PID = ""{ProgID}""" with _pgid P01 becomes
            ' "Dim PID = ""P01""" plus the extra line break.
            If (InStr(strLine, "{ProgID}")) Then
                strLine = Replace(strLine, "{ProgID}", _pgid) & vbCrLf
            End If

            ' The placeholder includes its leading apostrophe, so the apostrophe is removed
            ' together with the marker and only the generated control initialisation code is left
            ' on the line.
            If (InStr(strLine, "'{Control Init}")) Then
                Dim drQField As DataRow
                ' Reads the query fields of this _gid from the apfield metadata, sorted by porder,
                ' so controls are initialised in display order.
                ParamTables = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isquery='1'", "porder asc") 'ApField.xml
                For Each drQField In ParamTables
                    ' Only query fields that are shown on screen (isdisplayqr = 1) get
                    ' initialisation code. Hidden query fields get their values assigned in the
                    ' grid SQL code instead.
                    If drQField("isdisplayqr") = "1" Then
                        ' CtrlVBInit is not declared in this method, so anything it already held
                        ' is kept and the new code is appended after it.
                        CtrlVBInit += ControlInit(drQField)
                    End If
                Next

                strLine = Replace(strLine, "'{Control Init}", CtrlVBInit) & vbCrLf
            End If
            ' {GridSql} is replaced by generated VB statements that build the WHERE condition at
            ' run time and then assign the full query to SqlStr. The database type decides which
            ' SQL dialect those statements use.
            If InStr(strLine, "{GridSql}") Then
                ' sqlStr stays empty for a database type other than SqlServer, Oracle or PgSql,
                ' and then the placeholder is simply removed.
                Dim sqlStr As String = ""         'dataset属性的sql属性
                Dim selectList As String = "" 'grid02中一个栏位的sql定义
                Select Case DbSelector.DataBaseType
                    Case DbSelector.DBType.SqlServer
                        ' The generated SELECT always starts with every column of the main table.
                        ' Columns from joined tables and the hpstr column are appended after them.
                        selectList = " select " & stbName & ".*  "
                        Dim fromJoin As String
                        fromJoin = ""
                        Dim Arraymstr As String()
                        ' Joined columns come from displayed apfield rows that name an external
                        ' table (ExTbName not empty), in porder order.
                        ParamTables = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isDisplay='1' and extbname<>''", "porder asc") 'ApField.xml
                        For Each ParamTable As DataRow In ParamTables
                            Dim exTbName As String
                            ' When ExTbName carries an alias, the text after the first " as " is
                            ' used as the qualifier. For example, "Dept as d" with datatextl Name
                            ' yields ",d.Name as d_Name", while a plain "Dept" yields ",Dept.Name
                            ' as Dept_Name".
                            If InStr(ParamTable("ExTbName"), " as ") Then
                                exTbName = Split(ParamTable("ExTbName"), " as ")(1)
                            Else
                                exTbName = ParamTable("ExTbName")
                            End If
                            selectList += "," & exTbName & "." & ParamTable("datatextl") & " as " & exTbName & "_" & ParamTable("datatextl")

                            '连接条件有两个#s,和用户名有关的字段用#s代替与登陆用户名的
                            '查询中的从表过滤条件
                            Arraymstr = Split(ParamTable("JoinConditions"), "@@")
                            ' JoinConditions is split on "@@". Any piece that contains "#s" is
                            ' replaced as a whole by _userid with no space before it, and every
                            ' other piece is appended after one space. The user id is fixed now,
                            ' at generation time, and written into the generated SQL as literal
                            ' text.
                            For Each valstr As String In Arraymstr
                                If InStr(valstr, "#s") Then
                                    fromJoin += _userid
                                Else
                                    fromJoin += " " & valstr
                                End If
                            Next
                        Next

                        Dim hpstr As String = ""
                        Dim pkList As String = ""
                        ' Builds a quoted, comma-separated list of the schema's primary key
                        ' columns. For keys Id and Code the list is 'Id','Code', ready for the in
                        ' (...) filter below.
                        For Each dc As DataColumn In sch.PrimaryKey
                            If pkList = "" Then
                                pkList += "'" & dc.ColumnName & "'"
                            Else
                                pkList += "," & "'" & dc.ColumnName & "'"
                            End If
                        Next
                        ' Reads the apfield rows of the primary key fields, sorted by porder.
                        ' Their FieldType decides how each key value is turned into text inside
                        ' hpstr.
                        ParamTables = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and fid in (" & pkList & ")", "porder asc") 'ApField.xml
                        For Each ParamTable As DataRow In ParamTables
                            ' String and date keys are concatenated directly, and other types are
                            ' first cast to varchar, because SQL Server's + would otherwise try
                            ' numeric addition.
                            If ParamTable("FieldType") = "string" Or ParamTable("FieldType") = "date" Then
                                hpstr += "+'&" & ParamTable("Fid") & "='+" & stbName & "." & ParamTable("Fid")
                            Else
                                hpstr += "+'&" & ParamTable("Fid") & "='+ cast(" & stbName & "." & ParamTable("Fid") & " as varchar)"
                            End If
                        Next
                        ' Substring(3) drops the leading "+'&" of the first term. For keys Id
                        ' (int) then Code (string) the result is ",'Id='+ cast(T.Id as
                        ' varchar)+'&Code='+T.Code as hpstr ", a column holding query-string text
                        ' such as Id=5&Code=A.
                        If hpstr <> "" Then hpstr = ",'" & hpstr.Substring(3, hpstr.Length - 3) & " as hpstr "
                        Dim QueryPageInit As String = "" ' grid02中定义的查询的代码
                        Dim QueryEvent As String = ""
                        Dim pageinit_sql1 As String = ""
                        Dim pageinit_sql2 As String = ""
                        ' The fragments below are kept in separate strings and joined in a fixed
                        ' order at the end. Declarations must come before the code that uses them,
                        ' and hidden values must be assigned before the hidden condition reads
                        ' them.
                        Dim QryDefine As String = ""  '变量定义
                        Dim hideCondiDef As String = "" '隐藏条件定义
                        Dim licenseHide As Boolean = False

                        ' The generated code declares WhereCondition once. Every visible-condition
                        ' fragment appends to it.
                        QryDefine = "Dim WhereCondition as string= """"'為顯示條件定義變量" & vbCrLf



                        ' The same query-field list is read again. Visible fields become optional
                        ' user filters, and hidden ones become mandatory conditions with values
                        ' the code fills in.
                        ParamTables = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isquery='1'", "porder asc") 'ApField.xml
                        For Each ParamTable As DataRow In ParamTables

                            ' isdisplayqr = 1 marks a field that has an on-screen control; any
                            ' other value sends the field to the hidden-condition branch.
                            If ParamTable("isdisplayqr") = "1" Then
                                ' codeft picks the input style. "01" is a single input whose
                                ' comparison is chosen by CodeQR, and "02", "03", "04", "11" and
                                ' "12" produce an equality test on one control. Any other code
                                ' produces no condition for the field.
                                Select Case ParamTable("codeft").ToString
                                    Case "01" '單一輸入
                                        Select Case ParamTable("CodeQR").ToString
                                            Case "01" '等於
                                                ' Both branches put the value between single quotes,
                                                ' so the text generated for string/date fields and
                                                ' for other types differs only in layout.
                                                If ParamTable("fieldtype") = "string" Or ParamTable("fieldtype") = "date" Then
                                                    QueryPageInit += "        '根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                    QueryPageInit += "        If " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                    ' The generated statement appends, for example,
                                                    ' T.Name='O''Neil' and  when the control holds
                                                    ' O'Neil. Replace doubles single quotes so the value
                                                    ' stays inside its SQL literal, and every term ends
                                                    ' with " and ", which the joining code later trims.
                                                    QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & "=" & "'" & """ & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & "' and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "         Else " & vbCrLf
                                                    ' When the control is empty, nothing is added, so an
                                                    ' unfilled filter never restricts the query.
                                                    QueryPageInit += "               WhereCondition+=""""" & vbCrLf
                                                    QueryPageInit += "         end if" & vbCrLf
                                                Else
                                                    QueryPageInit += "        '根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                    QueryPageInit += "        if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & "=" & Chr(39) & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"") " & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "         else " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""""" & vbCrLf
                                                    QueryPageInit += "         end if" & vbCrLf
                                                End If
                                            ' A range uses two controls: fid for the lower bound
                                            ' and end+fid for the upper. The generated If chain
                                            ' emits <= end when only end is filled, >= start when
                                            ' only start is filled, between when both are filled,
                                            ' and nothing when neither is.
                                            Case "02" '大於小於
                                                If ParamTable("fieldtype") = "string" Or ParamTable("fieldtype") = "date" Then
                                                    QueryPageInit += "        '根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                    QueryPageInit += "        if end" & ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " and " & _
                                                                                             ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & " <= " & Chr(39) & Chr(34) & " & Replace(" & "end" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf
                                                    QueryPageInit += "        elseif end" & ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & " >= " & Chr(39) & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "        elseif end" & ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    ' With start A and end M this emits T.Code between
                                                    ' 'A' and 'M' and , with both values having their
                                                    ' single quotes doubled.
                                                    QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & " between " & Chr(39) & """ & Replace(" & _
                                                                                        ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & _
                                                                                        Chr(39) & Chr(34) & " & Replace(" & "end" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "        elseif  end" & ParamTable("fid") & ".IValue" & "=""""" & " and " & _
                                                                                     ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""""" & vbCrLf
                                                    QueryPageInit += "         end if " & vbCrLf & vbCrLf

                                                Else
                                                    QueryPageInit += "        '根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                    QueryPageInit += "        if end" & ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " and " & _
                                                                                            ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & " <= " & Chr(39) & Chr(34) & " & Replace(" & "end" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf
                                                    QueryPageInit += "        elseif end" & ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " and " & _
                                                                                     ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & " >= " & Chr(39) & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "        elseif end" & ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & " between " & Chr(39) & Chr(34) & " & Replace(" & _
                                                                                        ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & _
                                                                                        Chr(39) & Chr(34) & " & Replace(" & "end" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "        elseif  end" & ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " and " & _
                                                                                     ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += "               WhereCondition+=""""" & vbCrLf
                                                    QueryPageInit += "         end if " & vbCrLf
                                                End If
                                            ' Like wraps the value as '%value%', so it matches
                                            ' anywhere in the column. Any CodeQR other than 01, 02
                                            ' or 08 emits nothing.
                                            Case "08" 'like
                                                QueryPageInit += "        '根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                QueryPageInit += "        if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & " like " & Chr(39) & "%" & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & "%" & Chr(39) & " and " & Chr(34) & vbCrLf

                                                QueryPageInit += "         else " & vbCrLf
                                                QueryPageInit += "               WhereCondition+=""""" & vbCrLf
                                                QueryPageInit += "         end if" & vbCrLf
                                        End Select
                                    ' These input codes generate the same optional equality test
                                    ' on a single control as CodeQR 01.
                                    Case "02", "03", "04", "11", "12" 'between and >= <=
                                        QueryPageInit += "        '根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                        If ParamTable("fieldtype") = "string" Or _
                                            ParamTable("fieldtype") = "date" Then

                                            QueryPageInit += "        if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                            QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & "=" & "'" & """ & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & "' and " & Chr(34) & vbCrLf
                                            QueryPageInit += "         else " & vbCrLf
                                            QueryPageInit += "               WhereCondition+=""""" & vbCrLf
                                            QueryPageInit += "         end if" & vbCrLf
                                        Else
                                            QueryPageInit += "        if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                            QueryPageInit += "               WhereCondition+=""" & stbName & "." & ParamTable("fid") & "=" & Chr(39) & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"") " & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf
                                            QueryPageInit += "         else " & vbCrLf
                                            QueryPageInit += "               WhereCondition+=""""" & vbCrLf
                                            QueryPageInit += "         end if" & vbCrLf
                                        End If
                                End Select

                            Else
                                '新建个隐藏的控件中定条件
                                If licenseHide = False Then
                                    ' HideCondition is declared in the generated code only once,
                                    ' for the first hidden field. licenseHide prevents a duplicate
                                    ' Dim when more fields are hidden.
                                    hideCondiDef += "'為隱藏條件定義變量" & vbCrLf
                                    hideCondiDef += "Dim HideCondition as string=""""" & vbCrLf

                                    ' 由于是隐藏控件所以不加控件名
                                    licenseHide = True

                                End If

                                Dim HiddenFieldName As String
                                ' Concatenating with "" turns the field id into a String. The
                                ' hidden control is addressed by that id in the generated code.
                                HiddenFieldName = ParamTable("fid") & ""
                                ' CodeDF chooses how the hidden control gets its value before it
                                ' is used as a condition. Each case overwrites QueryEvent rather
                                ' than appending to it, so with an unmatched CodeDF the text from
                                ' the previous hidden field is reused.
                                Select Case ParamTable("CodeDF").ToString
                                    Case "01"
                                        QueryEvent = HiddenFieldName & ".iValue = _userid + vbCrLf"

                                    Case "02"
                                        ' Case 02 copies the value of the control named in
                                        ' definedf into the hidden control.
                                        QueryEvent = HiddenFieldName & ".iValue" & "=" & ParamTable("definedf") & ".iValue" & vbCrLf

                                    Case "03"
                                        ' Cases 03, 04 and 05 fill the hidden control from
                                        ' iDateFunctions with today, this month or this year.
                                        QueryEvent = HiddenFieldName & ".iValue =" & "iDateFunctions.Today()" & vbCrLf

                                    Case "04"
                                        QueryEvent = HiddenFieldName & ".iValue =" & "iDateFunctions.thisMonth()" & vbCrLf

                                    Case "05"
                                        QueryEvent = HiddenFieldName & ".iValue =" & "iDateFunctions.thisYear()" & vbCrLf

                                    Case "dc" '定常
                                        ' For dc, definedf is written as a raw expression, so any
                                        ' quotes a string constant needs must already be in the
                                        ' metadata.
                                        QueryEvent = HiddenFieldName & ".iValue" & " = " & ParamTable("definedf") & vbCrLf

                                    Case "ds"
                                        ' For ds, the generated code runs the SQL in definedf
                                        ' (passed through TrueSqlString and written as a string
                                        ' literal), puts the first column of the first row into
                                        ' the control if a row exists, then closes the reader and
                                        ' disconnects.
                                        QueryEvent = "Dim " & HiddenFieldName & "DefineSQL as String" & vbCrLf
                                        QueryEvent += "Dim " & HiddenFieldName & "DB as DataAccess.BaseDataProvider=dbSelector.GetDbClass()" & vbCrLf
                                        QueryEvent += HiddenFieldName & "DefineSQL = " & Chr(34) & TrueSqlString(ParamTable("definedf")) & Chr(34) & vbCrLf
                                        QueryEvent += "Dim " & HiddenFieldName & "Reader as SqlDataReader=" & HiddenFieldName & "DB.GetDataReader(" & HiddenFieldName & "DefineSQL)" & vbCrLf
                                        QueryEvent += " if " & HiddenFieldName & "Reader.read() then " & vbCrLf
                                        QueryEvent += HiddenFieldName & ".iValue = " & HiddenFieldName & "reader(0)" & vbCrLf
                                        QueryEvent += " end if " & vbCrLf
                                        QueryEvent += HiddenFieldName & "reader.close()" & vbCrLf
                                        QueryEvent += HiddenFieldName & "DB.disconnect()" & vbCrLf


                                    Case "dh"
                                        ' For dh, the generated code asks iAutoID.Gethid for a
                                        ' value, passing the first comma-separated item of
                                        ' definedf and the current day with every "/" removed.
                                        QueryEvent = " Dim " & HiddenFieldName & "Autoid As New iAutoID()" & vbCrLf

                                        QueryEvent += HiddenFieldName & ".iValue = " & HiddenFieldName & "Autoid.Gethid(Split(" & Chr(34) & ParamTable("definedf") & Chr(34) & ", " & Chr(34) & "," & Chr(34) & ")(0), Replace(iDateFunctions.thisDay(), " & Chr(34) & "/" & Chr(34) & ", """"))" & vbCrLf

                                End Select

                                ' pageinit_sql1 gathers every hidden field's assignment code, each
                                ' preceded by a comment line, in porder order.
                                pageinit_sql1 += "'給隱藏控件" & ParamTable("fid") & "賦值" & vbCrLf

                                pageinit_sql1 += QueryEvent & vbCrLf
                                ' Each hidden field adds a mandatory quoted equality term ending
                                ' in " and " to HideCondition. The term is built only after the
                                ' assignment code above has given the control its value.
                                pageinit_sql2 += "HideCondition+=""" & stbName & "." & ParamTable("fid") & "=" & "'" & """ & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & "' and " & Chr(34) & vbCrLf


                            End If

                        Next
                        ' With visible filters but no hidden ones, the generated code trims the
                        ' trailing " and " (5 characters) and prefixes " where ", for example "
                        ' where T.A='1'". If no filter was filled in, WhereCondition stays empty
                        ' and no WHERE clause is added.
                        Dim joinSql As String = ""
                        If QueryPageInit <> "" And pageinit_sql2 = "" Then
                            joinSql += "if Wherecondition<>"""" then " & vbCrLf
                            joinSql += "      Wherecondition="" where ""+left(Wherecondition,len(Wherecondition)-5)" & vbCrLf
                            joinSql += "end if" & vbCrLf
                        End If

                        ' With hidden conditions, only HideCondition is trimmed. WhereCondition
                        ' keeps its trailing " and ", so "T.A='1' and " plus "T.Owner='u'" gives "
                        ' where T.A='1' and T.Owner='u'", and with no visible filter it gives "
                        ' where T.Owner='u'".
                        If pageinit_sql2 <> "" Then
                            joinSql += "HideCondition=Left(HideCondition, Len(HideCondition) - 5)" & vbCrLf
                            joinSql += "if Wherecondition<>"""" then " & vbCrLf
                            joinSql += "      Wherecondition="" where ""+Wherecondition+ HideCondition" & vbCrLf
                            joinSql += "else" & vbCrLf
                            joinSql += "      Wherecondition="" where ""+HideCondition" & vbCrLf
                            joinSql += " end if" & vbCrLf
                        End If

                        '进行字段的拼
                        selectList = "    SqlStr =" & Chr(34) & selectList & hpstr & " from " & stbName & fromJoin & " " & """+Wherecondition"

                        ' The generated lines run in this order: declarations, visible filters,
                        ' hidden declaration, hidden assignments, hidden terms, joining, and
                        ' finally SqlStr. SqlStr is the select list, hpstr, the FROM table, the
                        ' joins and then the run-time WhereCondition, for example " select T.*
                        ' ,d.Name as d_Name,'Id='+... as hpstr  from T left join ...
                        ' "+Wherecondition.
                        sqlStr = QryDefine & QueryPageInit & hideCondiDef & pageinit_sql1 & pageinit_sql2 & joinSql & selectList & vbCrLf

                    ' Oracle and PostgreSQL use || for concatenation. Joined tables are listed
                    ' after the main table in FROM, and their join conditions are moved into the
                    ' WHERE clause.
                    Case DBType.Oracle, DBType.PgSql '同為 || 連接字串, from 表,外表 where 連接條件
                        Dim fromJoin As String
                        Dim Arraymstr As String()
                        Dim tablelist As String = ""
                        Dim jsons As String = ""

                        selectList = " select " & stbName & ".*  "
                        ParamTables = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isDisplay='1' and extbname<>''", "porder asc") 'ApField.xml
                        For Each ParamTable As DataRow In ParamTables
                            Dim exTbName As String
                            If InStr(ParamTable("ExTbName"), " as ") Then
                                exTbName = Split(ParamTable("ExTbName"), " as ")(1)
                            Else
                                exTbName = ParamTable("ExTbName")
                            End If

                            ' tablelist collects ",alias" for each joined field. The same alias
                            ' rule applies, so "Dept as d" adds ",d" to FROM.
                            tablelist += "," & exTbName
                            selectList += "," & exTbName & "." & ParamTable("datatextl") & " as " & exTbName & "_" & ParamTable("datatextl")
                            '连接条件有两个#s,和用户名有关的字段用#s代替与登陆用户名的

                            Dim tempstr As String = ""
                            ' For each joined field, the "@@" pieces are assembled as in the SQL
                            ' Server branch, with "#s" pieces replaced by _userid at generation
                            ' time. The finished condition is then added to jsons followed by "
                            ' and ".
                            Arraymstr = Split(ParamTable("JoinConditions"), "@@")
                            For Each valstr As String In Arraymstr
                                If InStr(valstr, "#s") Then
                                    tempstr += _userid
                                Else
                                    tempstr += " " & valstr
                                End If
                            Next
                            jsons += tempstr & " and "
                        Next

                        Dim hpstr As String = ""
                        Dim pkList As String = ""

                        For Each dc As DataColumn In sch.PrimaryKey
                            If pkList = "" Then
                                pkList += "'" & dc.ColumnName & "'"
                            Else
                                pkList += "," & "'" & dc.ColumnName & "'"
                            End If
                        Next

                        ParamTables = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and fid in (" & pkList & ")", "porder asc") 'ApField.xml
                        For Each ParamTable As DataRow In ParamTables
                            If ParamTable("FieldType") = "string" Or ParamTable("FieldType") = "date" Then
                                hpstr += "||'&" & ParamTable("Fid") & "='||" & stbName & "." & ParamTable("Fid")
                            Else
                                ' Non-text keys are converted for || concatenation: PostgreSQL
                                ' uses cast(... as varchar) and Oracle uses to_char(...).
                                hpstr += "||'&" & ParamTable("Fid") & "='|| " & IIf(DbSelector.DataBaseType = DBType.PgSql, "cast(" & stbName & "." & ParamTable("Fid") & " as varchar)", "to_char(" & stbName & "." & ParamTable("Fid") & ")")
                            End If
                        Next

                        ' Here Substring(3) removes only "||'", so the first key keeps its
                        ' ampersand. For keys Id then Code the result is
                        ' ",'&Id='||to_char(T.Id)||'&Code='||T.Code as hpstr " on Oracle.
                        If hpstr <> "" Then hpstr = ",'" & hpstr.Substring(3, hpstr.Length - 3) & " as hpstr "
                        Dim QueryPageInit As String = ""
                        Dim QueryEvent As String = ""
                        Dim pageinit_sql1 As String = ""
                        Dim pageinit_sql2 As String = ""
                        Dim QryDefine As String = ""  '变量定义
                        Dim hideCondiDef As String = ""
                        Dim licenseHide As Boolean = False

                        ' The visible-filter code generated below matches the SQL Server branch,
                        ' with less indentation. Each term again ends with " and ".
                        QryDefine = "Dim WhereCondition as string= """"'為顯示條件定義變量" & vbCrLf
                        ParamTables = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isquery='1'", "porder asc") 'ApField.xml
                        For Each ParamTable As DataRow In ParamTables
                            ' A field with an on-screen control becomes an optional filter;
                            ' otherwise it is treated as a hidden mandatory condition.
                            If ParamTable("isdisplayqr") = "1" Then
                                Select Case ParamTable("codeft").ToString
                                    Case "01" '單一輸入
                                        Select Case ParamTable("CodeQR").ToString
                                            Case "01" '等於
                                                If ParamTable("fieldtype") = "string" Or ParamTable("fieldtype") = "date" Then
                                                    QueryPageInit += "'根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                    QueryPageInit += "if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                    QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & "=" & "'" & """ & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & "' and " & Chr(34) & vbCrLf

                                                    QueryPageInit += " else " & vbCrLf
                                                    QueryPageInit += " WhereCondition+=""""" & vbCrLf
                                                    QueryPageInit += " end if" & vbCrLf
                                                Else
                                                    QueryPageInit += "'根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                    QueryPageInit += "if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & "=" & Chr(39) & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"") " & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf
                                                    QueryPageInit += " else " & vbCrLf
                                                    QueryPageInit += " WhereCondition+=""""" & vbCrLf
                                                    QueryPageInit += " end if" & vbCrLf
                                                End If
                                            Case "02" '大於小於
                                                If ParamTable("fieldtype") = "string" Or ParamTable("fieldtype") = "date" Then
                                                    QueryPageInit += "'根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                    ' The range again reads end+fid as the upper bound
                                                    ' and fid as the lower, choosing <=, >= or between
                                                    ' depending on which of the two controls hold text.
                                                    QueryPageInit += "if end" & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " and " & _
                                                                              ParamTable("fid") & ".IValue=" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                    QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & " <= " & Chr(39) & """ & Replace(" & "end" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "elseif end" & ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                    QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & " >= " & Chr(39) & """ & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "elseif end" & ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                    QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & " between " & Chr(39) & """ & Replace(" & _
                                                                                     ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & _
                                                                                     Chr(39) & Chr(34) & " & Replace(" & "end" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "elseif  end" & ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += " WhereCondition+=""""" & vbCrLf
                                                    QueryPageInit += " end if " & vbCrLf & vbCrLf

                                                Else
                                                    QueryPageInit += "'根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                    QueryPageInit += "if end" & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " and " & _
                                                                              ParamTable("fid") & ".IValue=" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                    QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & " <= " & Chr(39) & Chr(34) & " & Replace(" & "end" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf
                                                    QueryPageInit += "elseif end" & ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                    QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & " >= " & Chr(39) & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "elseif end" & ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                    QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & " between " & Chr(39) & Chr(34) & " & Replace(" & _
                                                                                    ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & _
                                                                                    Chr(39) & Chr(34) & " & Replace(" & "end" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf

                                                    QueryPageInit += "elseif  end" & ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " and " & _
                                                                                    ParamTable("fid") & ".IValue" & "=" & Chr(34) & Chr(34) & " then " & vbCrLf
                                                    QueryPageInit += " WhereCondition+=""""" & vbCrLf
                                                    QueryPageInit += " end if " & vbCrLf
                                                End If
                                            ' Like matches the value anywhere in the column by
                                            ' wrapping it in % on both sides.
                                            Case "08" 'like 
                                                QueryPageInit += "'根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                                QueryPageInit += "if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                                QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & " like " & Chr(39) & "%" & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & "%" & Chr(39) & " and " & Chr(34) & vbCrLf

                                                QueryPageInit += " else " & vbCrLf
                                                QueryPageInit += " WhereCondition+=""""" & vbCrLf
                                                QueryPageInit += " end if" & vbCrLf
                                        End Select
                                    ' These input codes produce the same single-control equality
                                    ' test as CodeQR 01.
                                    Case "02", "03", "04", "11", "12" 'between and >= <=
                                        QueryPageInit += "'根據" & ParamTable("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                        If ParamTable("fieldtype") = "string" Or _
                                            ParamTable("fieldtype") = "date" Then
                                            QueryPageInit += "if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                            QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & "=" & "'" & """ & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & "' and " & Chr(34) & vbCrLf

                                            QueryPageInit += " else " & vbCrLf
                                            QueryPageInit += " WhereCondition+=""""" & vbCrLf
                                            QueryPageInit += " end if" & vbCrLf
                                        Else
                                            QueryPageInit += "if " & ParamTable("fid") & ".IValue<>" & Chr(34) & Chr(34) & " then " & vbCrLf

                                            QueryPageInit += " WhereCondition+=""" & stbName & "." & ParamTable("fid") & "=" & Chr(39) & Chr(34) & " & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"") " & " & " & Chr(34) & Chr(39) & " and " & Chr(34) & vbCrLf
                                            QueryPageInit += " else " & vbCrLf
                                            QueryPageInit += " WhereCondition+=""""" & vbCrLf
                                            QueryPageInit += " end if" & vbCrLf
                                        End If
                                End Select
                            Else
                                '新建个隐藏的控件中定条件
                                If licenseHide = False Then
                                    ' The HideCondition declaration is emitted once, for the first
                                    ' hidden field only.
                                    hideCondiDef += "'為隱藏條件定義變量" & vbCrLf
                                    hideCondiDef += "Dim HideCondition as string=""""" & vbCrLf

                                    ' 由于是隐藏控件所以不加控件名
                                    licenseHide = True

                                End If

                                Dim HiddenFieldName As String
                                HiddenFieldName = ParamTable("fid") & ""
                                ' In this branch the roles are swapped. pageinit_sql2 holds the
                                ' current hidden field's assignment code and is reset by each
                                ' matched case, while QueryEvent accumulates the HideCondition
                                ' terms.
                                Select Case ParamTable("CodeDF").ToString
                                    Case "01"
                                        pageinit_sql2 = HiddenFieldName & ".iValue = _userid + vbCrLf"

                                    Case "02"
                                        pageinit_sql2 = HiddenFieldName & ".iValue" & "=" & ParamTable("definedf") & ".iValue" & vbCrLf

                                    Case "03"
                                        ' The date cases create a separate iDateFunctions instance
                                        ' per hidden field, named fid+"Date", so several hidden
                                        ' date fields do not clash.
                                        pageinit_sql2 = " Dim " & HiddenFieldName & "Date As New iDateFunctions()" & vbCrLf
                                        pageinit_sql2 += HiddenFieldName & ".iValue =" & HiddenFieldName & "Date.Today()" & vbCrLf

                                    Case "04"
                                        pageinit_sql2 = " Dim " & HiddenFieldName & "Date As New iDateFunctions()" & vbCrLf
                                        pageinit_sql2 += HiddenFieldName & ".iValue =" & HiddenFieldName & "Date.thisMonth()" & vbCrLf

                                    Case "05"
                                        pageinit_sql2 = " Dim " & HiddenFieldName & "Date As New iDateFunctions()" & vbCrLf
                                        pageinit_sql2 += HiddenFieldName & ".iValue =" & HiddenFieldName & "Date.thisYear()" & vbCrLf

                                    Case "dc" '定常
                                        pageinit_sql2 = HiddenFieldName & ".iValue" & " = " & ParamTable("definedf") & vbCrLf

                                    Case "ds"
                                        pageinit_sql2 = "Dim " & HiddenFieldName & "DefineSQL as String" & vbCrLf
                                        pageinit_sql2 += "Dim " & HiddenFieldName & "DB as DataAccess.BaseDataProvider=dbSelector.GetDbClass()" & vbCrLf
                                        pageinit_sql2 += HiddenFieldName & "DefineSQL = " & Chr(34) & TrueSqlString(ParamTable("definedf")) & Chr(34) & vbCrLf
                                        ' The generated reader is typed as IDataReader here,
                                        ' because the provider in this branch is not SQL Server.
                                        pageinit_sql2 += "Dim " & HiddenFieldName & "Reader as IDataReader=" & HiddenFieldName & "DB.GetDataReader(" & HiddenFieldName & "DefineSQL)" & vbCrLf
                                        pageinit_sql2 += " if " & HiddenFieldName & "Reader.read() then " & vbCrLf
                                        pageinit_sql2 += HiddenFieldName & ".iValue = " & HiddenFieldName & "reader(0)" & vbCrLf
                                        pageinit_sql2 += " end if " & vbCrLf
                                        pageinit_sql2 += HiddenFieldName & "reader.close()" & vbCrLf
                                        pageinit_sql2 += HiddenFieldName & "DB.disconnect()" & vbCrLf

                                    Case "dh"
                                        pageinit_sql2 = " Dim " & HiddenFieldName & "Autoid As New iAutoID()" & vbCrLf
                                        pageinit_sql2 += " Dim " & HiddenFieldName & "Date As New iDateFunctions()" & vbCrLf
                                        ' For dh, the generated code passes Gethid the first
                                        ' comma-separated item of definedf and the current day
                                        ' from the field's own iDateFunctions instance, with every
                                        ' "/" removed.
                                        pageinit_sql2 += HiddenFieldName & ".iValue = " & HiddenFieldName & "Autoid.Gethid(Split(" & Chr(34) & ParamTable("definedf") & Chr(34) & ", " & Chr(34) & "," & Chr(34) & ")(0), Replace(" & HiddenFieldName & "Date.thisDay(), " & Chr(34) & "/" & Chr(34) & ", """"))" & vbCrLf


                                End Select

                                pageinit_sql1 += "'給隱藏控件" & ParamTable("fid") & "賦值" & vbCrLf

                                ' This appends the current field's assignment code to the
                                ' accumulated assignments before the next field resets
                                ' pageinit_sql2.
                                pageinit_sql1 += pageinit_sql2 & vbCrLf
                                ' QueryEvent gathers one quoted equality term per hidden field,
                                ' each ending with " and ".
                                QueryEvent += "HideCondition+=""" & stbName & "." & ParamTable("fid") & "=" & "'" & """ & Replace(" & ParamTable("fid") & ".iValue, ""'"", ""''"")" & " & " & Chr(34) & "' and " & Chr(34) & vbCrLf


                            End If
                        Next

                        Dim joinSql As String = ""
                        ' With visible filters only, the generated code trims the trailing " and
                        ' ". If no filter is filled in, it uses "1=1" so that the WHERE clause
                        ' written below always has a condition.
                        If QueryPageInit <> "" And QueryEvent = "" Then
                            joinSql += "If Wherecondition<>" & Chr(34) & Chr(34) & " Then " & vbCrLf
                            joinSql += "    Wherecondition=left(Wherecondition,len(Wherecondition)-5)" & vbCrLf
                            joinSql += "Else" & vbCrLf
                            joinSql += "    Wherecondition=""1=1""" & vbCrLf
                            joinSql += "End if" & vbCrLf
                        End If

                        ' With hidden terms, only HideCondition is trimmed and appended to the
                        ' untrimmed WhereCondition, as in the SQL Server branch.
                        If QueryEvent <> "" Then
                            joinSql += "HideCondition=Left(HideCondition, Len(HideCondition) - 5)" & vbCrLf
                            joinSql += "if Wherecondition<>" & Chr(34) & Chr(34) & " then " & vbCrLf
                            joinSql += "      Wherecondition=Wherecondition+ HideCondition" & vbCrLf
                            joinSql += "else" & vbCrLf
                            joinSql += "     Wherecondition=HideCondition" & vbCrLf
                            joinSql += " end if" & vbCrLf
                        End If

                        ' With no filters of either kind, the join conditions alone form the WHERE
                        ' clause. Left(..., Length - 4) removes the final "and " and leaves the
                        ' space, so "  d.id=T.deptid and " becomes " Where   d.id=T.deptid ". With
                        ' no join conditions, jsons is just a space.
                        If QueryPageInit = "" And QueryEvent = "" Then
                            If jsons = "" Then
                                jsons = " "
                            Else
                                jsons = " Where " & Left(jsons, jsons.Length - 4)
                            End If
                        Else
                            ' When filters exist, the join conditions keep their trailing " and "
                            ' so the run-time WhereCondition can follow them, for example " Where
                            ' d.id=T.deptid and T.A='1'". Without join conditions the clause is "
                            ' Where " followed directly by WhereCondition.
                            If jsons = "" Then
                                jsons = " Where "
                            Else
                                jsons = " Where " & jsons
                            End If
                        End If

                        ' The FROM list is the main table followed by each joined alias. jsons
                        ' then opens the WHERE clause, and the generated code appends
                        ' WhereCondition at run time.
                        selectList = "    SqlStr =" & Chr(34) & selectList & hpstr & " from " & stbName & tablelist & fromJoin & " " & jsons & """ +Wherecondition" & vbCrLf

                        ' Hidden assignments come before the HideCondition terms that read the
                        ' hidden controls, and the joining code comes before SqlStr uses
                        ' WhereCondition.
                        sqlStr = QryDefine & QueryPageInit & hideCondiDef & pageinit_sql1 & QueryEvent & joinSql & selectList & vbCrLf

                End Select

                ' Replaces the marker with the whole generated block, which spans several lines,
                ' so it ends up in place of the template line's placeholder.
                strLine = Replace(strLine, "{GridSql}", sqlStr) & vbCrLf
            End If
            ' Every template line, changed or not, is copied in its original order and followed by
            ' a line break.
            sb_File.Append(strLine & vbCrLf)
        End While
        ' These lines only drop the local references to the metadata rows and the schema table
        ' once the loop has finished.
        ParamTables = Nothing
        sch = Nothing
        Finally
            ' The reader is closed before the underlying stream, and both close whether generation
            ' succeeded or threw.
            sr.Close()
            fs.Close()
        End Try
        ' Returns the complete generated code-behind text. The caller decides where it is written.
        Return sb_File.ToString
    End Function
#End Region


End Class
