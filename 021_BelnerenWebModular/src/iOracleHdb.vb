' Builds Oracle SELECT text for a data grid and for a tree view from field metadata rows read
' through iXmlProvider ("apfield", plus "apkey" for the grid), checked against the table schema
' from the database provider. Each generator walks the metadata rows in porder order and grows
' separate string pieces (select list, link-string expression, lookup joins, filters, order by).
' Those pieces are stitched together at the end, trimming leading or trailing connectors. Both
' generators read Gid, Pgid and FormType from the provider's state; GenerateGridSQL assigns Gid
' itself, while GetTreeViewSql uses whatever Gid was set before it is called. Option Strict Off
' lets the untyped DataRow items be used directly as strings.
Option Strict Off
Imports System.Xml.Serialization
Imports System.Web.HttpContext
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Imports System.Data.OleDb
Public Class iOracleHdb
    Inherits iProvider
    ''' <summary>
    ''' Returns one SELECT whose columns are the base-table fields, lookup display fields, an hpstr
    ''' link expression and a GridRowDisabled expression. Query fields are not filled with values
    ''' here; each becomes an @@ placeholder token inside the WHERE text.
    ''' </summary>
    Public Overrides Function GenerateGridSQL(ByVal _Gid As String) As String
        Dim DesingField As String = ""
        Dim _cnt As Integer = 0
        ' Gid is assigned before anything reads it, because the table name lookup and every
        ' metadata filter below use it.
        Gid = _Gid
        Dim TableName As String = ModularService.GetTableName(Gid)
        Dim PageType As String = ModularService.GetPageType(Pgid)
        Dim Dr As DataRow
        Dim Db As BaseDataProvider
        Db = DbSelector.GetDbClass
        Dim AllDS As DataTable
        ' Only the schema is loaded; it supplies the primary key, the column-exists check and
        ' column DataTypes, never row data.
        AllDS = Db.GetDataTableSchemaOnly(TableName)


        Dim wherestr As String
        Dim condstr As String
        Dim joinstr As String
        Dim linestr As String
        Dim nullstr As String
        Dim OrderBy As String
        Dim sqlselect As String
        Dim dsql As String


        Dim mtempgroup As String


        Dim RequestField As String
        Dim JoinCondition As String
        Dim tempparentkey As String = ""

        Dim htParents As New System.Collections.Specialized.NameValueCollection
        Db.Dispose()

        'check key
        Dim Drchecks As DataRow()
        ' When apkey rows exist for this grid, their parentkey values are the link keys and
        ' bodykey is the name written into the link. Otherwise the primary key columns are used,
        ' each mapped to its own name.
        Drchecks = Belneren.Web.DataAccess.iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" + Gid + "'")


        If Drchecks.Length > 0 Then

            For Each dr_checkkey As DataRow In Drchecks
                If tempparentkey = "" Then
                    ' tempparentkey becomes a quoted lowercase list such as 'id','code'. It serves
                    ' both as an SQL IN list and as a membership test, where the quotes stop 'id'
                    ' from matching inside 'userid'.
                    tempparentkey = tempparentkey + ("'" + dr_checkkey.Item("parentkey").ToLower + "'")
                Else
                    tempparentkey = tempparentkey + (",'" + dr_checkkey.Item("parentkey").ToLower + "'")
                End If
                ' NameValueCollection.Add on a key already present joins the values with a comma,
                ' so duplicate parentkey rows yield a combined name.
                htParents.Add(dr_checkkey.Item("parentkey"), dr_checkkey.Item("bodykey"))
            Next

        Else
            For Each CurCol As DataColumn In AllDS.PrimaryKey
                If tempparentkey = "" Then
                    tempparentkey = tempparentkey + ("'" + CurCol.ColumnName.ToLower + "'")
                Else
                    tempparentkey = tempparentkey + (",'" + CurCol.ColumnName.ToLower + "'")
                End If
                htParents.Add(CurCol.ColumnName.ToLower, CurCol.ColumnName.ToLower())
            Next
        End If

        ' Picks the metadata rows that matter: query fields, key fields, displayed fields and
        ' printed fields.
        condstr = "gid='" + gid + "' and (isquery='1' or fid in (" + tempparentkey + ") or isdisplay='1' or isprint='1')"

        ' With no key at all the IN list would be empty, which is invalid SQL, so that clause is
        ' dropped.
        If tempparentkey = "" Then
            condstr = "gid='" + gid + "' and (isquery='1' or isdisplay='1' or isprint='1')"
        End If
        ' Page types 17 and 19 take every field of the grid regardless of flags.
        If PageType = "17" Or PageType = "19" Then
            condstr = "gid='" + Gid + "'"
        End If
        Db.Dispose()

        nullstr = ""


        ' nullstr is the expression later aliased GridRowDisabled; forms other than g and bg get
        ' an empty string literal.
        If FormType = "g" Or FormType = "bg" Then
            nullstr = GetGridDisabledSQL(TableName)
        Else
            nullstr = "''"
        End If
        Dim Drs As DataRow()


        Drs = Belneren.Web.DataAccess.iXmlProvider.SelectRecordsRunTime("apfield", Pgid, condstr, "porder asc")


        sqlselect = " Select "


        For Each Dr In Drs
            Dim fid As String
            Dim CodeFt As String
            Dim CodeQr As String
            Dim HpLink As String
            Dim tb As String
            Dim tbl As String
            Dim tl As String
            Dim IsQuery As String
            Dim IsDisplay As String
            Dim IsOrder As String
            Dim IsPrint As String
            Dim OrderAlias As String
            Dim TableAlias As String
            Dim tableOrder As String

            fid = Dr.Item("fid")
            CodeFt = Dr.Item("codeft")

            ' Only a g form on page type 19 reads its lookup table from extbnameg.
            If FormType = "g" And PageType = "19" Then
                tb = Dr.Item("extbnameg")
            Else
                tb = Dr.Item("extbname")
            End If
            tbl = Dr.Item("datatextl")
            IsQuery = Dr.Item("isquery")
            IsDisplay = Dr.Item("isdisplay")
            tl = Dr.Item("fieldtype")
            HpLink = Dr.Item("ishplink")
            CodeQr = Dr.Item("codeqr")
            IsPrint = Dr.Item("isprint")
            IsOrder = Dr.Item("isorder")
            JoinCondition = Dr.Item("JoinConditions")
            'fetch source-fields
            If AllDS.Columns.Contains(fid) Then
                sqlselect = sqlselect + TableName + "." + fid + ","
            End If
            If tb <> "" And (IsDisplay = "1" Or IsPrint = "1") And tbl <> "" Then
                tb = Trim(tb)
                ' extbname may hold "table alias", e.g. "dept d" gives alias d, and a datatextl of
                ' dname then adds "d.dname as d_dname, " to the select list.
                If InStr(tb, " ") Then
                    TableAlias = Split(tb)(1)
                Else
                    TableAlias = tb
                End If
                'add dispaly-fields
                sqlselect = sqlselect + "" + TableAlias + "." + tbl + " as " + TableAlias + "_" + tbl + ", "

                Dim SqlTempAppend As String
                ' The added leading space lets a condition that starts with "join" still match "
                ' join ". Explicit joins go after FROM; any other condition is ANDed into joinstr
                ' and its table is listed after a comma as an implicit join.
                SqlTempAppend = " " + JoinCondition
                If InStr(SqlTempAppend.ToLower, " join ") Then
                    mtempgroup = mtempgroup + SqlTempAppend
                Else
                    joinstr = joinstr + " and " + SqlTempAppend
                    linestr = linestr + "," + tb
                End If
            End If

            ' Key fields feed the hpstr expression, which Oracle builds per row by concatenation
            ' with ||.
            If tempparentkey.ToLower.IndexOf("'" & fid.ToLower & "'") > -1 Then

                If RequestField <> "" Then
                    RequestField = RequestField + "||'&'"
                End If

                ' Date columns are formatted as rrrr/MM/dd, string keys are wrapped in chr(39)
                ' quotes and numbers pass through TO_CHAR; the name before = comes from htParents.
                If tl = "string" Or tl = "date" Then
                    If AllDS.Columns(fid).DataType.ToString = "System.DateTime" Then
                        RequestField = RequestField + "||'" + htParents.Item(fid) + "='||TO_CHAR(" + TableName + "." + fid & ",'rrrr/MM/dd')"
                    Else
                        RequestField = RequestField + "||'" + htParents.Item(fid) + "='||chr(39)||TO_CHAR(" + TableName + "." + fid & ")||chr(39)"

                    End If
                Else
                    RequestField = RequestField + "||'" + htParents.Item(fid) + "='|| TO_CHAR(" + TableName + "." + fid + " )"
                End If

            End If
            ' FormType g is matched exactly, qu in any case. codeqr 01, 02, 08, 03 and 04 become
            ' the single, between, like, more and little tokens, typed str or int by fieldtype;
            ' any other code adds no token. Each token ends in "and ".
            If (FormType = "g" Or UCase(FormType) = "QU") And IsQuery = "1" Then

                If CodeQr = "01" Then
                    If tl = "string" Or tl = "date" Or tl = "month" Then
                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#str#single @@ and "
                    Else
                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#int#single @@ and "
                    End If
                ElseIf CodeQr = "02" Then

                    If tl = "string" Or tl = "date" Or tl = "month" Then
                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#str#between @@ and "
                    Else
                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#int#between @@ and "
                    End If
                ElseIf CodeQr = "08" Then

                    If tl = "string" Or tl = "date" Or tl = "month" Then

                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#str#like @@ and "
                    Else

                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#int#like @@ and "
                    End If
                ElseIf CodeQr = "03" Then
                    If tl = "string" Or tl = "date" Or tl = "month" Then
                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#str#more @@ and "
                    Else
                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#int#more @@ and "
                    End If
                ElseIf CodeQr = "04" Then
                    If tl = "string" Or tl = "date" Or tl = "month" Then
                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#str#little @@ and "
                    Else
                        wherestr = wherestr & "@@ " & fid & "#" & TableName & "#int#little @@ and "
                    End If

                End If
            End If

            ' A lookup display field sorts by its alias column, any other field by the base-table
            ' column.
            If tb <> "" And (IsDisplay = "1" Or IsPrint = "1") And tbl <> "" Then
                OrderAlias = TableAlias
                tableOrder = tbl
            Else
                OrderAlias = TableName
                tableOrder = fid
            End If

            ' isorder 1 sorts ascending and 2 descending; other values add nothing, and sort keys
            ' keep porder sequence.
            If IsOrder = "1" Then
                If OrderBy = "" Then
                    OrderBy = " order by " + OrderAlias + "." + tableOrder + " asc "
                Else
                    OrderBy = OrderBy + "," + OrderAlias + "." + tableOrder + " asc "
                End If
            ElseIf IsOrder = "2" Then
                If OrderBy = "" Then
                    OrderBy = " order by " + OrderAlias + "." + tableOrder + " desc "
                Else
                    OrderBy = OrderBy + "," + OrderAlias + "." + tableOrder + " desc "
                End If
            End If

        Next

        AllDS.Dispose()

        'garbage clean
        Dr = Nothing

        Drs = Nothing


        ' Only one piece receives WHERE. A non-empty wherestr loses its trailing "and "; otherwise
        ' joinstr loses the " and" at its head. When both exist, joinstr keeps its connector so it
        ' can follow wherestr.
        If wherestr <> "" Then
            wherestr = " where " + Left(wherestr, Len(wherestr) - 4)
        ElseIf joinstr <> "" Then
            joinstr = " where " + Right(joinstr, Len(joinstr) - 4)
        End If

        ' The extra condition from getWhereString applies only to g forms. It is appended without
        ' a connector, so it must begin with one; used alone, its first four characters are cut
        ' before WHERE is added.
        dsql = Belneren.Web.Business.Business.getWhereString(TableName, Pgid, "")
        If Trim(dsql) <> "" And FormType = "g" Then
            If Trim(wherestr + joinstr) <> "" Then
                wherestr = wherestr + joinstr + " " + dsql + " "
            Else
                wherestr = " where " + Right(dsql, Len(dsql) - 4) & " "
            End If
        Else
            wherestr = wherestr & joinstr
        End If

        ' Cutting three characters removes the leading "||'", e.g. "||'id='|| TO_CHAR(t.id )"
        ' becomes "'id='|| TO_CHAR(t.id ) as hpstr,".
        If RequestField <> "" Then
            RequestField = "'" + Right(RequestField, Len(RequestField) - 3) + " as hpstr,"
        Else
            RequestField = "'' as hpstr,"
        End If
        ' Yields text like " Select t.id,d.dname as d_dname, ... as hpstr,'' as GridRowDisabled
        ' from t,dept d  where ... order by ...", with linestr already starting with a comma.
        Return sqlselect + RequestField + nullstr + " as GridRowDisabled from " + TableName + linestr + " " + mtempgroup + wherestr + OrderBy
    End Function


    Public Overrides Function GenerateQueryGridSQL(ByVal _Gid As String) As String

    End Function

    ''' <summary>
    ''' Returns a SELECT with one FieldListName label made from display fields joined by '/', an
    ''' optional hpstr link, and SqlKey, the concatenated primary key. Unlike the grid, query
    ''' filters are written with literal values from RequestValue, and the caller's WhereString is
    ''' appended last.
    ''' </summary>
    Public Overrides Function GetTreeViewSql(Optional ByVal WhereString As String = "") As String

        Dim DesingField As String = ""
        Dim _cnt As Integer = 0
        Dim TableName As String = ModularService.GetTableName(Gid)

        Dim Db As BaseDataProvider = DbSelector.GetDbClass
        Dim AllDS As DataTable

        AllDS = Db.GetDataTableSchemaOnly(TableName)

        Dim wherestr As String
        Dim joinstr As String
        Dim linestr As String
        Dim groupstr As String
        Dim OrderBy As String
        Dim HpFieldList As String


        Dim RequestField As String
        Dim RequestField1 As String

        Dim aryStr As String() 'ver1.2
        Dim AppendStr As String 'ver1.2

        ' groupstr holds the primary key as a quoted lowercase list; it drives field selection,
        ' the link test and SqlKey.
        For Each CurCol As DataColumn In AllDS.PrimaryKey
            If groupstr = "" Then
                groupstr += "'" + CurCol.ColumnName.ToLower + "'"
            Else
                groupstr += ",'" + CurCol.ColumnName.ToLower + "'"
            End If
        Next

        ' A tree cannot be built without a primary key, so the method throws instead of returning
        ' SQL.
        If groupstr = "" Then
            Throw New Exception(TableName & "主键未定义，无法建立Tree！")
        Else
            Dim ParentDr As DataRow
            Dim Drs As DataRow()
            AllDS.Dispose()
            Db.Dispose()
            Drs = Belneren.Web.DataAccess.iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" + Gid + "' and (isquery='1' or fid in (" & groupstr & ") or isdisplay='1' )", "porder asc")
            HpFieldList = ""

            Dim SqlJoin As String
            For Each ParentDr In Drs
                Dim fid As String
                Dim CodeFt As String
                Dim CodeQr As String
                Dim HpLink As String
                Dim tb As String
                Dim tbl As String
                Dim tl As String
                Dim IsQuery As String
                Dim IsDisplay As String
                Dim IsOrder As String
                Dim OrderAlias As String
                Dim TableAlias As String
                Dim tableOrder As String

                fid = ParentDr.Item("fid")
                CodeFt = ParentDr.Item("codeft")
                tb = ParentDr.Item("extbname")
                tbl = ParentDr.Item("datatextl")
                IsQuery = ParentDr.Item("isquery")
                ' The isprint column, not isdisplay, decides here which fields contribute label
                ' text and lookups.
                IsDisplay = ParentDr.Item("isprint")
                tl = ParentDr.Item("fieldtype")
                HpLink = ParentDr.Item("ishplink")
                CodeQr = ParentDr.Item("codeqr")
                IsOrder = ParentDr.Item("isorder")
                SqlJoin = ParentDr.Item("JoinConditions")
                'fetch disp-fields

                If tb <> "" And IsDisplay = "1" And tbl <> "" Then
                    tb = Trim(tb)
                    If InStr(tb, " ") Then
                        TableAlias = Split(tb)(1)
                    Else
                        TableAlias = tb
                    End If
                    'add dispaly-fields
                    HpFieldList = HpFieldList + TableAlias + "." + tbl & "||'/'||"

                    AppendStr = ""
                    ' Pieces between @@ marks that contain #s are replaced by the UserProfile item
                    ' named before #. "d.org=@@orgid#s@@" splits into "d.org=", "orgid#s" and "",
                    ' giving " d.org=" plus that item plus " ".
                    aryStr = Split(SqlJoin, "@@")
                    For Each Str As String In aryStr
                        If InStr(Str, "#s") Then
                            AppendStr = AppendStr + UserProfile.Items(Split(Str, "#")(0))
                        Else
                            AppendStr = AppendStr + " " + Str
                        End If

                    Next

                    ' As in the grid, explicit joins are placed after FROM, and other conditions
                    ' become ANDed filters with the table added to the FROM list.
                    If InStr(AppendStr.ToLower, " join ") Then
                        joinstr = joinstr + AppendStr
                    Else
                        wherestr = wherestr + " and " + AppendStr
                        linestr = linestr + "," + tb
                    End If

                Else
                    ' NVL keeps a null column from leaving its label slot empty; strings show a
                    ' space and numbers show 0.
                    If IsDisplay = "1" Then
                        If tl = "string" Or tl = "date" Or tl = "month" Then
                            HpFieldList = HpFieldList & "NVL(" & TableName & "." & fid & ",' ')" + "||'/'||"
                        Else
                            HpFieldList = HpFieldList & "TO_CHAR(NVL(" & TableName & "." & fid & ",0))" + "||'/'||"
                        End If
                    End If
                End If
                'fetch hrefs
                If groupstr.ToLower.IndexOf("'" & fid.ToLower & "'") > -1 Then

                    If RequestField <> "" Then
                        RequestField = RequestField + "||'&'"
                    End If

                    If tl = "string" Or tl = "date" Or tl = "month" Then
                        RequestField = RequestField + "||'" + fid + "='||chr(39)||" + TableName + "." + fid & "||chr(39)"
                    Else
                        RequestField = RequestField + "||'" + fid + "='|| to_char(" + TableName + "." + fid + " )"
                    End If
                End If

                'QUERY PARAMETERS
                If FormType = "g" And IsQuery = "1" And Not RequestValue Is Nothing Then
                    If CodeQr = "01" Then
                        If tl = "string" Or tl = "date" Or tl = "month" Then
                            If RequestValue(fid) <> "" Then
                                RequestField1 = RequestField1 & TableName & "." & fid & "='" & Replace(RequestValue(fid), "'", "''") & "' and "
                            End If
                        Else
                            If CStr(RequestValue(fid)) <> "" Then
                                RequestField1 = RequestField1 & TableName & "." & fid & "=" & NumericLiteral(RequestValue(fid)) & " and "
                            End If
                        End If
                    ElseIf CodeQr = "02" Then
                        If tl = "string" Or tl = "date" Or tl = "month" Then
                            ' An end-prefixed value turns a range into BETWEEN; with only the
                            ' start value present it becomes >=.
                            If RequestValue("end" & fid) <> "" Then
                                RequestField1 = RequestField1 & TableName & "." & fid & " between '" & Replace(RequestValue(fid), "'", "''") & "' and '" & Replace(RequestValue("end" & fid), "'", "''") & "' and "
                            ElseIf RequestValue(fid) <> "" Then
                                RequestField1 = RequestField1 & TableName & "." & fid & ">= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                            End If
                        Else
                            If CStr(RequestValue("end" & fid)) <> "" Then
                                RequestField1 = RequestField1 & TableName & "." & fid & " between " & NumericLiteral(RequestValue(fid)) & " and " & NumericLiteral(RequestValue("end" & fid)) & " and "
                            ElseIf CStr(RequestValue(fid)) <> "" Then
                                RequestField1 = RequestField1 & TableName & "." & fid & ">= " & NumericLiteral(RequestValue(fid)) & " and "
                            End If
                        End If
                    ElseIf CodeQr = "08" Then
                        If tl = "string" Or tl = "date" Or tl = "month" Then
                            ' The like filter is added even for an empty value, giving like '%%'.
                            RequestField1 = RequestField1 & TableName & "." & fid & " like '%" & Replace(RequestValue(fid), "'", "''") & "%' and "
                        Else
                            RequestField1 = RequestField1 & TableName & "." & fid & " like '%" & Replace(CStr(RequestValue(fid)), "'", "''") & "%' and "
                        End If
                    ElseIf CodeQr = "03" And RequestValue(fid) <> "" Then
                        If tl = "string" Or tl = "date" Or tl = "month" Then
                            RequestField1 = RequestField1 & TableName & "." & fid & " >= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                        Else
                            RequestField1 = RequestField1 & TableName & "." & fid & " >=" & NumericLiteral(RequestValue(fid)) & " and "
                        End If
                    ElseIf CodeQr = "04" And RequestValue(fid) <> "" Then
                        If tl = "string" Or tl = "date" Or tl = "month" Then
                            RequestField1 = RequestField1 & TableName & "." & fid & " <= '" & Replace(RequestValue(fid), "'", "''") & "' and "
                        Else
                            RequestField1 = RequestField1 & TableName & "." & fid & " <=" & NumericLiteral(RequestValue(fid)) & " and "
                        End If
                    End If
                End If
                'END QUER PARAMETERS

                If tb <> "" And IsDisplay = "1" And tbl <> "" Then
                    OrderAlias = TableAlias
                    tableOrder = tbl
                Else
                    OrderAlias = TableName
                    tableOrder = fid
                End If
                If IsOrder = "1" Then
                    If OrderBy = "" Then
                        OrderBy = " order by " + OrderAlias + "." + tableOrder + " asc "
                    Else
                        OrderBy = OrderBy + "," + OrderAlias + "." + tableOrder + " asc "
                    End If
                ElseIf IsOrder = "2" Then
                    If OrderBy = "" Then
                        OrderBy = " order by " + OrderAlias + "." + tableOrder + " desc "
                    Else
                        OrderBy = OrderBy + "," + OrderAlias + "." + tableOrder + " desc "
                    End If
                End If

            Next

            ParentDr = Nothing


            Drs = Nothing

            ' As in the grid, only one piece gets WHERE; RequestField1 drops its trailing "and ",
            ' otherwise wherestr drops its leading " and".
            If RequestField1 <> "" Then
                RequestField1 = " where " + Left(RequestField1, Len(RequestField1) - 4)
            ElseIf wherestr <> "" Then
                wherestr = " where " + Right(wherestr, Len(wherestr) - 4)
            End If


            If RequestField <> "" Then
                ' The leading comma places hpstr after the label column; three characters are cut
                ' to remove the initial "||'".
                RequestField = ",'" + Right(RequestField, Len(RequestField) - 3) + " as hpstr"
            End If

            Dim FieldListName As String
            Dim SqlKey As String
            SqlKey = ""
            FieldListName = ""
            ' For groupstr 'id','code' on table T, this gives "id||T.code", and the next line
            ' prefixes it to "T.id||T.code".
            SqlKey = groupstr.Replace(",", "||" & TableName & ".").Replace("'", "")
            SqlKey = TableName & "." & SqlKey

            FieldListName = "Select "
            ' Cutting seven characters removes the final ||'/'|| separator.
            FieldListName = FieldListName & Left(HpFieldList, HpFieldList.Length - 7) & " As FieldListName"
            FieldListName = FieldListName & RequestField & "," & SqlKey & " as SqlKey"
            FieldListName = FieldListName & " From " & TableName & linestr & " "


            ' Explicit joins must precede the filters, which is why joinstr comes before the WHERE
            ' pieces.
            FieldListName = FieldListName & joinstr & RequestField1 & wherestr


            ' WhereString is joined with AND when a WHERE already exists, or opens the WHERE
            ' itself.
            If Trim(RequestField1 & wherestr) <> "" Then
                If Trim(WhereString) <> "" Then
                    FieldListName = FieldListName & " and " & WhereString
                End If
            Else
                If Trim(WhereString) <> "" Then
                    FieldListName = FieldListName & " Where " & WhereString
                End If
            End If
            FieldListName = FieldListName + OrderBy

            Return FieldListName
        End If
    End Function

    ''' <summary>
    ''' Turns a request value into an SQL numeric literal when it parses as a decimal in invariant
    ''' culture, with exponents allowed; "1e3" becomes 1000. Anything else, such as "12,5", is
    ''' emitted as a quoted string with doubled quotes, and an empty value gives ''.
    ''' </summary>
    Private Function NumericLiteral(ByVal value As Object) As String
        Dim text As String = CStr(value)
        Dim number As Decimal
        If Decimal.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, number) Then
            Return number.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "'" & Replace(text, "'", "''") & "'"
    End Function

    Public Overrides Function SendMessage(ByVal ExecSqlstring As String) As String
        Return String.Empty
    End Function

    Public Overrides Function CheckIsFinished(ByVal BatchID As String) As Boolean

    End Function

    ''' <summary>
    ''' Reads and writes straight through to the base class, so a Gid set by GenerateGridSQL is the
    ''' one GetTreeViewSql later uses.
    ''' </summary>
    Public Overrides Property Gid() As String
        Get
            Return MyBase.Gid
        End Get
        Set(ByVal value As String)
            MyBase.Gid = value
        End Set
    End Property
End Class
