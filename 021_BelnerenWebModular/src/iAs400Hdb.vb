' Builds SQL text for a data grid and for a tree view from field metadata rows read through
' iXmlProvider, checked against the live table schema from the selected database provider.
' GenerateGridSQL sets Gid, takes key fields from the "apkey" rows for this grid or else from the
' table's primary key, then walks the "apfield" rows in porder order to grow select, join,
' where-token and order-by pieces. It ends with an hpstr key-string column, a GridRowDisabled
' column and an authorization filter. GetTreeViewSql reads Gid as already set, needs a primary
' key, and builds concat expressions with literal filters taken from RequestValue. The remaining
' overrides return fixed results.
Imports System.Web
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Public Class iAs400Hdb
    Inherits Belneren.Web.Modular.iProvider
    ''' <summary>
    ''' Passes straight through to the base property; GenerateGridSQL sets it, and GetTreeViewSql
    ''' reads it without setting it, so a caller must set Gid before asking for the tree view SQL.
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
    ''' Returns one select statement: main-table columns, aliased lookup columns, hpstr,
    ''' GridRowDisabled, the JoinConditions text, a where clause of placeholder tokens plus
    ''' authorization text, and an order by built from isorder flags.
    ''' </summary>
    Public Overrides Function GenerateGridSQL(ByVal _Gid As String) As String
        Dim strReturn As String = ""
        Dim hasKey As Integer = 0

        Dim i As Integer
        Dim sfieldname As String
        Dim coltype As String
        Dim tarray As DataRow()
        Dim tcodeft As String
        Dim qr As String
        Dim bname As String
        Dim fname As String
        Dim cname As String
        Dim oName As String
        Dim oType As String
        Dim isSearchItem As String
        Dim jc As String
        Dim orderType As String
        Dim joinCondition As String
        Dim joinTable As String
        Dim tb As String
        Dim tf As String
        ' Must come first, because the table-name lookup and every metadata filter string below
        ' read Gid rather than the argument.
        Me.Gid = _Gid
        Dim tablename As String = ModularService.GetTableName(Gid)
        Dim pageType As String = ModularService.GetPageType(Pgid)
        Dim KeyFieldList As String = ""
        Dim keyFieldNames As New Collections.Specialized.NameValueCollection
        Dim dbtemp As BaseDataProvider = DbSelector.GetDbClass
        ' Only the schema is needed, for Columns.Contains and DataType checks in the loop; the
        ' provider is disposed at once while the table is kept until the loop ends.
        Dim tempTable As DataTable = dbtemp.GetDataTableSchemaOnly(tablename)
        dbtemp.Dispose()
        Dim TempDs As System.Data.DataSet
        Dim sConstr As String = "apkey"
        Dim sCPGid As String = Pgid
        Dim defaultWhere As String = "parentgid='" & Gid & "'"
        Dim TempDr As System.Data.DataRow()
        ' Each apkey row whose parentgid is this grid pairs a column of this table (parentkey)
        ' with the name it takes in the hpstr key string (bodykey).
        TempDr = iXmlProvider.SelectRecordsRunTime(sConstr, sCPGid, defaultWhere)

        If TempDr.Length > 0 Then
            Dim SQLDR As System.Data.DataRow
            For Each SQLDR In TempDr
                If KeyFieldList = "" Then
                    ' KeyFieldList becomes a quoted, lower-cased, comma list such as
                    ' 'orderno','lineno', used both inside "fid in (...)" and for the quoted
                    ' IndexOf lookups below.
                    KeyFieldList = KeyFieldList & ("'" & SQLDR.Item("parentkey").ToLower & "'")
                Else
                    KeyFieldList = KeyFieldList & ",'" & SQLDR.Item("parentkey").ToLower & "'"
                End If
                ' NameValueCollection keys compare case-insensitively by default, so
                ' keyFieldNames(fname) finds the entry whatever the case of fid; a repeated
                ' parentkey makes the indexer return its bodykeys joined by commas.
                keyFieldNames.Add(SQLDR.Item("parentkey"), SQLDR.Item("bodykey"))
            Next
        Else
            Dim tempcols As DataColumn
            ' Without apkey rows the primary key columns are used, each mapped to its own
            ' lower-cased name.
            For Each tempcols In tempTable.PrimaryKey
                If KeyFieldList = "" Then
                    KeyFieldList = (KeyFieldList & ("'" & tempcols.ColumnName.ToLower & "'"))
                Else
                    KeyFieldList = (KeyFieldList & (",'" & tempcols.ColumnName.ToLower & "'"))
                End If
                keyFieldNames.Add(tempcols.ColumnName.ToLower, tempcols.ColumnName.ToLower)
            Next
        End If

        Dim condition As String = "gid='" & Gid & "' and (isquery='1' or fid in (" & KeyFieldList & ") or isdisplay='1' or isprint='1')"
        ' With no key fields the "fid in ()" part would be an empty list, so the condition is
        ' rebuilt without it.
        If KeyFieldList = "" Then
            condition = "gid='" & Gid & "' and (isquery='1' or isdisplay='1' or isprint='1')"
        End If
        ' Page types 17 and 19 take every field row of the grid, not only the flagged ones.
        If pageType = "17" Or pageType = "19" Then
            condition = "gid='" & Gid & "'"
        End If
        Dim StatusCode As String = ""
        ' Form types "g" and "bg" get a row-disabled expression from GetGridDisabledSQL; others
        ' get the literal '' so the GridRowDisabled column is present in every result.
        If FormType = "g" Or FormType = "bg" Then
            StatusCode = GetGridDisabledSQL(tablename)
        Else
            StatusCode = "''"
        End If
        Dim dr As DataRow()


        ' porder fixes the select column order, the order of parameters in hpstr and the
        ' precedence of order-by columns.
        dr = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, condition, "porder asc")

        Dim selectSQL As String = " Select " & tablename & ".*"
        Dim qrfield As String = ""
        Dim joinSQL As String = ""
        Dim whereSQL As String = ""
        Dim orderSQL As String = ""
        Dim row1 As DataRow
        For Each row1 In dr
            fname = row1("fid")
            tcodeft = row1("codeft")
            ' Only a "g" grid on page type 19 reads its lookup table name from extbnameg.
            If FormType = "g" And pageType = "19" Then
                bname = row1("extbnameg")
            Else
                bname = row1("extbname")
            End If
            cname = row1("datatextl")
            isSearchItem = row1("isquery")
            oName = row1("isdisplay")
            coltype = row1("fieldtype")
            oType = row1("ishplink")
            qr = row1("codeqr")
            jc = row1("isprint")
            orderType = row1("isorder")
            joinCondition = row1("JoinConditions")
            Dim IsGetColumn As Boolean = False
            ' Only fields that exist as physical columns are selected from the main table; a
            ' metadata-only field can still add a lookup column below.
            If tempTable.Columns.Contains(fname) Then
                IsGetColumn = True
            End If
            If IsGetColumn Then
                selectSQL = selectSQL & "," & tablename & "." & fname
            End If

            ' A displayed or printed lookup field adds its text column aliased as table_column,
            ' e.g. dept.deptname as dept_deptname, and appends JoinConditions verbatim, so that
            ' field must hold a complete join clause.
            If Not bname = "" And (oName = "1" Or jc = "1") And Not cname = "" Then
                joinTable = bname
                selectSQL = selectSQL & "," & joinTable & "." & cname & " as " & joinTable & "_" & cname & " "
                joinSQL &= " " & joinCondition
            End If
            ' Key fields feed hpstr. A string key orderno on table orders adds
            ' +'&orderno='+char(39)+orders.orderno+char(39).
            If KeyFieldList.IndexOf("'" & fname.ToLower & "'") > -1 Then
                If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                    If tempTable.Columns(fname).DataType.ToString = "System.DateTime" Then
                        ' Style 120 trimmed to varchar(10) gives the yyyy-mm-dd part, so the date
                        ' is rendered without its time.
                        qrfield &= "+'&" & keyFieldNames(fname) & "='+char(39)+convert(varchar(10)," & tablename & "." & fname & ",120)+char(39)"
                    Else
                        qrfield &= "+'&" & keyFieldNames(fname) & "='+char(39)+" & tablename & "." & fname & "+char(39)"
                    End If
                Else
                    ' Non-text keys are cast to nvarchar(300) so that + concatenates with the
                    ' string pieces instead of adding numerically.
                    qrfield &= "+'&" & keyFieldNames(fname) & "='+cast(" & tablename & "." & fname & " as nvarchar(300))"
                End If
            End If


            ' Searchable fields add tokens of the form "@@ field#table#str|int#op @@ and " rather
            ' than values; codes 01, 02, 08, 03 and 04 map to single, between, like, more and
            ' little, and any other code adds nothing. "QU" is matched in any case, "g" only in
            ' lower case.
            If (FormType = "g" Or UCase(FormType) = "QU") And isSearchItem = "1" Then
                If qr = "01" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#str#single @@ and "
                    Else
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#int#single @@ and "
                    End If
                ElseIf qr = "02" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#str#between @@ and "
                    Else
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#int#between @@ and "
                    End If
                ElseIf qr = "08" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#str#like @@ and "
                    Else
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#int#like @@ and "
                    End If
                ElseIf qr = "03" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#str#more @@ and "
                    Else
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#int#more @@ and "
                    End If
                ElseIf qr = "04" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#str#little @@ and "
                    Else
                        whereSQL = whereSQL & "@@ " & fname & "#" & tablename & "#int#little @@ and "
                    End If
                End If
            End If

            ' Sorting uses the joined lookup column when the field shows a lookup, otherwise the
            ' main-table column.
            If Not bname = "" And (oName = "1" Or jc = "1") And Not cname = "" Then
                tb = bname
                tf = cname
            Else
                tb = tablename
                tf = fname
            End If

            ' isorder "1" sorts ascending, "2" descending, any other value leaves the field out of
            ' the order by.
            If orderType = "1" Then
                If orderSQL = "" Then
                    orderSQL = " order by " & tb & "." & tf & " asc "
                Else
                    orderSQL = orderSQL & "," & tb & "." & tf & " asc "
                End If
            ElseIf orderType = "2" Then
                If orderSQL = "" Then
                    orderSQL = " order by " & tb & "." & tf & " desc "
                Else
                    orderSQL = orderSQL & "," & tb & "." & tf & " desc "
                End If
            End If
        Next

        tempTable.Dispose()
        row1 = Nothing
        dr = Nothing
        If whereSQL <> "" Then
            ' Cutting four characters removes the trailing "and " and leaves a space, e.g. "@@
            ' a#t#str#single @@ and " becomes "@@ a#t#str#single @@ ".
            whereSQL = " where " & Strings.Left(whereSQL, Len(whereSQL) - 4)
        End If
        Dim authstring As String = Business.Business.getWhereString(tablename, Pgid, "")
        ' Authorization text is added only for "g" grids; it is appended as is after existing
        ' tokens, but alone its first four characters are dropped, so it is expected to open with
        ' a four-character connector such as "and ".
        If Trim(authstring) <> "" And FormType = "g" Then
            If Not Trim(whereSQL) = "" Then
                whereSQL = whereSQL & " " & authstring & " "
            Else
                whereSQL = " where " & Right(authstring, Len(authstring) - 4) & " "
            End If
        Else
            whereSQL = whereSQL
        End If

        If qrfield <> "" Then
            ' Dropping the first three characters removes "+'&", so the leading ampersand
            ' disappears: +'&orderno='+char(39)+... becomes ,'orderno='+char(39)+... as hpstr.
            qrfield = ",'" & Microsoft.VisualBasic.Right(qrfield, Len(qrfield) - 3) & " as hpstr"
        Else
            qrfield = ",'' as hpstr"
        End If

        ' Joins follow the main table name, then the where clause, then the order by.
        Return selectSQL & qrfield & "," & StatusCode & " as GridRowDisabled from " & tablename & strReturn & " " & joinSQL & whereSQL & orderSQL
    End Function

    ''' <summary>
    ''' Returns Nothing, because the body assigns no result.
    ''' </summary>
    Public Overrides Function GenerateQueryGridSQL(ByVal _Gid As String) As String
    End Function

    ''' <summary>
    ''' WhereString is a bare condition from the caller; it is added with "and" after generated
    ''' filters or with "Where" when there are none.
    ''' </summary>
    Public Overrides Function GetTreeViewSql(Optional ByVal WhereString As String = "") As String
        Dim strReturn As String = ""
        Dim hasKey As Integer = 0

        Dim i As Integer
        Dim sfieldname As String
        Dim coltype As String
        Dim tarray As DataRow()
        Dim tcodeft As String
        Dim qr As String
        Dim bname As String
        Dim fname As String
        Dim cname As String
        Dim oName As String
        Dim oType As String
        Dim jc As String
        Dim isSearchItem As String
        Dim isprintitem As String
        Dim jointable As String
        Dim tb As String
        Dim tf As String
        Dim strUsername As String
        Dim qrfield As String
        Dim orderSQL As String = ""
        Dim except_TableCondition As String
        Dim whereSQL As String = ""
        Dim tablename As String = ModularService.GetTableName(Gid)
        Dim dbtemp As BaseDataProvider = DbSelector.GetDbClass
        Dim tempTable As DataTable = dbtemp.GetDataTableSchemaOnly(tablename)
        Dim jointablesql As String
        Dim tempcols As DataColumn
        Dim KeyFieldList As String = ""
        ' The tree view needs a primary key for SqlKey and hpstr; a table without one raises an
        ' exception whose message starts with the table name.
        For Each tempcols In tempTable.PrimaryKey
            If KeyFieldList = "" Then
                KeyFieldList = (KeyFieldList & ("'" & tempcols.ColumnName.ToLower & "'"))
            Else
                KeyFieldList = (KeyFieldList & (",'" & tempcols.ColumnName.ToLower & "'"))
            End If
        Next
        If KeyFieldList = "" Then
            Throw New Exception(tablename & Belneren.Web.Utility.iMessage.GetString("dictionary.nosetid"))
        End If
        tempTable.Dispose()
        dbtemp.Dispose()
        Dim TempDs As System.Data.DataSet
        Dim sConstr As String = "apfield"
        Dim sCPGid As String = Pgid
        ' Unlike the grid, isprint is not part of this filter, so a field that is only printed is
        ' returned only if it is also queried, displayed or a key.
        Dim defaultWhere As String = "gid='" & Gid & "' and (isquery='1' or fid in (" & KeyFieldList & ") or isdisplay='1' )"
        Dim TempDr As System.Data.DataRow()
        TempDr = iXmlProvider.SelectRecordsRunTime(sConstr, sCPGid, defaultWhere, "porder asc")
        Dim CountFieldList As String = ""
        Dim row1 As DataRow
        For Each row1 In TempDr
            fname = row1("fid")
            tcodeft = row1("codeft")
            bname = row1("extbname")
            cname = row1("datatextl")
            isSearchItem = row1("isquery")
            isprintitem = row1("isprint")
            coltype = row1("fieldtype")
            oType = row1("ishplink")
            qr = row1("codeqr")
            ' Here jc holds isorder, and it drives the sorting below.
            jc = row1("isorder")
            jointable = row1("JoinConditions")
            ' Printed fields build FieldListName as pieces each followed by ,'/', so values appear
            ' slash-separated; a lookup uses its joined text column.
            If Not bname = "" And isprintitem = "1" And Not cname = "" Then
                CountFieldList &= bname & "." & cname & ",'/',"
                Dim tableitem() As String
                ' JoinConditions is split on "@@"; a piece containing "#s" is replaced by the
                ' UserProfile item named by the text before its first "#", and any other piece is
                ' appended after a space.
                tableitem = Split(jointable, "@@")
                For Each dc As String In tableitem
                    If InStr(dc, "#s") Then
                        jointablesql &= UserProfile.Items(Split(dc, "#")(0))
                    Else
                        jointablesql &= " " & dc
                    End If
                Next
            Else
                If isprintitem = "1" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        ' IFNULL keeps one null column from turning the whole concat null; numeric
                        ' columns are cast to char for concat.
                        CountFieldList &= "IFNULL(" & tablename & "." & fname & ",''),'/',"
                    Else
                        CountFieldList &= "CAST(IFNULL(" & tablename & "." & fname & ",0) as char),'/',"
                    End If
                End If
            End If

            If KeyFieldList.IndexOf("'" & fname.ToLower & "'") > -1 Then
                If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                    ' Tree view hpstr pieces are concat arguments, e.g.
                    ' ,'&code=',char(39),t.code,char(39).
                    qrfield &= ",'&" & fname & "=',char(39)," & tablename & "." & fname & ",char(39)"
                Else
                    qrfield &= ",'&" & fname & "=',cast(" & tablename & "." & fname & " as char)"
                End If
            End If

            ' Filters are literal SQL from RequestValue, only for "g" forms; text goes through
            ' SqlText and numbers through SqlNumber, which throws on non-numeric input.
            If FormType = "g" And isSearchItem = "1" And Not RequestValue Is Nothing Then
                If qr = "01" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        If RequestValue(fname) <> "" Then
                            whereSQL = whereSQL & tablename & "." & fname & "='" & SqlText(RequestValue(fname)) & "' and "
                        End If
                    Else
                        If RequestValue(fname).ToString <> "" Then
                            whereSQL = whereSQL & tablename & "." & fname & "=" & SqlNumber(RequestValue(fname).ToString) & " and "
                        End If
                    End If
                ElseIf qr = "02" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        ' For text ranges an empty "end" value turns the between into a lower
                        ' bound only; for numbers an empty start value adds no filter at all.
                        If RequestValue("end" & fname) <> "" Then
                            whereSQL = whereSQL & tablename & "." & fname & " between '" & SqlText(RequestValue(fname)) & "' and '" & SqlText(RequestValue("end" & fname)) & "' and "
                        Else
                            whereSQL = whereSQL & tablename & "." & fname & ">= '" & SqlText(RequestValue(fname)) & "' and "
                        End If
                    ElseIf RequestValue(fname).ToString <> "" Then
                        If RequestValue("end" & fname).ToString <> "" Then
                            whereSQL = whereSQL & tablename & "." & fname & " between " & SqlNumber(RequestValue(fname).ToString) & " and " & SqlNumber(RequestValue("end" & fname).ToString) & " and "
                        Else
                            whereSQL = whereSQL & tablename & "." & fname & ">= " & SqlNumber(RequestValue(fname).ToString) & " and "
                        End If
                    End If
                ElseIf qr = "08" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        ' The like filter is added even for an empty value, giving like '%%'.
                        whereSQL = whereSQL & tablename & "." & fname & " like '%" & SqlText(RequestValue(fname)) & "%' and "
                    Else
                        whereSQL = whereSQL & tablename & "." & fname & " like '%" & SqlNumber(RequestValue(fname).ToString) & "%' and "
                    End If
                ElseIf qr = "03" And RequestValue(fname) <> "" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        whereSQL = whereSQL & tablename & "." & fname & " >= '" & SqlText(RequestValue(fname)) & "' and "
                    Else
                        whereSQL = whereSQL & tablename & "." & fname & " >=" & SqlNumber(RequestValue(fname).ToString) & " and "
                    End If
                ElseIf qr = "04" And RequestValue(fname) <> "" Then
                    If coltype = "string" Or coltype = "date" Or coltype = "month" Then
                        whereSQL = whereSQL & tablename & "." & fname & " <= '" & SqlText(RequestValue(fname)) & "' and "
                    Else
                        whereSQL = whereSQL & tablename & "." & fname & " <=" & SqlNumber(RequestValue(fname).ToString) & " and "
                    End If
                End If
            End If

            If Not bname = "" And isprintitem = "1" And Not cname = "" Then
                tb = bname
                tf = cname
            Else
                tb = tablename
                tf = fname
            End If

            If jc = "1" Then
                If orderSQL = "" Then
                    orderSQL = " order by " & tb & "." & tf & " asc "
                Else
                    orderSQL = orderSQL & "," & tb & "." & tf & " asc "
                End If
            ElseIf jc = "2" Then
                If orderSQL = "" Then
                    orderSQL = " order by " & tb & "." & tf & " desc "
                Else
                    orderSQL = orderSQL & "," & tb & "." & tf & " desc "
                End If
            End If
        Next
        row1 = Nothing
        TempDr = Nothing
        If whereSQL <> "" Then
            ' Cutting four characters removes the trailing "and ".
            whereSQL = " where " & Strings.Left(whereSQL, Len(whereSQL) - 4)
        ElseIf except_TableCondition <> "" Then
            except_TableCondition = " where " & Right(except_TableCondition, Len(except_TableCondition) - 4)
        End If
        Dim rowJoinTableSql As String = ""
        Dim sql As String = ""
        If qrfield <> "" Then
            ' Dropping ",'&" and prefixing concat(' gives e.g.
            ' concat('code=',char(39),t.code,char(39)) as hpstr; with no key row returned the
            ' hpstr column is left out.
            qrfield = ",concat('" & Right(qrfield, Len(qrfield) - 3) & ") as hpstr"
        End If
        ' From 'a','b' on table t: replacing commas gives 'a',t.'b', removing quotes gives a,t.b,
        ' and the prefix gives concat(t.a,t.b), the keys joined with no separator.
        rowJoinTableSql = KeyFieldList.Replace(",", "," & tablename & ".").Replace("'", "")
        rowJoinTableSql = tablename & "." & rowJoinTableSql
        rowJoinTableSql = "concat(" & rowJoinTableSql & ")"
        ' Five characters is the trailing ,'/', piece; with no printed field the length goes
        ' negative and Left throws.
        CountFieldList = Strings.Left(CountFieldList, CountFieldList.Length - 5)
        CountFieldList = "concat(" & CountFieldList & ")"
        sql = "Select "
        sql = sql & CountFieldList & " As FieldListName"
        sql = sql & qrfield & "," & rowJoinTableSql & " as SqlKey"
        sql = sql & " From " & tablename & strUsername & " "
        sql += jointablesql
        sql = sql & whereSQL & except_TableCondition
        If Not Trim(whereSQL & except_TableCondition) = "" Then
            If Not Trim(WhereString) = "" Then
                sql = sql & " and " & WhereString
            End If
        Else
            If Not Trim(WhereString) = "" Then
                sql = sql & " Where " & WhereString
            End If
        End If
        sql = sql & orderSQL
        Return sql
    End Function
    ''' <summary>
    ''' Doubling single quotes keeps the value inside its quoted literal; Nothing is returned
    ''' unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Empty or numeric text passes unchanged, so an empty range end still reaches the checks
    ''' above; any other text raises ArgumentException.
    ''' </summary>
    Private Shared Function SqlNumber(ByVal value As String) As String
        If value = "" OrElse IsNumeric(value) Then Return value
        Throw New ArgumentException("Invalid numeric filter value.")
    End Function
    ''' <summary>
    ''' Ignores the SQL text and returns an empty string.
    ''' </summary>
    Public Overrides Function SendMessage(ByVal ExecSqlstring As String) As String
        Return String.Empty
    End Function
    ''' <summary>
    ''' The body assigns no result, so it returns False.
    ''' </summary>
    Public Overrides Function CheckIsFinished(ByVal BatchID As String) As Boolean

    End Function
End Class
