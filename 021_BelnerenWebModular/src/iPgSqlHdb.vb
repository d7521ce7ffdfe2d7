Imports System.Collections.Specialized
Imports Npgsql
Imports Belneren.Web.DataAccess
''' <summary>
''' PostgreSQL implementation of iProvider that builds grid and tree SQL from the apfield and apkey
''' metadata rows, and hands SQL text to the BatchService table for later execution.
''' </summary>
Public Class iPgSqlHdb
    Inherits iProvider
    ''' <summary>
    ''' Shared by every instance, so SendMessage reads the highest batch id and inserts the next one
    ''' for one caller at a time within this application.
    ''' </summary>
    Public Shared lockObject As New Object()

    ''' <summary>
    ''' Only forwards to the base property. GenerateGridSQL sets it from its argument, and
    ''' GetTreeViewSql and the metadata lookups read it.
    ''' </summary>
    Public Overrides Property Gid As String
        Get
            Return MyBase.Gid
        End Get
        Set(ByVal value As String)
            MyBase.Gid = value
        End Set
    End Property

#Region "基础查询方法"
    ''' <summary>
    ''' 获取网格数据SQL
    ''' </summary>
    ''' <param name="_Gid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GenerateGridSQL(ByVal _Gid As String) As String
        ' Collects the key-value link expression that becomes the hpstr column. It starts empty,
        ' so a grid without key fields selects '' as hpstr.
        Dim Strhpstr As String = "" '菊花链
        Dim sql As String
        Dim HpStr As String
        Dim SearchStr As String
        Dim OrderStr As String
        Dim Disabledstr As String
        Dim ClassSQL As String
        Dim rows() As DataRow
        Dim codeqr As String '自定义检索符号
        Dim codeft As String '假栏位条件
        Dim extbname As String
        Dim datatextl As String
        Dim isdisplay As String
        Dim fieldtype As String
        Dim ishplink As String
        Dim Quot As Integer
        Dim fid As String
        Dim isquery As String
        Dim isprint As String
        Dim isorder As String
        Dim JoinConditions As String
        Dim strWhere As String
        Dim keyStr As String = ""
        Dim strColumnName, strPaName, pageType As String
        Dim key As NameValueCollection
        Dim TableName As String
        Dim row As DataRow
        Quot = 0
        ' Stored on the instance first, because the table-name lookup and every apkey and apfield
        ' filter below use Gid.
        Gid = _Gid
        TableName = ModularService.GetTableName(Gid)
        ' order is a reserved word in PostgreSQL, so a table with that name must be double-quoted
        ' before it can appear in the generated SQL.
        If TableName.ToLower = "order" Then
            TableName = """" & TableName & """"
        End If
        pageType = ModularService.GetPageType(Pgid)
        strWhere = ""
        key = New NameValueCollection
        Dim db As BaseDataProvider
        Dim TDt As DataTable
        db = DbSelector.GetDbClass
        ' Only the schema is loaded. It supplies the primary key for the fallback below, the
        ' column check that decides which fields are selected, and the data types used for date
        ' formatting. The provider is released at once, while TDt is kept until the loop ends.
        TDt = db.GetDataTableSchemaOnly(TableName)
        db.Dispose()
        ' Key fields come from apkey rows whose parentgid is this grid. strWhere becomes a comma
        ' list of quoted lower-case names, e.g. 'id','code', and key maps each parentkey to the
        ' bodykey name used in the link text.
        Dim primarys As DataRow() = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" & Gid & "'")
        If primarys.Length > 0 Then
            For Each prirow As DataRow In primarys
                If strWhere = "" Then
                    strWhere += "'" + prirow.Item("parentkey").ToLower + "'"
                Else
                    strWhere += ",'" + prirow.Item("parentkey").ToLower + "'"
                End If
                key.Add(prirow.Item("parentkey"), prirow.Item("bodykey"))
            Next
        Else
            ' With no apkey rows, the table's own primary key columns are used, and each maps to
            ' itself.
            For Each Tcol As DataColumn In TDt.PrimaryKey
                If strWhere = "" Then
                    strWhere += "'" & Tcol.ColumnName.ToLower + "'"
                Else
                    strWhere += ",'" & Tcol.ColumnName.ToLower + "'"
                End If
                key.Add(Tcol.ColumnName.ToLower, Tcol.ColumnName.ToLower)
            Next
        End If

        ' Picks the apfield rows worth reading: query, display and print fields plus the key
        ' fields. With no key names the IN list would be empty, so the shorter filter is used.
        ' Page types 17 and 19 take every field of the grid.
        SearchStr = "gid='" & Gid & "' and (isquery='1' or fid in (" & strWhere & ") or isdisplay='1' or isprint='1')"
        If strWhere = "" Then
            SearchStr = "gid='" & Gid & "' and (isquery='1' or isdisplay='1' or isprint='1')"
        End If
        If pageType = "17" Or pageType = "19" Then
            SearchStr = "gid='" & Gid & "'"
        End If

        keyStr = ""
        Disabledstr = ""

        ' Only grid form types get a real disabled-row expression. Other forms select an empty
        ' string as GridRowDisabled.
        If FormType = "g" Or FormType = "bg" Then
            Disabledstr = GetGridDisabledSQL(TableName)
        Else
            Disabledstr = "''"
        End If

        ' Rows come back in porder order, which fixes the order of the select list, the search
        ' tokens and the order by terms.
        rows = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, SearchStr, "porder asc")
        ClassSQL = " Select "

        For Each row In rows
            fid = row.Item("fid")
            ' lineno is quoted as an identifier. The quotes are trimmed again wherever the name is
            ' looked up in the schema or in strWhere.
            If fid.ToLower = "lineno" Then
                fid = """" & fid & """"
            End If
            codeft = row.Item("codeft")
            If FormType = "g" And pageType = "19" Then
                extbname = row.Item("extbnameg")
            Else
                extbname = row.Item("extbname")
            End If

            If extbname.ToLower = "order" Then
                extbname = """" & extbname & """"
            End If
            datatextl = row.Item("datatextl")
            isquery = row.Item("isquery")
            isdisplay = row.Item("isdisplay")
            fieldtype = row.Item("fieldtype")
            ishplink = row.Item("ishplink") '判断是否生成菊花链
            codeqr = row.Item("codeqr")
            isprint = row.Item("isprint") '是否列印
            isorder = row.Item("isorder") '是否排序
            JoinConditions = row.Item("JoinConditions") '串连表
            ' Fields with no matching table column are left out of the select list but still take
            ' part in searching and sorting below. Every entry ends in a comma, which the hpstr
            ' expression appended later relies on.
            If TDt.Columns.Contains(fid.Trim(""""c)) Then
                ClassSQL = ClassSQL & TableName & "." & fid & ","
            End If
            ' A displayed or printed field with a lookup table adds that table's text column,
            ' aliased table_column, plus its join text. keyStr places that join text between the
            ' FROM table and the where clause.
            If extbname <> "" And (isdisplay = "1" Or isprint = "1") And datatextl <> "" Then
                strPaName = extbname
                ClassSQL = ClassSQL & " " & strPaName & "." & datatextl & " as " & strPaName & "_" & datatextl & ", "
                keyStr = keyStr & " " & JoinConditions
            End If

            '如何判斷是c.fid=a.a OR a.fid=c.fid 這兩種情況其實都包括了a.fid=@@的情況,所以要do次數table.columns.contains(fid)的判斷
            If strWhere.IndexOf("'" & fid.Trim(""""c).ToLower + "'") > -1 Then
                If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                    If TDt.Columns(fid.Trim(""""c)).DataType.ToString = "System.DateTime" Then
                        Strhpstr = Strhpstr & " || '&" & key(fid.Trim(""""c)) & "=' || chr(39) || to_char(" & TableName & "." & fid & ",'YYYY/MM/DD') || chr(39)"
                    Else
                        Strhpstr = Strhpstr & " || '&" & key(fid.Trim(""""c)) & "=' || chr(39) || " & TableName & "." & fid & " || chr(39)"
                    End If
                Else
                    ' Non-text keys are cast to varchar and appended without quotes.
                    Strhpstr = Strhpstr & " || '&" & key(fid.Trim(""""c)) & "='||cast(" & TableName & "." & fid & " as varchar)"
                End If
            End If

            ' Query fields of g and QU forms become placeholder tokens of the form "@@
            ' field#table#str|int#operator @@ and ". Codes 01, 02, 08, 03 and 04 map to single,
            ' between, like, more and little; any other code adds nothing.
            If (FormType = "g" Or UCase(FormType) = "QU") And isquery = "1" Then
                If codeqr = "01" Then '等于
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#str#single @@ and "
                    Else
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#int#single @@ and "
                    End If
                ElseIf codeqr = "02" Then '介于
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#str#between @@ and "
                    Else
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#int#between @@ and "
                    End If
                ElseIf codeqr = "08" Then '类似
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#str#like @@ and "
                    Else
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#int#like @@ and "
                    End If
                ElseIf codeqr = "03" Then '大于
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#str#more @@ and "
                    Else
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#int#more @@ and "
                    End If
                ElseIf codeqr = "04" Then '小于
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#str#little @@ and "
                    Else
                        HpStr = HpStr & "@@ " & fid & "#" & TableName & "#int#little @@ and "
                    End If
                End If
            End If
            ' Sorting targets the lookup text column when one is selected, and otherwise the
            ' table's own field.
            If extbname <> "" And (isdisplay = "1" Or isprint = "1") And datatextl <> "" Then
                strColumnName = datatextl
                strPaName = extbname
            Else
                strPaName = TableName
                strColumnName = fid
            End If

            ' isorder 1 sorts ascending and 2 sorts descending. Any other value leaves the field
            ' out of the order by clause.
            If isorder = "1" Then
                If OrderStr = "" Then
                    OrderStr = " order by " & strPaName & "." & strColumnName & " asc "
                Else
                    OrderStr = OrderStr & "," & strPaName & "." & strColumnName & " asc "
                End If
            ElseIf isorder = "2" Then
                If OrderStr = "" Then
                    OrderStr = " order by " & strPaName & "." & strColumnName & " desc "
                Else
                    OrderStr = OrderStr & "," & strPaName & "." & strColumnName & " desc "
                End If
            End If
        Next
        TDt.Dispose()
        row = Nothing
        rows = Nothing

        ' Cuts the trailing "and " of the last token, so "@@ a#t#str#single @@ and " becomes "
        ' where @@ a#t#str#single @@ ".
        If Not (HpStr = "") Then
            HpStr = " where " & Left(HpStr, Len(HpStr) - 4)
        End If
        ' The common condition is added only for form type g. It is appended as-is after any
        ' tokens; when there are no tokens, its first four characters are dropped and " where "
        ' takes their place.
        Dim str As String = Business.Business.getWhereString(TableName, Pgid, "")
        If Not (Trim(str) = "") And FormType = "g" Then
            '獲取共同條件
            If Not (Trim(HpStr) = "") Then
                HpStr = HpStr & " " & str & " "
            Else
                HpStr = " where " & Right(str, Len(str) - 4) & " "
            End If
        Else
            HpStr = HpStr
        End If

        ' Removes the leading " || '&" (six characters) and reopens the literal, so " ||
        ' '&id='||cast(t.id as varchar)" becomes "'id='||cast(t.id as varchar) as hpstr,".
        If Not (Strhpstr = "") Then
            Strhpstr = "'" & Right(Strhpstr, Len(Strhpstr) - 6) & " as hpstr,"
        Else
            Strhpstr = "'' as hpstr,"
        End If
        ' Result order: field list, hpstr, GridRowDisabled, FROM table, lookup joins, where
        ' clause, order by.
        Return ClassSQL & Strhpstr & Disabledstr & " as GridRowDisabled" & " from " & TableName & sql & " " & keyStr & HpStr & OrderStr
    End Function

    ''' <summary>
    ''' 生成查询网格的SQL
    ''' </summary>
    ''' <param name="_Gid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GenerateQueryGridSQL(ByVal _Gid As String) As String
        ' Returns an empty string for every Gid.
        Return String.Empty
    End Function

    ''' <summary>
    ''' 获取树的SQL语句
    ''' </summary>
    ''' <param name="WhereString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetTreeViewSql(Optional ByVal WhereString As String = "") As String
        ' sqlStr holds the parent-link expression (hpstr) and groupstr the form-page link
        ' expression (HpStrKey). Both are built the same way as the link in GenerateGridSQL.
        Dim sqlStr As String = ""
        Dim i As Integer = 0
        Dim strList As String
        Dim select_sql As String
        Dim groupstr As String
        Dim sql As String
        Dim rows() As DataRow
        Dim codeqr As String '自定义检索符号
        Dim codeft As String '假栏位条件
        Dim extbname As String
        Dim isprint As String
        Dim keyStr As String
        Dim whereStr As String
        Dim HpStr As String
        Dim JoinConditions As String
        Dim fieldtype As String
        Dim ishplink As String
        Dim fid As String '栏位值
        Dim uid As String '工号栏位值
        Dim datatextl As String '栏位简称
        Dim isquery As String '是否查询
        Dim isorder As String '是否排序
        Dim fieldlist As String '快捷顺叙
        Dim DDLconditions As String
        Dim datavalued As String
        Dim TableName As String
        Dim strWhere As String
        Dim key As NameValueCollection
        Dim nkey As NameValueCollection
        Dim db As BaseDataProvider
        Dim TDt As DataTable
        Dim Pa As String
        Dim Page As String
        Dim tmp As String
        Dim row As DataRow
        Dim primarys() As DataRow
        Dim joinStr As String
        Dim ddlSql As String
        Dim XtrSql As String
        strList = ""

        select_sql = ""


        ' This method takes no grid id and works on whatever Gid is currently set on the instance.
        TableName = ModularService.GetTableName(Gid)
        '獲取實體
        db = DbSelector.GetDbClass
        TDt = db.GetDataTableSchemaOnly(TableName)

        key = New NameValueCollection
        nkey = New NameValueCollection

        Pa = ModularService.GetParentPage(Gid)
        Page = ModularService.GetFormPage(Gid)

        strWhere = ""
        tmp = ""

        ' First key set: apkey rows linking this grid to its parent page, kept in strWhere and
        ' key. It falls back to the primary key.
        primarys = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" & Gid & "' and gid='" & Pa & "'")
        If primarys.Length > 0 Then
            For Each prirow As DataRow In primarys
                If strWhere = "" Then
                    strWhere += "'" + prirow.Item("parentkey").ToLower + "'"
                Else
                    strWhere += ",'" + prirow.Item("parentkey").ToLower + "'"
                End If
                key.Add(prirow.Item("parentkey"), prirow.Item("bodykey"))
            Next
        Else
            For Each Tcol As DataColumn In TDt.PrimaryKey
                If strWhere = "" Then
                    strWhere = strWhere & "'" & Tcol.ColumnName.ToLower & "'"
                Else
                    strWhere = strWhere & ",'" & Tcol.ColumnName.ToLower & "'"
                End If
                key.Add(Tcol.ColumnName.ToLower, Tcol.ColumnName.ToLower)
            Next
        End If
        primarys = Nothing

        ' Second key set: apkey rows linking the grid to its form page, kept in tmp and nkey. Here
        ' both names are lower-cased, unlike the keys in key.
        primarys = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" & Gid & "' and gid='" & Page & "'")
        If primarys.Length > 0 Then
            For Each prirow As DataRow In primarys
                If tmp = "" Then
                    tmp += "'" + prirow.Item("parentkey").ToLower + "'"
                Else
                    tmp += ",'" + prirow.Item("parentkey").ToLower + "'"
                End If
                nkey.Add(prirow.Item("parentkey").ToLower, prirow.Item("bodykey").ToLower)
            Next
        Else
            For Each Tcol As DataColumn In TDt.PrimaryKey
                If tmp = "" Then
                    tmp = tmp & "'" & Tcol.ColumnName.ToLower & "'"
                Else
                    tmp = tmp & ",'" & Tcol.ColumnName.ToLower & "'"
                End If
                nkey.Add(Tcol.ColumnName.ToLower, Tcol.ColumnName.ToLower)
            Next
        End If
        primarys = Nothing

        ' With neither parent keys nor a primary key the link cannot be built, so the method stops
        ' with an error naming the table.
        If strWhere = "" Then
            db.Dispose()
            Throw New Exception(TableName & "沒有設定主鍵列。")
        End If

        TDt.Dispose()
        '釋放內存
        db.Dispose()
        ' Every field of the grid is read here, not only query, display or print fields.
        rows = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "' ", "porder asc")
        ' All table columns are selected, and lookup columns are appended after them.
        select_sql = " Select " & TableName & ".*"
        For Each row In rows
            fid = row.Item("fid")
            If fid.ToLower = "lineno" Then
                fid = """" & fid & """"
            End If
            codeft = row.Item("codeft")
            extbname = row.Item("extbname")
            datatextl = row.Item("datatextl")
            isquery = row.Item("isquery")
            isprint = row.Item("isprint")
            fieldtype = row.Item("fieldtype")
            ishplink = row.Item("ishplink") '判断是否生成菊花链
            codeqr = row.Item("codeqr")
            isorder = row.Item("isorder") '是否排序
            JoinConditions = row.Item("JoinConditions") '串连表
            DDLconditions = row.Item("DDLconditions") '下拉选单关连栏位
            datavalued = row.Item("datavalued") '下拉选单显示栏位


            '只要表面欄位的值否則就會出錯
            If extbname <> "" And isprint = "1" And datatextl <> "" Then
                Dim paName As String = extbname
                select_sql = select_sql & "," & paName & "." & datatextl & " as " & paName & "_" & datatextl & " "
                '是否包含@@
                Dim SqlParamers() As String = Split(JoinConditions, "@@")
                For Each ar As String In SqlParamers
                    If InStr(ar, "#s") Then
                        joinStr += Business.UserProfile.Items(Split(ar, "#")(0))
                    Else
                        joinStr = joinStr & " " & ar
                    End If
                Next
            End If
            If strWhere.IndexOf("'" & fid.ToLower + "'") > -1 Then
                '查詢需要增加子串連結
                If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                    If TDt.Columns(fid).DataType.ToString = "System.DateTime" Then
                        sqlStr = sqlStr & " || '&" & key(fid) & "=' || chr(39) || to_char(" & TableName & "." & fid & " ,'YYYY/MM/DD') || chr(39)"
                    Else
                        sqlStr = sqlStr & " || '&" & key(fid) & "=' || chr(39) || " & TableName & "." & fid & " || chr(39)"
                    End If
                Else
                    sqlStr = sqlStr & " || '&" & key(fid) & "=' || " & "cast(" & TableName & "." & fid & " as varchar)"
                End If

            End If
            If tmp.IndexOf("'" & fid.ToLower + "'") > -1 Then
                If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                    If TDt.Columns(fid).DataType.ToString = "System.DateTime" Then
                        groupstr = groupstr & " || '&" & nkey(fid) & "=' || chr(39) || to_char(" & TableName & "." & fid & " ,'YYYY/MM/DD') || chr(39)"
                    Else
                        ' coalesce stops a null text key from making the whole concatenation null,
                        ' since || with null gives null in PostgreSQL.
                        groupstr = groupstr & " || '&" & nkey(fid) & "=' || chr(39) || coalesce(" & TableName & "." & fid & ",'') || chr(39)"
                    End If
                Else
                    groupstr = groupstr & " || '&" & nkey(fid) & "='||cast(" & TableName & "." & fid & " as varchar)"
                End If
            End If


            ' Literal filters are built only for form type g and only when request values exist.
            ' Quotes in text values are doubled.
            If FormType = "g" And isquery = "1" And Not (RequestValue Is Nothing) Then
                '單頭或自定义查询就过滤不生成了
                If codeqr = "01" Then '等于
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        ' For a multi-value field (codeft 03) with no value entered, rows are
                        ' limited to the values returned by the field's dropdown SQL, or to an
                        ' empty field.
                        If codeft = "03" And RequestValue(fid) = "" Then '多筆
                            sql = DDLconditions.ToLower
                            ' The text is cut just after the space before the last " order by ",
                            ' so "select a from t order by a" becomes "select a from t " before it
                            ' is used as a sub-select.
                            If sql.IndexOf(" order by ") > -1 Then sql = Left(sql, sql.LastIndexOf(" order by ") + 1)
                            ddlSql = " Select " & datavalued & " from (" & GetRealSQL(sql, False, Nothing, RequestValue) & ") ddl_" & fid
                            whereStr = whereStr & "(" & TableName & "." & fid & " in ( " & ddlSql & " ) or " & TableName & "." & fid & "='') and "
                        ElseIf RequestValue(fid) <> "" Then
                            whereStr = whereStr & TableName & "." & fid & "='" & Replace(RequestValue(fid), "'", "''") & "' and "
                        End If
                    Else
                        ' Non-numeric input for a numeric field adds no condition.
                        If IsNumeric(RequestValue(fid)) Then
                            whereStr = whereStr & TableName & "." & fid & "=" & RequestValue(fid).ToString & " and "
                        End If
                    End If
                ElseIf codeqr = "02" Then '介于
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        ' A between search reads the upper bound from the request key "end" plus
                        ' the field name. Without it, only the lower bound applies.
                        If RequestValue("end" & fid) <> "" Then
                            whereStr = whereStr & TableName & "." & fid & " between '" & Replace(RequestValue(fid), "'", "''") & "' and '" & Replace(RequestValue("end" + fid), "'", "''") & "' and "
                        Else
                            whereStr = whereStr & TableName & "." & fid & ">= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                        End If
                    Else
                        If RequestValue("end" & fid).ToString <> "" Then
                            ' Val and Str turn any input into a number, so "12abc" becomes " 12",
                            ' and text with no leading digits becomes " 0".
                            whereStr = whereStr & TableName & "." & fid & " between " & Str(Val(RequestValue(fid).ToString)) & " and " & Str(Val(RequestValue("end" + fid).ToString)) & " and "
                        Else
                            whereStr = whereStr & TableName & "." & fid & ">= " & Str(Val(RequestValue(fid).ToString)) & " and "
                        End If
                    End If
                ElseIf codeqr = "08" Then '类似
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        whereStr = whereStr & TableName & "." & fid & " like '%" & Replace(RequestValue(fid), "'", "''") & "%' and "
                    Else
                        ' Numeric like searches compare the value as text, so input 12 gives like
                        ' '%12%'.
                        whereStr = whereStr & "cast(" & TableName & "." & fid & " as varchar) like '%" & Trim(Str(Val(RequestValue(fid).ToString))) & "%' and "
                    End If
                ElseIf codeqr = "03" Then '大于
                    ' The more and little codes are inclusive (>= and <=).
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        If RequestValue(fid) <> "" Then
                            whereStr = whereStr & TableName & "." & fid & " >= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                        End If
                    Else
                        If IsNumeric(RequestValue(fid)) Then
                            whereStr = whereStr & TableName & "." & fid & " >=" & RequestValue(fid).ToString & " and "
                        End If
                    End If
                ElseIf codeqr = "04" Then '小于
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        If RequestValue(fid) <> "" Then
                            whereStr = whereStr & TableName & "." & fid & " <= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                        End If
                    Else
                        If IsNumeric(RequestValue(fid)) Then
                            whereStr = whereStr & TableName & "." & fid & " <=" & RequestValue(fid).ToString & " and "
                        End If
                    End If
                End If
            End If
            ' Uses the same sort-target rule as the grid, but keyed on isprint alone.
            If extbname <> "" And isprint = "1" And datatextl <> "" Then
                strList = extbname
                fieldlist = datatextl
            Else
                strList = TableName
                fieldlist = fid
            End If

            '排序
            If isorder = "1" Then
                If HpStr = "" Then
                    HpStr = " order by " & strList & "." & fieldlist & " asc "
                Else
                    HpStr = HpStr & "," & strList & "." & fieldlist & " asc "
                End If
            ElseIf isorder = "2" Then
                If HpStr = "" Then
                    HpStr = " order by " & strList & "." & fieldlist & " desc "
                Else
                    HpStr = HpStr & "," & strList & "." & fieldlist & " desc "
                End If
            End If
        Next
        row = Nothing
        rows = Nothing
        ' Strips the trailing "and " and prefixes " where ".
        If Not (whereStr = "") Then
            whereStr = " where " & Left(whereStr, Len(whereStr) - 4)
        End If
        If Not (sqlStr = "") Then
            sqlStr = "'" & Right(sqlStr, Len(sqlStr) - 6) & " as hpstr"
        End If
        ' Reopens the literal the same way as hpstr. Its alias HpStrKey is added when the
        ' statement is assembled.
        If Not (groupstr = "") Then
            groupstr = "'" & Right(groupstr, Len(groupstr) - 6)
        End If

        Dim commonString As String = ""

        ' A non-null qryfilter on the grid's apmodelg row replaces the generated select, where and
        ' order by with its own.
        Dim qrrow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)
        Dim qrstr As String = IIf(IsDBNull(qrrow("qryfilter")), "", qrrow("qryfilter"))
        If Not qrstr = "" Then
            '如果有自定義臨時過濾條件
            qrstr = qrstr.ToLower
            HpStr = ""
            whereStr = ""
            Dim selects As String = ""
            Dim wheres As String = ""
            Dim froms As String = ""
            ' The lower-cased filter is split on " from ", " where " and " order ". For example,
            ' "select a.* from a where a.x=1 order by a.y" gives selects "select a.*", wheres "a",
            ' whereStr " where a.x=1" and HpStr " order by a.y". Only the text up to a second "
            ' from " is read.
            selects = Split(qrstr, " from ")(0)
            froms = Split(qrstr, " from ")(1)
            If froms.IndexOf(" where ") > -1 Then
                wheres = Split(froms, " where ")(0)
                whereStr = Split(froms, " where ")(1)
                If whereStr.IndexOf(" order ") > -1 Then
                    HpStr = " order " & Split(whereStr, " order ")(1)
                    whereStr = Split(whereStr, " order ")(0)
                End If
                whereStr = " where " & whereStr
            Else
                If froms.IndexOf(" order ") > -1 Then
                    wheres = Split(froms, " order ")(0)
                    HpStr = " order " & Split(froms, " order ")(1)
                Else
                    wheres = froms
                End If
            End If
            ' In this branch no hpstr column is added and joinStr is not used.
            commonString = selects
            commonString += ",'' As FieldListName,"
            commonString += " '' as SqlKey,"
            commonString = commonString & IIf(groupstr <> "", groupstr, "''") & " as HpStrKey"
            commonString = commonString & " from " & wheres
            ' A non-blank WhereString replaces the filter's where clause. Because whereStr has
            ' just been cleared, the caller's condition always follows " Where ".
            If Not (Trim(WhereString) = "") Then
                whereStr = ""
            End If
            commonString = commonString & whereStr
            If Not (Trim(WhereString) = "") Then
                If whereStr.IndexOf(" where ") > -1 Then
                    commonString = commonString & " and " & WhereString
                Else
                    commonString = commonString & " Where " & WhereString
                End If
            End If
            commonString = commonString & HpStr
        Else
            ' Default statement: table columns and lookups, empty FieldListName and SqlKey, hpstr
            ' and HpStrKey, then FROM with the lookup joins, the where clause and the order by.
            commonString = select_sql
            commonString += ",'' As FieldListName,"
            commonString = commonString & IIf(sqlStr <> "", sqlStr, "'' as hpstr") & ", '' as SqlKey,"
            commonString = commonString & IIf(groupstr <> "", groupstr, "''") & " as HpStrKey"
            commonString = commonString & " From " & TableName & XtrSql & " "
            ' A non-blank WhereString replaces the generated request filters here too, and is
            ' placed after " Where ".
            If Not (Trim(WhereString) = "") Then
                whereStr = ""
            End If
            commonString = commonString & joinStr & whereStr
            If Not (Trim(WhereString) = "") Then
                If Not (Trim(whereStr) = "") Then
                    commonString = commonString & " and " & WhereString
                Else
                    commonString = commonString & " Where " & WhereString
                End If
            End If
            commonString = commonString & " " & HpStr
        End If
        qrrow = Nothing
        Return commonString
    End Function

    ''' <summary>
    ''' Queues a SQL string as a new BatchService row and returns the batch id it was given.
    ''' </summary>
    Public Overrides Function SendMessage(ByVal ExecSqlstring As String) As String
        ' Blank input returns an empty string without touching the database.
        If Trim(ExecSqlstring) <> String.Empty Then
            Dim reStr As String = String.Empty
            Dim cmd As NpgsqlCommand
            Dim db As BaseDataProvider = Nothing
            Dim reObj As Object
            Dim sql As String
            Try
                ' The next id is max(batchid)+1, or 1 on an empty table. Reading it and inserting
                ' the row under one lock stops two callers here from getting the same id.
                SyncLock lockObject
                    db = DbSelector.GetDbClass
                    sql = "select coalesce(max(batchid),0)+1 from batchservice"
                    reStr = db.ExecuteScalar(sql).ToString
                    sql = "insert into BatchService(batchid,sqlstr)values(@batchid,@sqlstr);"
                    cmd = CType(db.GetCommand(sql), NpgsqlCommand)
                    cmd.Parameters.AddWithValue("@batchid", CInt(reStr))
                    cmd.Parameters.AddWithValue("@sqlstr", ExecSqlstring)
                    reObj = db.ExecuteSQL(sql)
                End SyncLock
            Catch ex As Exception
                Throw ex
            Finally
                ' The connection is closed and the provider disposed whether the insert succeeds
                ' or fails.
                If db IsNot Nothing Then
                    db.Disconnect()
                    db.Dispose()
                End If
            End Try
            ' The returned batch id is the value CheckIsFinished takes.
            Return reStr
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Reports on a batch queued by SendMessage by reading its errMessage.
    ''' </summary>
    Public Overrides Function CheckIsFinished(ByVal BatchID As String) As Boolean
        Dim reObj As Object
        Dim state As Boolean = False
        Dim sql As String
        ' Val and Str reduce the argument to a number, so text with no leading digits looks up
        ' batch id 0.
        sql = "select coalesce(errMessage,'') from BatchService where batchid=" & Str(Val(BatchID))
        Dim db As BaseDataProvider
        db = DbSelector.GetDbClass
        reObj = db.ExecuteScalar(sql)
        db.Disconnect()
        db.Dispose()
        ' A missing row gives True. coalesce turns a null errMessage into '', so an existing row
        ' with no message gives False, and any message is raised as an exception.
        If reObj Is Nothing Or IsDBNull(reObj) Then
            state = True
        Else
            If reObj.ToString = "" Then
                state = False
            Else
                Throw New Exception(reObj.ToString)
            End If
        End If

        Return state
    End Function
#End Region

End Class
