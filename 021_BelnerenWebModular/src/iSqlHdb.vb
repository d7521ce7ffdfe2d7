Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess

''' <summary>
''' Turns the field, key and model definitions read through iXmlProvider into T-SQL text for grids
''' and tree views. It also queues SQL strings as rows of a BatchService table and later checks
''' those rows for completion. GenerateGridSQL assigns Gid, while GetTreeViewSql reads Gid without
''' setting it, so a tree query uses the grid id that was last assigned.
''' </summary>
Public Class iSqlHdb
    Inherits iProvider

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passes straight through to the base property in both directions.
    ''' </summary>
    Public Overrides Property Gid() As String
        Get
            Return MyBase.Gid
        End Get
        Set(ByVal value As String)
            MyBase.Gid = value
        End Set
    End Property

    ''' <summary>
    ''' Returns one statement shaped as "Select &lt;table columns&gt;, &lt;lookup texts&gt;,
    ''' &lt;link expr&gt; as hpstr, &lt;disabled expr&gt; as GridRowDisabled from &lt;table&gt;
    ''' &lt;joins&gt; &lt;where&gt; &lt;order by&gt;". Query fields are not bound to request values
    ''' here. Each is written as an "@@ fid#table#type#op @@" token, the tokens are joined by "and",
    ''' and they are returned as they stand.
    ''' </summary>
    Public Overrides Function GenerateGridSQL(ByVal _Gid As String) As String
        Dim Mysql As String = ""
        '取可用欄位
        Dim ListFields() As DataRow = Nothing
        Dim MyDr As DataRow
        Dim MystrOrderby As String = ""
        Dim MyRowCount As Integer = 0

        Gid = _Gid
        Dim TableName As String = ModularService.GetTableName(Gid)
        ' A table named order, in any letter case, is wrapped in double quotes because ORDER is a
        ' reserved word. The quoted name is then used in the FROM clause and in every column
        ' prefix.
        If TableName.ToLower = "order" Then
            TableName = """" & TableName & """"
        End If

        Dim hpstr As String = ""    '建立連結條件
        Dim PageType As String = ModularService.GetPageType(Pgid)    '主檔的Pageid
        Dim pkstring As String = ""
        Dim MyNameValueC As New System.Collections.Specialized.NameValueCollection

        Dim MyDtTable As DataTable
        Dim mdbClass As BaseDataProvider = DbSelector.GetDbClass
        MyDtTable = mdbClass.GetDataTableSchemaOnly(TableName)
        mdbClass.Dispose()

        ' Key columns come from the apkey rows whose parentgid is this grid. pkstring collects
        ' their parentkey names, lowercased and quoted, e.g. 'custid','orderno'. MyNameValueC maps
        ' each parentkey to its bodykey, which becomes the query-string name in the link
        ' expression built below.
        Dim MyApkeyDv() = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" & _Gid & "'")
        If MyApkeyDv.Length > 0 Then
            For Each MyDr In MyApkeyDv
                If pkstring = "" Then
                    pkstring += "'" + MyDr.Item("parentkey").ToLower() + "'"
                Else
                    pkstring += ",'" + MyDr.Item("parentkey").ToLower() + "'"
                End If

                MyNameValueC.Add(CType(MyDr.Item("parentkey"), String), CType(MyDr.Item("bodykey"), String))     'HTTP傳遞值
            Next
        Else
            ' When there are no apkey rows, the table's primary key columns are used instead, and
            ' each one maps to its own lowercased name.
            For Each column As DataColumn In MyDtTable.PrimaryKey
                If pkstring = "" Then
                    pkstring += "'" & column.ColumnName.ToLower() & "'"
                Else
                    pkstring += ",'" & column.ColumnName.ToLower() & "'"
                End If

                MyNameValueC.Add(column.ColumnName.ToLower(), column.ColumnName.ToLower())     'HTTP傳遞值
            Next
        End If

        ' Selects the query, display and print fields plus every key field. With no keys the "fid
        ' in ()" part is dropped, since an empty IN list is not valid SQL.
        Dim selectstr As String = "gid='" & Gid & "' and (isquery='1' or fid in (" & pkstring & ") or isdisplay='1' or isprint='1')"
        If pkstring = "" Then
            selectstr = "gid='" & Gid & "' and (isquery='1' or isdisplay='1' or isprint='1')"
        End If
        '主檔加主鍵改用Sqlcheck
        If PageType = "17" Or PageType = "19" Then
            ' Page types 17 and 19 take all fields of the grid regardless of their flags.
            selectstr = "gid='" & Gid & "'"
        End If
        Dim fstring As String = ""
        Dim MyJoinFid As String = ""
        Dim MyExtbName As String = ""

        ' Only form types g and bg get a computed row-disabled expression. Other forms get the
        ' literal '', so the GridRowDisabled column is always present in the result.
        If FormType = "g" Or FormType = "bg" Then
            MyExtbName = GetGridDisabledSQL(TableName)
        Else
            MyExtbName = "''"
        End If

        ' Sorting by porder ascending fixes both the column order of the select list and the
        ' precedence of the order-by terms built in the loop.
        ListFields = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, selectstr, "porder asc")

        Dim istrb As String = " Select "
        For Each MyDr In ListFields
            '取出欄位值
            Dim fid As String = CType(MyDr.Item("fid"), String)
            ' A field named lineno is double-quoted as well. Every schema or key lookup below
            ' strips the quotes again with Replace, so the bare name still matches.
            If fid.ToLower = "lineno" Then
                fid = """" & fid & """"
            End If

            Dim codeft As String = CType(MyDr.Item("codeft"), String)
            Dim extbnamel As String
            '主檔、Grid的Pageid
            If FormType = "g" And PageType = "19" Then
                ' For a grid on a type-19 page, the lookup table comes from extbnameg instead of
                ' extbname.
                extbnamel = CType(MyDr.Item("extbnameg"), String)
            Else
                extbnamel = CType(MyDr.Item("extbname"), String)
            End If

            If extbnamel.ToLower = "order" Then
                extbnamel = """" & extbnamel & """"
            End If

            Dim datatextl As String = CType(MyDr.Item("datatextl"), String)
            Dim isquery As String = CType(MyDr.Item("isquery"), String)
            Dim isdisplay As String = CType(MyDr.Item("isdisplay"), String)
            Dim fieldtype As String = CType(MyDr.Item("fieldtype"), String)
            Dim ishplink As String = CType(MyDr.Item("ishplink"), String)
            Dim codeqr As String = CType(MyDr.Item("codeqr"), String)
            Dim isprint As String = CType(MyDr.Item("isprint"), String)
            Dim isorder As String = CType(MyDr.Item("isorder"), String)
            Dim JoinConditions As String = CType(MyDr.Item("JoinConditions"), String)

            '判斷Select欄位是否存在table
            If MyDtTable.Columns.Contains(Replace(fid, """", "")) Then
                ' A field is selected from the base table only if it exists there as a column, so
                ' fields shown solely through a joined table add no base-table column reference.
                istrb = istrb & TableName & "." & fid & ","
            End If

            ' A displayed or printed field that has both a lookup table and a text column also
            ' selects that text under a combined alias. For example, extbname dept and datatextl
            ' name give "dept.name as dept_name, ". The field's JoinConditions are appended to the
            ' join text, and the trailing comma is always followed by the hpstr column.
            If extbnamel <> "" And (isdisplay = "1" Or isprint = "1") And datatextl <> "" Then
                Dim tmptablename As String = extbnamel
                istrb = istrb & " " & tmptablename & "." & datatextl & " as " & tmptablename & "_" & datatextl & ", "
                MyJoinFid = MyJoinFid & " " & JoinConditions
            End If

            ' Each key field adds one name=value pair to the link expression, and the quotes in
            ' the IndexOf test keep 'id' from matching inside 'pid'. Date columns use convert
            ' style 111, other string-like types are wrapped in char(39) quotes, and numbers are
            ' cast to nvarchar(300). For example, a numeric key id mapped to bodykey pid adds
            ' "+'&pid='+cast(t.id as nvarchar(300))".
            If pkstring.IndexOf("'" & Replace(fid, """", "").ToLower() & "'") > -1 Then
                If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                    If MyDtTable.Columns(Replace(fid, """", "")).DataType.ToString = "System.DateTime" Then
                        hpstr = hpstr + "+'&" & MyNameValueC(Replace(fid, """", "")) & "='+char(39)+convert(nvarchar," & TableName & "." & fid & ",111)+char(39)"
                    Else
                        hpstr = hpstr + "+'&" & MyNameValueC(Replace(fid, """", "")) & "='+char(39)+" & TableName & "." & fid & "+char(39)"
                    End If
                Else
                    hpstr = hpstr + "+'&" & MyNameValueC(Replace(fid, """", "")) & "='+cast(" & TableName & "." & fid & " as nvarchar(300))"
                End If
            End If

            '繫結專屬的條件
            If (FormType = "g" Or UCase(FormType) = "QU") And isquery = "1" Then
                ' For form type g, or qu in any case, each query field becomes a token: codeqr 01
                ' gives single, 02 between, 08 like, 03 more and 04 little. String, date and month
                ' fields are marked str and any other type int, while other codeqr values add
                ' nothing. For example, string field name with 08 on table t gives "@@
                ' name#t#str#like @@ and ".
                If codeqr = "01" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#str#single" & " @@ and "
                    Else
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#int#single" & " @@ and "
                    End If
                ElseIf codeqr = "02" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#str#between" & " @@ and "
                    Else
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#int#between" & " @@ and "
                    End If
                ElseIf codeqr = "08" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#str#like" & " @@ and "
                    Else
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#int#like" & " @@ and "
                    End If
                ElseIf codeqr = "03" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#str#more" & " @@ and "
                    Else
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#int#more" & " @@ and "
                    End If
                ElseIf codeqr = "04" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#str#little" & " @@ and "
                    Else
                        fstring = fstring & "@@ " & fid & "#" & TableName & "#int#little" & " @@ and "
                    End If
                End If
            End If

            Dim TableAliaName As String  '設定Join的Table別名

            ' A field displayed through a lookup is sorted by its joined text column, otherwise by
            ' its base column. fid is overwritten here because nothing later in the iteration
            ' needs the original name.
            If extbnamel <> "" And (isdisplay = "1" Or isprint = "1") And datatextl <> "" Then
                TableAliaName = extbnamel
                fid = datatextl
            Else
                TableAliaName = TableName
                fid = fid
            End If

            ' isorder 1 adds an ascending term, 2 adds a descending term, and any other value
            ' leaves the field out of the sort. Terms are appended in porder order.
            If isorder = "1" Then   '順序:0不調整,1由小到大,2由大到小
                If MystrOrderby = "" Then
                    MystrOrderby = " order by " & TableAliaName & "." & fid & " asc "
                Else
                    MystrOrderby = MystrOrderby & "," & TableAliaName & "." & fid & " asc "
                End If
            ElseIf isorder = "2" Then   '順序:0不調整,1由小到大,2由大到小
                If MystrOrderby = "" Then
                    MystrOrderby = " order by " & TableAliaName & "." & fid & " desc "
                Else
                    MystrOrderby = MystrOrderby & "," & TableAliaName & "." & fid & " desc "
                End If
            End If
        Next

        MyDtTable.Dispose()

        MyDr = Nothing
        ListFields = Nothing

        ' Every token ends with "and ", so cutting the last four characters leaves the final token
        ' ending in "@@ ".
        If fstring <> "" Then fstring = " where " & Left(fstring, Len(fstring) - 4)

        ' The grid condition is added only for form type g. When tokens exist it is appended as
        ' is. Otherwise its first four characters are dropped before " where " is prefixed, so "
        ' and x=1" ends up as a where clause on x=1.
        Dim GridWhereStr As String = Business.Business.getWhereString(TableName, Pgid, "")
        If Trim(GridWhereStr) <> "" And FormType = "g" Then '編輯元件前加上Grid條件設定
            If Trim(fstring) <> "" Then
                fstring = fstring + " " + GridWhereStr + " "
            Else
                fstring = " where " + Right(GridWhereStr, Len(GridWhereStr) - 4) + " "
            End If
        Else
            fstring = fstring
        End If

        ' Each pair starts with "+'&", so dropping three characters and prefixing a quote opens
        ' the literal without a leading &. Two keys give "'pa='+...+'&pb='+... as hpstr,", and
        ' with no keys the column is the empty literal.
        If hpstr <> "" Then
            hpstr = "'" + Right(hpstr, Len(hpstr) - 3) + " as hpstr,"
        Else
            hpstr = "'' as hpstr,"
        End If

        ' The hpstr part ends in a comma, so the disabled expression completes the select list
        ' before FROM, followed by the joins, the where clause and the sort.
        Return istrb & hpstr & MyExtbName & " as GridRowDisabled from " & TableName & Mysql & " " & MyJoinFid & fstring & MystrOrderby
    End Function

    Public Overrides Function GenerateQueryGridSQL(ByVal _Gid As String) As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Builds the tree-view query for the current Gid and derives two link expressions. Hpstr comes
    ''' from keys shared with the parent page, and SqlCheckHpstr, the HpStrKey column, comes from
    ''' keys shared with the form page. A non-empty qryfilter on the model replaces the generated
    ''' select, filter and sort. A non-blank WhereString replaces whichever filter was built or
    ''' read.
    ''' </summary>
    Public Overrides Function GetTreeViewSql(Optional ByVal WhereString As String = "") As String
        Dim MystrOrderby As String = ""
        Dim MyRowCount As Integer = 0

        Dim tablename As String = ModularService.GetTableName(Gid)
        Dim dataProvider As BaseDataProvider = DbSelector.GetDbClass
        Dim schemaTable As DataTable = dataProvider.GetDataTableSchemaOnly(tablename)

        Dim MyNameValueC As New System.Collections.Specialized.NameValueCollection
        Dim SqlCheckNameValueC As New System.Collections.Specialized.NameValueCollection

        Dim ParentGid As String = ModularService.GetParentPage(Gid)
        Dim FormPage As String = ModularService.GetFormPage(Gid)

        Dim pkstring As String = ""
        Dim SqlCheckpkstring As String = ""

        Dim Hpstr As String = ""
        Dim SqlCheckHpstr As String = ""

        Dim MyJoinFid As String
        Dim fjstring As String
        Dim fstring As String
        Dim MyDr As DataRow

        ' Keys for the parent-page link are the apkey rows from this grid whose gid is ParentGid.
        ' Without any, the primary key columns map to themselves.
        Dim MyDrs() As DataRow = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" & Gid & "' and gid='" & ParentGid & "'")
        If MyDrs.Length > 0 Then
            For Each MyDr In MyDrs
                If pkstring = "" Then
                    pkstring += "'" + MyDr.Item("parentkey").ToLower() + "'"
                Else
                    pkstring += ",'" + MyDr.Item("parentkey").ToLower() + "'"
                End If

                MyNameValueC.Add(CType(MyDr.Item("parentkey"), String), CType(MyDr.Item("bodykey"), String))     'HTTP傳遞值
            Next
        Else
            For Each column As DataColumn In schemaTable.PrimaryKey
                If pkstring = "" Then
                    pkstring += "'" & column.ColumnName.ToLower() & "'"
                Else
                    pkstring += ",'" & column.ColumnName.ToLower() & "'"
                End If

                MyNameValueC.Add(column.ColumnName.ToLower(), column.ColumnName.ToLower())     'HTTP傳遞值
            Next
        End If

        '取SqlCheckpkstring
        MyDrs = Nothing
        ' Same lookup for the form page, except that both parentkey and bodykey are lowercased
        ' here, so HpStrKey names come out in lowercase.
        MyDrs = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" & Gid & "' and gid='" & FormPage & "'")
        If MyDrs.Length > 0 Then
            For Each MyDr In MyDrs
                If SqlCheckpkstring = "" Then
                    SqlCheckpkstring += "'" + MyDr.Item("parentkey").ToLower() + "'"
                Else
                    SqlCheckpkstring += ",'" + MyDr.Item("parentkey").ToLower() + "'"
                End If

                SqlCheckNameValueC.Add(CType(MyDr.Item("parentkey").ToLower(), String), CType(MyDr.Item("bodykey").ToLower(), String))     'HTTP傳遞值
            Next
        Else
            For Each column As DataColumn In schemaTable.PrimaryKey
                If SqlCheckpkstring = "" Then
                    SqlCheckpkstring += "'" & column.ColumnName.ToLower() & "'"
                Else
                    SqlCheckpkstring += ",'" & column.ColumnName.ToLower() & "'"
                End If

                SqlCheckNameValueC.Add(column.ColumnName.ToLower(), column.ColumnName.ToLower())     'HTTP傳遞值
            Next
        End If

        MyDrs = Nothing

        '沒有設定pkstring擺放到列表欄位，將無法取出完整資料內容，只有Columns.Add的欄位，欄位的值才能傳值到編輯器
        If pkstring = "" Then
            ' The schema table and the provider are released before the exception is thrown, so
            ' neither stays open on this path.
            schemaTable.Dispose()
            dataProvider.Dispose()
            Throw New Exception(tablename & "沒有設定主鍵列。")
        End If

        schemaTable.Dispose()
        dataProvider.Dispose()

        ' Unlike GenerateGridSQL, every field of the grid is read, because all base columns are
        ' already selected through table.*.
        Dim ListFields = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "' ", "porder asc")

        Dim istrb As String = " Select " & tablename & ".*"
        '開始檢查欄位定義
        For Each MyDr In ListFields
            '取出欄位值
            Dim fid As String = CType(MyDr.Item("fid"), String)

            Dim codeft As String = CType(MyDr.Item("codeft"), String)
            Dim extbname As String = CType(MyDr.Item("extbname"), String)
            Dim datatextl As String = CType(MyDr.Item("datatextl"), String) 'text極限

            Dim isquery As String = CType(MyDr.Item("isquery"), String)
            Dim isprint As String = CType(MyDr.Item("isprint"), String)
            Dim fieldtype As String = CType(MyDr.Item("fieldtype"), String)
            Dim ishplink As String = CType(MyDr.Item("ishplink"), String)
            Dim codeqr As String = CType(MyDr.Item("codeqr"), String)  '查詢比較條件
            Dim isorder As String = CType(MyDr.Item("isorder"), String)
            Dim JoinConditions As String = CType(MyDr.Item("JoinConditions"), String)
            Dim ddlcondtions As String = CType(MyDr.Item("DDLconditions"), String)
            Dim datavalued As String = CType(MyDr.Item("datavalued"), String)

            ' Only printed lookup fields add a text column and join text here; isdisplay is not
            ' consulted. Each extra column is appended after a leading comma.
            If extbname <> "" And isprint = "1" And datatextl <> "" Then
                Dim tmptablename As String = extbname
                istrb = istrb & "," & tmptablename & "." & datatextl & " as " & tmptablename & "_" & datatextl & " "
                ' JoinConditions is split on "@@". A segment containing "#s" is replaced by the
                ' UserProfile item named by its text before the first "#", and any other segment
                ' is appended after a space. For example, "inner join d on d.id=t.did@@deptf#s"
                ' adds the join text and then the deptf profile value.
                Dim v() = Split(JoinConditions, "@@", -1, CompareMethod.Binary)
                For Each k As String In v
                    If InStr(k, "#s", CompareMethod.Binary) <> 0 Then
                        fjstring += UserProfile.Items(Split(k, "#", -1, CompareMethod.Binary)(0))   '取樹狀過濾器的設定值
                    Else
                        fjstring = fjstring & " " & k
                    End If
                Next
            End If

            ' Builds the parent-page link pair in the same way as GenerateGridSQL, matching fid
            ' against the quoted lowercase key names.
            If pkstring.IndexOf("'" & fid.ToLower() & "'") > -1 Then
                If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                    If schemaTable.Columns(fid).DataType.ToString = "System.DateTime" Then
                        Hpstr = Hpstr + "+'&" & MyNameValueC(fid) & "='+char(39)+convert(nvarchar," & tablename & "." & fid & ",111)+char(39)"
                    Else
                        Hpstr = Hpstr + "+'&" & MyNameValueC(fid) & "='+char(39)+" & tablename & "." & fid & "+char(39)"
                    End If
                Else
                    Hpstr = Hpstr + "+'&" & MyNameValueC(fid) & "='+cast(" & tablename & "." & fid & " as nvarchar(300))"
                End If
            End If

            If SqlCheckpkstring.IndexOf("'" & fid.ToLower() & "'") > -1 Then
                If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                    If schemaTable.Columns(fid).DataType.ToString = "System.DateTime" Then
                        SqlCheckHpstr = SqlCheckHpstr + "+'&" & SqlCheckNameValueC(fid) & "='+char(39)+convert(nvarchar," & tablename & "." & fid & ",111)+char(39)"
                    Else
                        ' Here a string key is wrapped in ISNULL, so a null value gives an empty
                        ' pair value instead of turning the whole concatenated HpStrKey into NULL.
                        SqlCheckHpstr = SqlCheckHpstr + "+'&" & SqlCheckNameValueC(fid) & "='+char(39)+ISNULL(" & tablename & "." & fid & ",'')+char(39)"
                    End If
                Else
                    SqlCheckHpstr = SqlCheckHpstr + "+'&" & SqlCheckNameValueC(fid) & "='+cast(" & tablename & "." & fid & " as nvarchar(300))"
                End If
            End If

            '繫結專屬的條件
            '只有Grid才需要增加查詢條件功能,所以增加FormType = "g"
            If FormType = "g" And isquery = "1" And Not RequestValue Is Nothing Then
                ' Only grid forms that have request values get real filters, and each condition
                ' ends in "and ". In the single, more and little cases, an empty value, or a
                ' non-numeric value for a numeric field, adds nothing.
                If codeqr = "01" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        ' A dropdown field (codeft 03) left empty is restricted to the values its
                        ' DDLconditions query returns, or to the empty string.
                        If codeft = "03" And RequestValue(fid) = "" Then
                            Dim ddlp As String = ddlcondtions
                            ddlp = ddlp.ToLower
                            ' The lowercased DDL query is cut before its last " order by ",
                            ' because T-SQL rejects ORDER BY in a derived table without TOP. For
                            ' example, "select id from d order by name" becomes "select id from d
                            ' ".
                            If ddlp.IndexOf(" order by ") > -1 Then
                                ddlp = Left(ddlp, ddlp.LastIndexOf(" order by ") + 1)
                            End If
                            ' GetRealSQL is applied to the DDL query together with the request
                            ' values. The subquery is aliased ddl_ plus the field id, since a
                            ' derived table needs a name.
                            Dim ddlstr As String = " Select " & datavalued & " from (" & GetRealSQL(ddlp, False, Nothing, RequestValue) & ") ddl_" & fid

                            '多選
                            fstring = fstring & "(" & tablename & "." & fid & " in ( " & ddlstr & " ) or " + tablename + "." & fid & "='') and "
                        ElseIf RequestValue(fid) <> "" Then
                            ' Single quotes in the value are doubled so the value stays inside its
                            ' string literal.
                            fstring = fstring & tablename & "." & fid & "='" & Replace(RequestValue(fid), "'", "''") & "' and "

                        End If

                    Else
                        ' Numeric fields are written unquoted, and only when IsNumeric accepts the
                        ' value.
                        If IsNumeric(RequestValue(fid)) Then
                            fstring = fstring & tablename & "." & fid & "=" & RequestValue(fid).ToString & " and "
                        End If
                    End If
                ElseIf codeqr = "02" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        ' When an "end"+fid value exists, the field gets a between range;
                        ' otherwise it gets only a lower bound. From A to M gives "t.name between
                        ' 'A' and 'M' and ", and an empty start still yields ">= ''".
                        If RequestValue("end" & fid) <> "" Then
                            fstring = fstring & tablename & "." & fid & " between '" & Replace(RequestValue(fid), "'", "''") & "' and '" & Replace(RequestValue("end" & fid), "'", "''") & "' and "
                        Else
                            fstring = fstring & tablename & "." & fid & ">= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                        End If
                    Else
                        If IsNumeric(RequestValue(fid)) Then
                            If IsNumeric(RequestValue("end" & fid)) Then
                                fstring = fstring & tablename & "." & fid & " between " & RequestValue(fid).ToString & " and " & RequestValue("end" & fid).ToString & " and "
                            Else
                                fstring = fstring & tablename & "." & fid & ">= " & RequestValue(fid).ToString & " and "
                            End If
                        End If
                    End If
                ElseIf codeqr = "08" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        ' The like condition is added even for an empty value, where '%%' matches
                        ' every non-null string.
                        fstring = fstring & tablename & "." & fid & " like '%" & Replace(RequestValue(fid), "'", "''") & "%' and "
                    Else
                        If IsNumeric(RequestValue(fid)) Then
                            fstring = fstring & tablename & "." & fid & " like '%" & RequestValue(fid).ToString & "%' and "
                        End If
                    End If
                ElseIf codeqr = "03" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        If RequestValue(fid) <> "" Then
                            fstring = fstring & tablename & "." & fid & " >= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                        End If
                    Else
                        If IsNumeric(RequestValue(fid)) Then
                            fstring = fstring & tablename & "." & fid & " >=" & RequestValue(fid).ToString & " and "
                        End If
                    End If
                ElseIf codeqr = "04" Then
                    If fieldtype = "string" Or fieldtype = "date" Or fieldtype = "month" Then
                        If RequestValue(fid) <> "" Then
                            fstring = fstring & tablename & "." & fid & " <= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                        End If
                    Else
                        If IsNumeric(RequestValue(fid)) Then
                            fstring = fstring & tablename & "." & fid & " <=" & RequestValue(fid).ToString & " and "
                        End If
                    End If
                End If
            End If

            Dim TableAliaName As String  '設定Join的Table別名
            Dim Aliasfid As String

            ' Sorting through a lookup uses its alias and text column, held in Aliasfid so that
            ' fid keeps the field's own name.
            If extbname <> "" And isprint = "1" And datatextl <> "" Then
                TableAliaName = extbname
                Aliasfid = datatextl
            Else
                TableAliaName = tablename
                Aliasfid = fid
            End If

            If isorder = "1" Then   '順序:0不調整,1由小到大,2由大到小
                If MystrOrderby = "" Then
                    MystrOrderby = " order by " & TableAliaName & "." & Aliasfid & " asc "
                Else
                    MystrOrderby = MystrOrderby & "," & TableAliaName & "." & Aliasfid & " asc "
                End If
            ElseIf isorder = "2" Then   '順序:0不調整,1由小到大,2由大到小
                If MystrOrderby = "" Then
                    MystrOrderby = " order by " & TableAliaName & "." & Aliasfid & " desc "
                Else
                    MystrOrderby = MystrOrderby & "," & TableAliaName & "." & Aliasfid & " desc "
                End If
            End If
        Next

        MyDr = Nothing
        ListFields = Nothing

        ' The trailing "and " is cut in the same way as in GenerateGridSQL.
        If fstring <> "" Then fstring = " where " & Left(fstring, Len(fstring) - 4)
        ' Both link expressions drop their leading "+'&" and open with a quote. Only Hpstr gets
        ' its alias here; HpStrKey is added where the expression is used.
        If Hpstr <> "" Then Hpstr = "'" & Right(Hpstr, Len(Hpstr) - 3) & " as hpstr"
        If SqlCheckHpstr <> "" Then SqlCheckHpstr = "'" & Right(SqlCheckHpstr, Len(SqlCheckHpstr) - 3)

        Dim CategorySql As String = ""
        ' qryfilter is read from the model record of this grid, with DBNull treated as empty.
        Dim tmpmr As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)
        Dim qryfilter As String = IIf(IsDBNull(tmpmr.Item("qryfilter")), "", tmpmr.Item("qryfilter"))

        ' A custom filter query discards the generated filter and sort, and is parsed from its
        ' lowercased text.
        If qryfilter <> "" Then
            qryfilter = qryfilter.ToLower
            MystrOrderby = ""
            fstring = ""

            Dim selectColumns As String = ""

            ' The text must contain " from ", otherwise ss(1) does not exist, and ss(1) holds only
            ' the text up to any second " from ". For example, "select a,b from t where x=1 order
            ' by a" gives selectColumns "select a,b", fromString "t", fstring " where x=1" and the
            ' sort " order by a".
            Dim ss() = Split(qryfilter, " from ")
            selectColumns = ss(0)
            Dim wfstring As String = ss(1)
            Dim fromString As String

            If wfstring.IndexOf(" where ") > -1 Then
                fromString = Split(wfstring, " where ")(0)

                fstring = Split(wfstring, " where ")(1)

                If fstring.IndexOf(" order ") > -1 Then
                    MystrOrderby = " order " + Split(fstring, " order ")(1)
                    fstring = Split(fstring, " order ")(0)
                End If

                fstring = " where " + fstring
            ElseIf wfstring.IndexOf(" order ") > -1 Then
                fromString = Split(wfstring, " order ")(0)

                MystrOrderby = " order " + Split(wfstring, " order ")(1)
            Else
                fromString = wfstring
            End If

            ' The custom select list gets the same FieldListName, SqlKey and HpStrKey columns as
            ' the generated query, but no hpstr column.
            CategorySql = selectColumns
            CategorySql = CategorySql + ",'' As FieldListName,"
            CategorySql = CategorySql + " '' as SqlKey,"
            CategorySql = CategorySql & IIf(SqlCheckHpstr <> "", SqlCheckHpstr, "''") & " as HpStrKey"
            CategorySql = CategorySql & " from " & fromString

            ' A non-blank WhereString replaces the filter's own where clause. Because fstring has
            ' just been cleared, it is always added with Where.
            If Trim(WhereString) <> "" Then fstring = ""
            CategorySql = CategorySql + fstring

            If Trim(WhereString) <> "" Then
                If fstring.IndexOf(" where ") > -1 Then
                    CategorySql = CategorySql + " and " + WhereString
                Else
                    CategorySql = CategorySql + " Where " + WhereString
                End If
            End If

            CategorySql = CategorySql + MystrOrderby
        Else
            ' In the generated path the select list is table.* plus the lookup texts and the fixed
            ' extra columns, with '' as hpstr when no parent keys matched.
            CategorySql = istrb
            CategorySql = CategorySql + ",'' As FieldListName,"
            CategorySql = CategorySql & IIf(Hpstr <> "", Hpstr, "'' as hpstr") & ", '' as SqlKey,"
            CategorySql = CategorySql & IIf(SqlCheckHpstr <> "", SqlCheckHpstr, "''") & " as HpStrKey"
            CategorySql = CategorySql & " From " & tablename & MyJoinFid & " "

            If Trim(WhereString) <> "" Then fstring = ""

            ' fjstring supplies the lookup joins and profile values between the FROM table and the
            ' where clause, and fstring is empty whenever WhereString is used.
            CategorySql = CategorySql & fjstring & fstring

            If Trim(WhereString) <> "" Then
                If Trim(fstring) <> "" Then
                    CategorySql = CategorySql + " and " + WhereString
                Else
                    CategorySql = CategorySql + " Where " + WhereString
                End If
            End If

            CategorySql = CategorySql & " " & MystrOrderby
        End If

        tmpmr = Nothing

        Return CategorySql
    End Function

    Public Overrides Function SendMessage(ByVal ExecSqlstring As String) As String
        If Trim(ExecSqlstring) <> String.Empty Then
            '回傳id到class input moduleinfo
            Dim returnstring As String = String.Empty
            Dim dataProvider As BaseDataProvider = Nothing
            Try
                Dim executesql As String = "insert into BatchService(sqlstr)values(@sqlstr);select @@identity"
                dataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass
                Dim sqlcommand As SqlClient.SqlCommand = dataProvider.GetCommand(executesql)
                sqlcommand.Parameters.AddWithValue("@sqlstr", ExecSqlstring)

                Dim obj = dataProvider.ExecuteScalar(executesql)

                If IsDBNull(obj) = False Then
                    returnstring = obj.ToString
                End If
            Catch ex As Exception
                Throw ex
            Finally
                If dataProvider IsNot Nothing Then
                    dataProvider.Disconnect()
                    dataProvider.Dispose()
                End If
            End Try
            Return returnstring
        Else
            Return String.Empty
        End If
    End Function

    Public Overrides Function CheckIsFinished(ByVal BatchID As String) As Boolean
        Dim returnValue As Boolean = False
        ' Val reads the leading number of BatchID, so "12abc" gives batchid=12 and non-numeric
        ' text gives 0. The id is written without quotes.
        Dim checkSql As String = "select isnull(errMessage,'') from BatchService where batchid=" + CStr(Val(BatchID))
        Dim dataprovider As BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass
        Dim result As Object = dataprovider.ExecuteScalar(checkSql)
        dataprovider.Disconnect()
        dataprovider.Dispose()

        ' isnull turns a null errMessage into '', so an existing row yields "" and counts as not
        ' finished. True comes only when no row is returned.
        If result Is Nothing Or IsDBNull(result) Then
            '完成
            returnValue = True
        ElseIf result.ToString = "" Then
            returnValue = False
        Else
            ' Any other text is taken as the batch's error message and raised as an exception.
            Throw New Exception(result.ToString)
        End If

        Return returnValue
    End Function
End Class
