' Builds MySQL SELECT statements as text for a grid, a query grid and a tree view, driven by
' per-field "apfield" rows that iXmlProvider.SelectRecordsRunTime returns for the page Pgid and
' the grid Gid, sorted by porder. Each generator resolves the table name, walks those rows once,
' and collects select columns, join text, a filter, an hpstr expression that renders key fields as
' "name='value'" pairs, and an ORDER BY clause, then joins them in one fixed order. The two grid
' generators put "@@ field#table#type#op @@" tokens in the WHERE text instead of values.
' GetTreeViewSql writes literal conditions from RequestValue through SqlText and SqlNumber.
' GetTreeViewSql reads Gid without setting it, so Gid must be assigned before it is called.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports System.Data
Imports System.Collections.Specialized

#Region " iMySqlHdb "
''' <summary>
''' Overrides the iProvider SQL members using MySQL functions such as DATE_FORMAT, IFNULL and
''' CAST(... as char).
''' </summary>
Public Class iMySqlHdb
    Inherits iProvider

    ''' <summary>
    ''' Holds no value of its own: reads and writes go to the base Gid, which both grid generators
    ''' assign and GetTreeViewSql reads.
    ''' </summary>
    Public Overrides Property Gid As String
        Get
            Return MyBase.Gid
        End Get
        Set(ByVal value As String)
            MyBase.Gid = value
        End Set
    End Property

    ''' <summary>
    ''' Returns "select cols, hpstr, GridRowDisabled from table joins where order" for grid Gid. It
    ''' throws, with the table name as message, when none of the selected field rows is a key field,
    ''' because hpstr cannot be built then.
    ''' </summary>
    Public Overrides Function GenerateGridSQL(ByVal _Gid As String) As String
        Dim _SQLWhere, _returnSql, _SQLOrder, _Senttime As String
        _returnSql = ""
        Dim i As Integer = 0
        ' Stored first, because the table lookup, the apkey and apfield filters and the token text
        ' below all read Gid.
        Gid = _Gid
        Dim tableName As String = ModularService.GetTableName(Gid)
        Dim strPgType As String = ModularService.GetPageType(Pgid)
        Dim FieldNameQueryK, codeft, extbname, datatextl, SQLLinks, SQLFromTable, s_mCode, returnString As String
        Dim FieldType, strCodeQR, isquery, isdisplay, ishplink, isPrint, isorder, JoinConditions As String
        Dim Rows, SQLWhere, FieldNameQueryHtml, tbname, fieldname As String
        Dim TempArray As NameValueCollection
        Dim bRow As DataRow
        Dim CodeQr As DataRow()
        FieldNameQueryK = ""
        TempArray = New NameValueCollection
        Dim Bp As BaseDataProvider
        Bp = DbSelector.GetDbClass
        ' The schema-only table serves three uses: the primary key list, the Columns.Contains
        ' check that decides which fields are real columns, and DateTime detection for key
        ' formatting.
        Dim DataTable = Bp.GetDataTableSchemaOnly(tableName)
        Bp.Dispose()
        ' Parent-key rows, when any exist, replace the primary key. FieldNameQueryK gets the
        ' quoted lower-case parentkey names, and TempArray maps each parentkey to the bodykey used
        ' as the link parameter name. For example, parentkey "OrderId" with bodykey "oid" gives
        ' FieldNameQueryK "'orderid'" and TempArray("OrderId") = "oid".
        Dim parentkeys = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" & Gid & "'")
        If parentkeys.Length > 0 Then
            For Each parentkey In parentkeys
                If FieldNameQueryK = "" Then
                    FieldNameQueryK += "'" + parentkey("parentkey").ToLower() + "'"
                Else
                    FieldNameQueryK += ",'" + parentkey("parentkey").ToLower + "'"
                End If
                TempArray.Add(parentkey("parentkey"), parentkey("bodykey"))
            Next
        Else
            ' Without parent keys, each primary-key column links under its own lower-case name.
            ' Later TempArray lookups use the field id's original case, which still matches
            ' because NameValueCollection keys compare case-insensitively by default.
            For Each primarykey In DataTable.PrimaryKey
                If FieldNameQueryK = "" Then
                    FieldNameQueryK += "'" + primarykey.ColumnName.ToLower + "'"
                Else
                    FieldNameQueryK += ",'" + primarykey.ColumnName.ToLower + "'"
                End If
                TempArray.Add(primarykey.ColumnName.ToLower, primarykey.ColumnName.ToLower)
            Next
        End If
        ' Fetches the fields that are queried, shown, printed, or are key fields. Key fields must
        ' be fetched so that hpstr can be built from them.
        SQLWhere = "gid='" + Gid + "' and (isquery='1' or fid in (" + FieldNameQueryK + ") or isdisplay='1' or isprint='1')"
        ' With no keys the "fid in ()" list would be empty, so that term is dropped.
        If FieldNameQueryK = "" Then
            SQLWhere = "gid='" + Gid + "' and (isquery='1' or isdisplay='1' or isprint='1')"
        End If
        ' Page types 17 and 19 take every field of the grid, whatever its flags.
        If strPgType = "17" Or strPgType = "19" Then SQLWhere = "gid='" + Gid + "'"
        Dim gridDisabledSQL As String = ""
        ' Only form types g and bg compute a row-disabled expression. Other forms select the
        ' literal '' so the GridRowDisabled column always exists.
        If FormType = "g" Or FormType = "bg" Then
            gridDisabledSQL = GetGridDisabledSQL(tableName)
        Else
            gridDisabledSQL = "''"
        End If
        CodeQr = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, SQLWhere, "porder asc")
        Rows = " Select "
        For Each bRow In CodeQr
            FieldNameQueryHtml = bRow("fid")
            codeft = bRow("codeft")
            ' Widget grids (page type 19 shown as g) read the lookup table from extbnameg instead
            ' of extbname.
            If FormType = "g" And strPgType = "19" Then 'Widget
                extbname = bRow("extbnameg")
            Else
                extbname = bRow("extbname")
            End If

            datatextl = bRow("datatextl")
            isquery = bRow("isquery")
            isdisplay = bRow("isdisplay")
            FieldType = bRow("fieldtype")
            ishplink = bRow("ishplink")
            strCodeQR = bRow("codeqr")
            isPrint = bRow("isprint")
            isorder = bRow("isorder")
            JoinConditions = bRow("JoinConditions")
            ' Only fields that exist as columns of the base table are selected directly. Each one
            ' ends with a comma, which separates it from the hpstr expression appended after Rows.
            If DataTable.Columns.Contains(FieldNameQueryHtml) Then
                Rows += tableName + "." + FieldNameQueryHtml + ","
            End If
            ' A shown or printed lookup field selects its text column under an alias and appends
            ' its JoinConditions to the joins unchanged. For example, extbname "dept" with
            ' datatextl "name" adds "dept.name as dept_name,".
            If extbname <> "" And (isdisplay = "1" Or isPrint = "1") And datatextl <> "" Then
                codeft = extbname
                Rows += codeft & "." & datatextl & " as " & codeft & "_" & datatextl & ","
                SQLLinks += " " + JoinConditions

            End If
            ' Matching on the quoted lower-case name prevents partial hits, so 'id' does not match
            ' inside 'orderid'. Each key adds a concat fragment that starts with ",'&param='".
            If FieldNameQueryK.IndexOf("'" & FieldNameQueryHtml.ToLower & "'") > -1 Then
                If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                    ' DateTime key columns are formatted with DATE_FORMAT so the link value has a
                    ' fixed date layout. Other string-like keys are wrapped in char(39) single
                    ' quotes as they are.
                    If DataTable.Columns(FieldNameQueryHtml).DataType.ToString = "System.DateTime" Then
                        returnString += ",'&" + TempArray(FieldNameQueryHtml) + "=',char(39),DATE_FORMAT(" + tableName + "." + FieldNameQueryHtml + ", '%Y%/%m%/%d'),char(39)"
                    Else
                        returnString += ",'&" + TempArray(FieldNameQueryHtml) + "=',char(39)," + tableName + "." + FieldNameQueryHtml + ",char(39)"
                    End If
                Else
                    ' Numeric keys are cast to char and left unquoted in the link.
                    returnString += ",'&" + TempArray(FieldNameQueryHtml) + "=',cast(" + tableName + "." + FieldNameQueryHtml + " as char)"
                End If
            End If
            ' Adds one filter token per queried field, only for form types g and qu. The codeqr
            ' values 01, 02, 08, 03 and 04 map to single, between, like, more and little. Any
            ' other code adds nothing. String, date and month fields are typed str and every other
            ' type int. Each token ends in " and ".
            If (FormType = "g" Or UCase(FormType) = "QU") And isquery = "1" Then
                If strCodeQR = "01" Then
                    If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#single @@ and "
                    Else
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#single @@ and "
                    End If
                ElseIf strCodeQR = "02" Then
                    If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#between @@ and "
                    Else
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#between @@ and "
                    End If
                ElseIf strCodeQR = "08" Then
                    If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#like @@ and "
                    Else
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#like @@ and "
                    End If
                ElseIf strCodeQR = "03" Then
                    If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#more @@ and "
                    Else
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#more @@ and "
                    End If
                ElseIf strCodeQR = "04" Then
                    If FieldType = "string" Or FieldType = "date" Or FieldType = "month" Then
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#little @@ and "
                    Else
                        _SQLWhere += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#little @@ and "
                    End If
                End If
            End If
            ' A shown lookup field is sorted by its joined text column; any other field is sorted
            ' by its own column.
            If extbname <> "" And (isdisplay = "1" Or isPrint = "1") And datatextl <> "" Then
                tbname = extbname
                fieldname = datatextl
            Else
                tbname = tableName
                fieldname = FieldNameQueryHtml
            End If

            ' An isorder of 1 sorts ascending and 2 sorts descending. Sort keys follow porder, and
            ' the first one opens the " order by " clause.
            If isorder = "1" Then
                If _SQLOrder = "" Then
                    _SQLOrder = " order by " + tbname + "." + fieldname + " asc "
                Else
                    _SQLOrder += "," & tbname & "." & fieldname & " asc "
                End If
            ElseIf isorder = "2" Then
                If _SQLOrder = "" Then
                    _SQLOrder = " order by " + tbname + "." + fieldname + " desc "
                Else
                    _SQLOrder += "," & tbname & "." & fieldname & " desc "
                End If
            End If
        Next
        DataTable.Dispose()
        bRow = Nothing
        CodeQr = Nothing
        ' Drops the trailing "and " (four characters) from the last token. For example, "@@
        ' a#t#str#single @@ and " becomes " where @@ a#t#str#single @@ ".
        If _SQLWhere <> "" Then
            _SQLWhere = " where " + Left(_SQLWhere, Len(_SQLWhere) - 4)
        ElseIf s_mCode <> "" Then
            s_mCode = " where " + Right(s_mCode, Len(s_mCode) - 4)
        End If
        ' The extra condition from getWhereString is applied only for form type g. It is appended
        ' after an existing where. When there is no where yet, its first four characters are
        ' treated as a connector, dropped, and replaced by " where ".
        _Senttime = Business.Business.getWhereString(tableName, Pgid, "")
        If Trim(_Senttime) <> "" And FormType = "g" Then
            If Trim(_SQLWhere + s_mCode) <> "" Then
                _SQLWhere = _SQLWhere & s_mCode & " " & _Senttime & " "
            Else
                _SQLWhere = " where " & Right(_Senttime, Len(_Senttime) - 4) & " "
            End If
        Else
            _SQLWhere += s_mCode
        End If
        ' Dropping the first three characters ",'&" removes the ampersand before the first key.
        ' For example, keys oid and line give
        ' concat('oid=',char(39),t.OrderId,char(39),'&line=',cast(t.Line as char)) as hpstr.
        If returnString <> "" Then
            returnString = "concat('" & Right(returnString, Len(returnString) - 3) & ") as hpstr"
        Else
            Throw New Exception(tableName & "")
        End If
        ' The parts must stay in this order: columns, hpstr, GridRowDisabled, from, joins, where,
        ' order by.
        Return Rows & returnString & "," & gridDisabledSQL & " as GridRowDisabled" & " from " & tableName & SQLFromTable & " " & SQLLinks & _SQLWhere & _SQLOrder
    End Function

    ''' <summary>
    ''' Returns "select table.*, lookup columns, hpstr, GridRowDisabled from ..." for grid Gid. Join
    ''' conditions are expanded with UserProfile values, and filter tokens are emitted only for form
    ''' type g.
    ''' </summary>
    Public Overrides Function GenerateQueryGridSQL(ByVal _Gid As String) As String
        Dim _SQLWhere, _returnSql, _SQLOrder, _Senttime As String
        _returnSql = ""
        Dim i As Integer = 0
        Gid = _Gid
        Dim tableName = ModularService.GetTableName(Gid)
        Dim _Bp As BaseDataProvider
        _Bp = DbSelector.GetDbClass
        Dim Rows, SQLWhere, SQLLinks, s_mCode, returnString, FieldNameQueryHtml As String
        Dim FieldTypeQueryU, codeft, extbname, datatextl As String
        Dim isquery, isdisplay, ishplink, strCodeQR, isorder, JoinConditions, fieldTable, fieldname As String
        Dim returnSql, SQLOrder, FieldNameQueryK, Sentime As String
        Dim bRow As DataRow
        Dim CodeQr As DataRow()
        SQLLinks = ""
        Sentime = ""
        Dim gridDisabledSQL As String = ""
        ' Unlike GenerateGridSQL, only form type g gets the row-disabled expression here; bg gets
        ' ''.
        If FormType = "g" Then
            gridDisabledSQL = GetGridDisabledSQL(tableName)
        Else
            gridDisabledSQL = "''"
        End If
        ' Key and print fields are not fetched here, only queried or shown ones.
        CodeQr = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "' and (isquery='1'  or isdisplay='1' )", "porder asc")
        Rows = " select " + tableName + ".*"
        For Each bRow In CodeQr
            FieldNameQueryHtml = bRow("fid")
            codeft = bRow("codeft")
            extbname = bRow("extbname")
            datatextl = bRow("datatextl")
            isquery = bRow("isquery")
            isdisplay = bRow("isdisplay")
            FieldTypeQueryU = bRow("fieldtype")
            ishplink = bRow("ishplink")
            strCodeQR = bRow("codeqr")
            isorder = bRow("isorder")
            JoinConditions = bRow("JoinConditions")
            If extbname <> "" And isdisplay = "1" And datatextl <> "" Then
                codeft = extbname
                ' Rows already starts with table.*, so each lookup column is prefixed with a comma
                ' instead of followed by one.
                Rows += "," & codeft & "." & datatextl & " as " & codeft & "_" & datatextl & " "
                ' JoinConditions is split on "@@". A piece that contains "#s" is replaced by the
                ' UserProfile item named by the text before its first "#", and any other piece is
                ' appended after a space. For example, "left join d on d.uid=@@userid#s@@" gives "
                ' left join d on d.uid=" followed by the userid value and " ".
                Dim arr_cc As String() = Split(JoinConditions, "@@")
                For Each cc As String In arr_cc
                    If InStr(cc, "#s") Then
                        s_mCode += UserProfile.Items(Split(cc, "#")(0))
                    Else
                        s_mCode += " " & cc
                    End If
                Next
            End If
            ' Tokens follow the same codeqr and type mapping as GenerateGridSQL, here gated on
            ' form type g only.
            If FormType = "g" And isquery = "1" Then
                If strCodeQR = "01" Then
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#single @@ and "
                    Else
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#single @@ and "
                    End If
                ElseIf strCodeQR = "02" Then
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#between @@ and "
                    Else
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#between @@ and "
                    End If
                ElseIf strCodeQR = "08" Then
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#like @@ and "
                    Else
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#like @@ and "
                    End If
                ElseIf strCodeQR = "03" Then
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#more @@ and "
                    Else
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#more @@ and "
                    End If
                ElseIf strCodeQR = "04" Then
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#str#little @@ and "
                    Else
                        returnSql += "@@ " & FieldNameQueryHtml & "#" & tableName & "#int#little @@ and "
                    End If
                End If
            End If
            If extbname <> "" And isdisplay = "1" And datatextl <> "" Then
                fieldTable = extbname
                fieldname = datatextl
            Else
                fieldTable = tableName
                fieldname = FieldNameQueryHtml
            End If
            If isorder = "1" Then
                If SQLOrder = "" Then
                    SQLOrder = " order by " + fieldTable + "." + fieldname + " asc "
                Else
                    SQLOrder += "," & fieldTable & "." & fieldname & " asc "
                End If
            ElseIf isorder = "2" Then
                If SQLOrder = "" Then
                    SQLOrder = " order by " + fieldTable + "." + fieldname + " desc "
                Else
                    SQLOrder += "," & fieldTable & "." & fieldname & " desc "
                End If
            End If
        Next
        bRow = Nothing
        CodeQr = Nothing
        ' Removes the trailing "and " and opens the where clause, as in GenerateGridSQL.
        If returnSql <> "" Then
            returnSql = " where " + Left(returnSql, Len(returnSql) - 4)
        ElseIf FieldNameQueryK <> "" Then
            FieldNameQueryK = " where " + Right(FieldNameQueryK, Len(FieldNameQueryK) - 4)
        End If
        ' Same form-type-g merge of the getWhereString condition as in GenerateGridSQL.
        Sentime = Business.Business.getWhereString(tableName, Pgid, "")
        If Trim(Sentime) <> "" And FormType = "g" Then
            If Trim(returnSql + FieldNameQueryK) <> "" Then
                returnSql = returnSql & FieldNameQueryK & " " & Sentime & " "
            Else
                returnSql = " where " & Right(Sentime, Len(Sentime) - 4) & " "
            End If
        Else
            returnSql += FieldNameQueryK
        End If
        ' The else branch keeps an hpstr column in the select list even when no link fragments
        ' were collected.
        If returnString <> "" Then
            returnString = ",'" & Right(returnString, Len(returnString) - 3) & " as hpstr"
        Else
            returnString = ",'' as hpstr"
        End If
        ' The expanded join text in s_mCode comes after SQLLinks and before the where clause.
        Return Rows & returnString & "," & gridDisabledSQL & " as GridRowDisabled" & " from " & tableName & SQLLinks & " " & s_mCode & returnSql & SQLOrder
    End Function

    ''' <summary>
    ''' Returns "select concat(printed fields) as FieldListName, hpstr, concat(keys) as SqlKey from
    ''' ...". The filter is built from the values in RequestValue, and WhereString is joined to it.
    ''' It throws with the table name when the table has no primary key.
    ''' </summary>
    Public Overrides Function GetTreeViewSql(Optional ByVal WhereString As String = "") As String
        Dim Rows, SQLWhere, SQLLinks, FieldTypeQueryU As String
        Dim FieldNameQueryHtml, codeft, extbname, datatextl, isquery, ishplink, s_mCode1, strCodeQR, isorder As String
        Dim isprint, JoinConditions, FieldNameQueryK, Senttime, fieldTable, fieldname, SQLOrder, SQLStr, SQLSelect As String
        Dim bRow As DataRow
        Dim CodeQr As DataRow()
        SQLLinks = ""
        Dim i As Integer = 0
        Const SplitChar As String = "@@"
        Const SplitFieldChar As String = "#"
        Dim tableName, RawData As String
        tableName = ModularService.GetTableName(Gid)
        Dim Bp As BaseDataProvider
        Bp = DbSelector.GetDbClass
        Dim DataTable = Bp.GetDataTableSchemaOnly(tableName)
        ' Only the table's primary key is used here; apkey parent keys are not consulted.
        For Each primarykey In DataTable.PrimaryKey
            If FieldNameQueryK = "" Then
                FieldNameQueryK += "'" + primarykey.ColumnName.ToLower + "'"
            Else
                FieldNameQueryK += ",'" + primarykey.ColumnName.ToLower + "'"
            End If
        Next
        If FieldNameQueryK = "" Then Throw New Exception(tableName & "")
        DataTable.Dispose()
        Bp.Dispose()
        CodeQr = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "' and (isquery='1' or fid in (" + FieldNameQueryK + ") or isdisplay='1' )", "porder asc")
        Rows = ""
        For Each bRow In CodeQr
            FieldNameQueryHtml = bRow("fid")
            codeft = bRow("codeft")
            extbname = bRow("extbname")
            datatextl = bRow("datatextl")
            isquery = bRow("isquery")
            isprint = bRow("isprint")
            FieldTypeQueryU = bRow("fieldtype")
            ishplink = bRow("ishplink")
            strCodeQR = bRow("codeqr")
            isorder = bRow("isorder")
            JoinConditions = bRow("JoinConditions")
            ' A printed lookup field adds its joined text column followed by '/'. Its
            ' JoinConditions are expanded with UserProfile values exactly as in
            ' GenerateQueryGridSQL.
            If extbname <> "" And isprint = "1" And datatextl <> "" Then
                codeft = extbname
                Rows += codeft & "." & datatextl & ",'/',"
                Dim arr_cc As String() = Split(JoinConditions, "@@")
                For Each cc As String In arr_cc
                    If InStr(cc, "#s") Then
                        s_mCode1 += UserProfile.Items(Split(cc, "#")(0))
                    Else
                        s_mCode1 += " " & cc
                    End If
                Next
            ElseIf isprint = "1" Then
                ' A printed own column is wrapped in IFNULL, because MySQL concat returns NULL
                ' when any argument is NULL. Non-string columns fall back to 0 and are cast to
                ' char.
                If (FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month") = True Then
                    Rows += "IFNULL(" & tableName & "." & FieldNameQueryHtml & ",''),'/',"
                Else
                    Rows += "CAST(IFNULL(" & tableName & "." & FieldNameQueryHtml & ",0) as char),'/',"
                End If
            End If

            ' Link fragments use the field id itself as the parameter name and apply no date
            ' formatting.
            If FieldNameQueryK.IndexOf("'" & FieldNameQueryHtml.ToLower & "'") > -1 Then
                If (FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month") = True Then
                    Senttime += ",'&" & FieldNameQueryHtml & "=',char(39)," & tableName & "." & FieldNameQueryHtml & ",char(39)"
                Else
                    Senttime += ",'&" & FieldNameQueryHtml & "=',cast(" & tableName & "." & FieldNameQueryHtml & " as char)"
                End If
            End If

            ' Literal conditions are built only for form type g and only when RequestValue is
            ' present. Code 01 adds an equality only when the value is non-empty. String fields
            ' are quoted through SqlText and other types go through SqlNumber.
            If FormType = "g" And isquery = "1" And (Not RequestValue Is Nothing) Then
                If strCodeQR = "01" Then
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        If RequestValue.Item(FieldNameQueryHtml) <> "" Then
                            SQLWhere += tableName & "." & FieldNameQueryHtml & "='" & SqlText(RequestValue.Item(FieldNameQueryHtml)) & "' and "
                        End If
                    Else
                        If RequestValue.Item(FieldNameQueryHtml).ToString <> "" Then
                            SQLWhere += tableName & "." & FieldNameQueryHtml & "=" & SqlNumber(RequestValue.Item(FieldNameQueryHtml).ToString) & " and "
                        End If
                    End If
                ElseIf strCodeQR = "02" Then
                    ' Code 02 reads the upper bound from "end" plus the field id. With an upper
                    ' bound it writes a between; without one it writes ">=" with the start value.
                    If (FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month") = True Then
                        If RequestValue.Item("end" & FieldNameQueryHtml) <> "" Then
                            SQLWhere += tableName & "." & FieldNameQueryHtml & " between '" & SqlText(RequestValue.Item(FieldNameQueryHtml)) & "' and '" & SqlText(RequestValue.Item("end" & FieldNameQueryHtml)) & "' and "
                        Else
                            SQLWhere += tableName & "." & FieldNameQueryHtml & ">= '" & SqlText(RequestValue.Item(FieldNameQueryHtml)) & "' and "
                        End If
                    Else
                        If RequestValue.Item("end" & FieldNameQueryHtml).ToString <> "" Then
                            SQLWhere += tableName & "." & FieldNameQueryHtml & " between " & SqlNumber(RequestValue.Item(FieldNameQueryHtml).ToString) & " and " & SqlNumber(RequestValue.Item("end" & FieldNameQueryHtml).ToString) & " and "
                        Else
                            SQLWhere += tableName & "." & FieldNameQueryHtml & ">= " & SqlNumber(RequestValue.Item(FieldNameQueryHtml).ToString) & " and "
                        End If
                    End If
                ElseIf strCodeQR = "08" Then
                    ' Code 08 is added even when the value is empty, which yields like '%%'.
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        SQLWhere += tableName & "." & FieldNameQueryHtml & " like '%" & SqlText(RequestValue.Item(FieldNameQueryHtml)) & "%' and "
                    Else
                        SQLWhere += tableName & "." & FieldNameQueryHtml & " like '%" & SqlText(RequestValue.Item(FieldNameQueryHtml).ToString) & "%' and "
                    End If
                ElseIf strCodeQR = "03" And RequestValue.Item(FieldNameQueryHtml) <> "" Then
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        SQLWhere += tableName & "." & FieldNameQueryHtml & " >= '" & SqlText(RequestValue.Item(FieldNameQueryHtml)) & "' and "
                    Else
                        SQLWhere += tableName & "." & FieldNameQueryHtml & " >=" & SqlNumber(RequestValue.Item(FieldNameQueryHtml).ToString) & " and "
                    End If
                ElseIf strCodeQR = "04" And RequestValue.Item(FieldNameQueryHtml) <> "" Then
                    If FieldTypeQueryU = "string" Or FieldTypeQueryU = "date" Or FieldTypeQueryU = "month" Then
                        SQLWhere += tableName & "." & FieldNameQueryHtml & " <= '" & SqlText(RequestValue.Item(FieldNameQueryHtml)) & "' and "
                    Else
                        SQLWhere += tableName & "." & FieldNameQueryHtml & " <=" & SqlNumber(RequestValue.Item(FieldNameQueryHtml).ToString) & " and "
                    End If
                End If
            End If
            ' Same sort-target rule as the grids, keyed on the print flag instead of the display
            ' flag.
            If extbname = "" Or isprint <> "1" Or datatextl = "" Then
                fieldTable = tableName
                fieldname = FieldNameQueryHtml
            Else
                fieldTable = extbname
                fieldname = datatextl
            End If
            If isorder = "1" Then
                If SQLOrder = "" Then
                    SQLOrder = " order by " + fieldTable + "." + fieldname + " asc "
                Else
                    SQLOrder += "," & fieldTable & "." & fieldname & " asc "
                End If
            ElseIf isorder = "2" Then
                If SQLOrder = "" Then
                    SQLOrder = " order by " + fieldTable + "." + fieldname + " desc "
                Else
                    SQLOrder += "," & fieldTable & "." & fieldname & " desc "
                End If
            End If

        Next
        bRow = Nothing
        CodeQr = Nothing
        ' Removes the trailing "and " from the last literal condition.
        If SQLWhere <> "" Then
            SQLWhere = " where " + Left(SQLWhere, Len(SQLWhere) - 4)
        ElseIf SQLStr <> "" Then
            SQLStr = " where " + Right(SQLStr, Len(SQLStr) - 4)
        End If
        RawData = ""
        SQLSelect = ""
        ' Builds hpstr as in GenerateGridSQL and prepends a comma, because it follows
        ' FieldListName in the select list.
        If Senttime <> "" Then
            Senttime = ",concat('" & Right(Senttime, Len(Senttime) - 3) & ") as hpstr"
        End If

        ' Turns the quoted key list into table-qualified columns. For example, "'id','line'"
        ' becomes "id,t.line", then "t.id,t.line", and finally "concat(t.id,t.line)" as SqlKey.
        RawData = FieldNameQueryK.Replace(",", "," & tableName & ".").Replace("'", "")
        RawData = tableName & "." & RawData
        RawData = "concat(" + RawData + ")"


        ' Removes the trailing ",'/'," (five characters), so "a,'/',b,'/'," becomes "a,'/',b". At
        ' least one printed field is required, because an empty Rows gives Left a negative length,
        ' which throws.
        Rows = Left(Rows, Rows.Length - 5)
        Rows = "concat(" & Rows & ")"
        SQLSelect = "Select "
        SQLSelect = SQLSelect & Rows & " As FieldListName"
        SQLSelect = SQLSelect & Senttime & "," & RawData & " as SqlKey"
        SQLSelect = SQLSelect & " From " & tableName & SQLLinks & " "
        SQLSelect = SQLSelect & s_mCode1 & SQLWhere & SQLStr
        ' WhereString is joined with " and " when a where clause already exists. Otherwise it
        ' opens its own " Where ".
        If Trim(SQLWhere & SQLStr) <> "" Then
            If Trim(WhereString) <> "" Then SQLSelect = SQLSelect & " and " & WhereString

        ElseIf Trim(WhereString) <> "" Then
            SQLSelect = SQLSelect & " Where " & WhereString
        End If
        ' The order by clause goes last, after any WhereString.
        SQLSelect += SQLOrder
        Return SQLSelect
    End Function

    ''' <summary>
    ''' Doubles single quotes and backslashes before the value is placed inside quotes. For example,
    ''' O'Brien becomes O''Brien. A null value becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parses the value with invariant culture and Float style, which allows a sign, a decimal
    ''' point and an exponent but not thousands separators. So "1e3" returns 1000, while "1,5" fails
    ''' to parse and comes back quoted as '1,5' via SqlText.
    ''' </summary>
    Private Shared Function SqlNumber(ByVal value As Object) As String
        Dim number As Decimal
        If Decimal.TryParse(Convert.ToString(value), Global.System.Globalization.NumberStyles.Float, Global.System.Globalization.CultureInfo.InvariantCulture, number) Then
            Return number.ToString(Global.System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return "'" & SqlText(value) & "'"
    End Function

    ''' <summary>
    ''' Returns an empty string whatever SQL text is passed in.
    ''' </summary>
    Public Overrides Function SendMessage(ByVal ExecSqlstring As String) As String
        Return String.Empty
    End Function

    Public Overrides Function CheckIsFinished(ByVal BatchID As String) As Boolean

    End Function

End Class
#End Region
