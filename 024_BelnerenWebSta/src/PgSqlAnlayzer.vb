Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports Belneren.Web.Modular
Imports Belneren.Web.DataAccess
Imports System.Drawing
Imports Belneren.Web.UI.WebControls
Imports System.IO
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Collections.Specialized
Imports System.Collections
Imports System.Data
Imports System.Text.RegularExpressions
''' <summary>
''' Builds a two-dimensional cross-tab statistics report over one module table. GenerateInputTable
''' reads the module's field definitions in porder order and renders a query form into FormTable,
''' two fields per row. On postback it also turns the posted conditions, the chosen vertical
''' (fieldV) and horizontal (fieldH) fields and the SumField_Value list into one grouped SQL string,
''' returned in a NameValueCollection. GenerateReportTable takes that collection, runs SqlString and
''' lays the result out in ReportTable: V values as rows, each H value as a group of sum columns,
''' then a total column and a subtotal row. It depends on the Gid that GenerateInputTable copies
''' from Pgid and on the keys GenerateInputTable writes.
''' </summary>
Public Class PgSqlAnlayzer

    Inherits Belneren.Web.Modular.iAnalyzer

    ''' <summary>
    ''' With PostBack False the method only builds the form controls, using values from the query
    ''' string or per-field defaults, and returns Nothing. With PostBack True it also builds a WHERE
    ''' fragment, SELECT columns and join text for each field and returns them as one SQL string.
    ''' The field definition rows are read and interpreted in a single pass, so the same loop both
    ''' lays out controls and assembles SQL.
    ''' </summary>
    Public Overrides Function GenerateInputTable(ByVal PostBack As Boolean) As NameValueCollection
        Dim _rows As DataRow()
        Dim _row As DataRow

        ' The posted form supplies the condition values, the V/H field choices (fieldV, fieldH),
        ' the sum list and __EVENTTARGET, which names the control that raised the postback.
        Dim Params As NameValueCollection = HttpContext.Current.Request.Form
        Dim IsAddRow As Boolean = False
        Dim IsAddTr As Boolean
        Dim strObjV As String
        Dim strObjH As String
        Dim strExTable As String
        Dim FieldV As String
        Dim FullValue As String
        Dim joinCondition As String
        Dim joinConditionH As String
        Dim strWhereCondition As String
        Dim exConditionWhere As String
        Dim SqlString As String
        Dim tr As TableRow
        Dim td As TableCell
        Dim lta As Literal

        ' Collects everything GenerateReportTable needs: SumField, VField, HField, TitleName,
        ' TableName, SqlString, OtherConditions, and fid_Title, fid_FieldType, fid_CodeQR,
        ' fid_Value and fid_endValue for each query field.
        Dim rtn As NameValueCollection = New NameValueCollection '设置返回值
        Dim index As Integer = 0
        Dim currentRowIndex As Integer = 0
        ' Counts the query controls actually displayed. Its parity decides whether a field starts
        ' a new form row (even) or completes the current one (odd).
        Dim currentRowInTable As Integer = 0
        Dim currentColIndex As Integer = 0
        Dim i As Integer
        Dim SumFieldValue As String = Params("SumField_Value")
        ' The raw list is returned unchanged. Only the local copy below is cleaned, and each
        ' name's position in that list becomes its D column index.
        rtn("SumField") = SumFieldValue
        Dim sumFields() As String = Split(SumFieldValue, ",")
        Dim sumFieldCount As Integer = sumFields.GetLength(0)
        For i = 0 To sumFieldCount - 1
            ' Removes every character that is not a letter, digit or underscore. For example, "
            ' qty , amt" becomes "qty" and "amt", which are later aggregated as D0 and D1.
            sumFields(i) = Regex.Replace(sumFields(i) & "", "[^\w]", "")
        Next

        Dim strAnd As String
        Dim mainField As String
        Dim Action As String
        Dim tableName As String
        Dim rtable As String
        Action = "coalesce"
        mainField = "||"
        ' Gid is taken from Pgid before anything else. Both the table name and the
        ' field-definition filter depend on it, and GenerateReportTable later filters the same
        ' field rows by Gid.
        Gid = Pgid
        tableName = DataAccess.ModularService.GetTableName(Gid)
        ' Field definitions come back ordered by porder. That order fixes the layout of the form
        ' and the order in which aggregate columns are appended to the inner SELECT.
        _rows = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "'", "porder asc")
        For Each _row In _rows
            Dim fid As String
            Dim ftype As String
            Dim codeft As String
            Dim strTitle As String
            Dim DefinedDF As String
            Dim IsDisplayQR As String
            Dim ExTbName As String
            Dim CodeDF As String
            Dim FieldStr As String
            Dim TextField As String
            Dim ValueField As String
            Dim DDLConditions As String
            Dim DDLTextField As String
            Dim JoinConditions As String
            Dim QR As String
            Dim IsQuery As String
            Dim DisplayType As String
            Dim isblankD As String
            Dim allownull As String
            Dim GrouType As String
            Dim autopb As Boolean
            fid = _row("fid")
            ftype = _row("fieldtype")
            codeft = _row("codeft")
            strTitle = iMessage.GetTitle(_row("titlekey1"), _row("fname"))
            DefinedDF = _row("definedf")
            IsDisplayQR = _row("IsDisplayQR")
            ExTbName = _row("ExTbName")
            CodeDF = _row("codedf")
            FieldStr = _row("sqlstr")
            TextField = _row("datatextd")
            ValueField = _row("datavalued")
            DDLConditions = _row("ddlconditions")
            DDLTextField = _row("datatextl")
            JoinConditions = _row("JoinConditions")
            QR = _row("CodeQR")
            IsQuery = _row("IsQuery")
            DisplayType = _row("DisplayType")
            isblankD = _row("isblankD")
            allownull = _row("allownull")
            ' An empty or "none" grouptype falls back to sum. Any other text is used directly as
            ' the SQL aggregate name, for example avg or max.
            GrouType = IIf(String.IsNullOrEmpty(_row("grouptype")) Or _row("grouptype") = "none", "sum", _row("grouptype"))

            ' A date, month or string field used as a non-query sum field is aggregated with
            ' count(column) instead of sum(column).
            If (ftype = "date" Or ftype = "month" Or ftype = "string") And IsQuery = "0" Then
                GrouType = "count"
            End If
            ' A blank allownull is treated as "1", so every control built below accepts an empty
            ' value unless the definition explicitly says "0".
            If allownull = "" Then allownull = "1"
            ' Only an explicit "0" turns auto-postback off. Any other value, including an empty
            ' one, turns it on.
            If _row("autopb") = "0" Then
                autopb = False
            Else
                autopb = True
            End If
            'PostBack
            Dim PBValue As String
            Dim EndPBValue As String
            ' On postback the values come from the posted form under the control IDs fid and "end"
            ' & fid. On first load they come from the query string under the same names.
            If PostBack Then
                PBValue = Params.Item(fid)
                EndPBValue = Params.Item("end" & fid)
            Else
                PBValue = HttpContext.Current.Request.QueryString(fid)
                EndPBValue = HttpContext.Current.Request.QueryString("end" & fid)
            End If
            ' Defaults apply only to query fields whose key is missing entirely. A key that is
            ' present but empty keeps its empty value. In every default case the end value copies
            ' the start value.
            If IsQuery = "1" And PBValue Is Nothing Then
                ' CodeDF picks the default: 01 reads a user profile item (DefinedDF or fid),
                ' 03/04/05 use today, this month or this year from iDateFunctions, 06 gives empty,
                ' dc uses DefinedDF literally, ds runs GetSqlResult, and 02 or anything else reads
                ' the form value.
                Select Case CodeDF
                    Case "01"
                        If DefinedDF <> "" Then
                            PBValue = UserProfile.Items(DefinedDF)
                        Else
                            PBValue = UserProfile.Items(fid)
                        End If
                        EndPBValue = PBValue
                    Case "02"
                        PBValue = Params(fid)
                        EndPBValue = PBValue
                    Case "03"
                        PBValue = iDateFunctions.Today()
                        EndPBValue = PBValue
                    Case "04"
                        PBValue = iDateFunctions.thisMonth()
                        EndPBValue = PBValue
                    Case "05"
                        PBValue = iDateFunctions.thisYear()
                        EndPBValue = PBValue
                    Case "06"
                        PBValue = ""
                        EndPBValue = ""
                    Case "dc"
                        PBValue = DefinedDF
                        EndPBValue = PBValue
                    Case "ds"
                        PBValue = GetSqlResult(DefinedDF, Params)
                        EndPBValue = PBValue
                    Case Else
                        PBValue = Params(fid)
                        EndPBValue = PBValue
                End Select
            End If
            ' Absent values become "" so the comparisons and control assignments below treat
            ' absent and empty the same way.
            If PBValue Is Nothing Then PBValue = ""
            If EndPBValue Is Nothing Then EndPBValue = ""
            ' Conditions, SELECT pieces, joins and the rtn entries are built only on postback. On
            ' first load the loop only lays out controls.
            If PostBack Then
                ' Each fragment ends with " and " so the fragments can be concatenated. The
                ' trailing " and " is cut off once, after the loop. Single quotes in values are
                ' doubled, and both type branches quote the value the same way.
                Select Case QR
                    Case "01"
                        If ftype = "date" Or ftype = "month" Or ftype = "string" Then
                            If PBValue <> "" Then
                                strAnd = strAnd & tableName & "." & fid & " = '" & Replace(PBValue, "'", "''") & "'" & " and "
                            End If
                        Else
                            If PBValue <> "" Then
                                strAnd = strAnd & tableName & "." & fid & " = '" & Replace(PBValue, "'", "''") & "' and "
                            End If
                        End If
                    Case "02"
                        ' Range rules: a start value alone gives "table.fid >= 'start'", an end
                        ' value alone gives "<= 'end'", and both give "between 'start' and 'end'".
                        ' For example, start 10 and end 20 gives "t.f between '10' and '20' and ".
                        ' Two empty values add nothing.
                        If ftype = "date" Or ftype = "month" Or ftype = "string" Then
                            If PBValue <> "" And EndPBValue = "" Then
                                strAnd = strAnd & tableName & "." & fid & " >= '" & Replace(PBValue, "'", "''") & "' and "
                            ElseIf PBValue = "" And EndPBValue <> "" Then
                                strAnd = strAnd & tableName & "." & fid & " <= '" & Replace(EndPBValue, "'", "''") & "' and "
                            ElseIf PBValue <> "" And EndPBValue <> "" Then
                                strAnd = strAnd & tableName & "." & fid & " between  '" & Replace(PBValue, "'", "''") & "' and '" & Replace(EndPBValue, "'", "''") & "' and "
                            End If
                        Else
                            If PBValue <> "" And EndPBValue = "" Then
                                strAnd = strAnd & tableName & "." & fid & " >= '" & Replace(PBValue, "'", "''") & "' and "
                            ElseIf PBValue = "" And EndPBValue <> "" Then
                                strAnd = strAnd & tableName & "." & fid & " <= '" & Replace(EndPBValue, "'", "''") & "' and "
                            ElseIf PBValue <> "" And EndPBValue <> "" Then
                                strAnd = strAnd & tableName & "." & fid & " between  '" & Replace(PBValue, "'", "''") & "' and '" & Replace(EndPBValue, "'", "''") & "' and "
                            End If
                        End If
                End Select

                ' The current field is compared against the posted V and H choices in that order.
                ' If fieldV and fieldH name the same field, only the V branch runs for it.
                Select Case fid
                    Case Params("fieldV") '字段V
                        rtn("VField") = fid
                        ' The V column is prepended rather than appended, so the inner SELECT
                        ' always starts with "select ... as V", whatever porder position the V
                        ' field has. H and D columns then follow.
                        FieldV = " select coalesce(cast(" & tableName & "." & fid & "  as varchar), '') as  V " & FieldV
                        ' When the field has an extra table and a text column, the table is added
                        ' to the comma-prefixed strExTable. FullV then becomes the value followed
                        ' by "<br />(" text ")". GenerateReportTable turns that "<br />" back into
                        ' a line break after HTML-encoding.
                        If ExTbName <> "" And DDLTextField <> "" Then '具有附加表
                            strExTable = strExTable & "," & ExTbName
                            FullValue = " select coalesce(datatable1.V,' ') as V , coalesce(datatable1.V,'') ||'<br />('||coalesce(" & ExTbName & "." & DDLTextField & ",' ')||')' as  FullV " & FullValue
                            ' The first line of JoinConditions is the expression equated with
                            ' datatable1.V. Each later non-empty line is appended after passing
                            ' through iFunctions.GetRealSql, with a space after every line read.
                            ' For example, "x.code" then "and x.kind='a'" gives "x.code=
                            ' datatable1.V and x.kind='a' ".
                            Dim sr As New System.IO.StringReader(JoinConditions)
                            Dim strLine As String
                            strLine = sr.ReadLine
                            strLine = iFunctions.GetRealSql(strLine, Params)
                            joinCondition = joinCondition & strLine & "= datatable1.V "
                            strLine = sr.ReadLine
                            While strLine IsNot Nothing
                                If Not strLine = "" Then
                                    joinCondition = joinCondition & iFunctions.GetRealSql(strLine, Params)
                                End If
                                strLine = sr.ReadLine()
                                joinCondition = joinCondition & " "
                            End While
                        Else
                            ' With no extra table, FullV is just V, so the report header shows the
                            ' raw value.
                            FullValue = " select coalesce(datatable1.V,' ') as V , coalesce(datatable1.V,' ') as  FullV " & FullValue
                        End If
                        strObjV = tableName & "." & fid
                    Case Params("fieldH") '字段H
                        rtn("HField") = fid
                        ' The H column is appended after the V column, giving the inner SELECT the
                        ' order V, H, followed by the D columns added by the sum fields.
                        FieldV = FieldV & ",coalesce(cast(" & tableName & "." & fid & " as varchar),'') as H"
                        If ExTbName <> "" And DDLTextField <> "" Then '具有附加表
                            strExTable = strExTable & "," & ExTbName
                            FullValue = FullValue & " ,coalesce(datatable1.H,' ') as H,coalesce(datatable1.H,' ') ||'<br />('||coalesce(" & ExTbName & "." & DDLTextField & ",' ')||')' as  FullH "
                            ' Same line-by-line rule as for V, but the first line is equated with
                            ' datatable1.H and the result goes to joinConditionH.
                            Dim sr As New System.IO.StringReader(JoinConditions)
                            Dim strLine As String
                            strLine = sr.ReadLine
                            strLine = iFunctions.GetRealSql(strLine, Params)
                            joinConditionH = joinConditionH & strLine & "=datatable1.H "
                            strLine = sr.ReadLine
                            While strLine IsNot Nothing
                                If Not strLine = "" Then
                                    joinConditionH = joinConditionH & iFunctions.GetRealSql(strLine, Params)
                                End If
                                strLine = sr.ReadLine()
                                joinConditionH = joinConditionH & " "
                            End While
                        Else
                            FullValue = FullValue & ",coalesce(datatable1.H,'') as H ,coalesce(datatable1.H,'') as FullH"
                        End If
                        ' The outer SELECT lists datatable1.D0 to Dn-1 only in this branch. Its
                        ' sum columns therefore appear only when the H field is among the
                        ' definition rows.
                        For i = 0 To sumFieldCount - 1
                            FullValue = FullValue & " ,datatable1.D" & i.ToString()
                        Next
                        strObjH = tableName & "." & fid
                    Case Else
                        ' The field is neither V nor H. It becomes an aggregate column if it is a
                        ' non-query field named in the sum list. Otherwise it is reported as an
                        ' other condition.
                        IsAddRow = False
                        For i = 0 To sumFieldCount - 1
                            ' On a match, Exit For leaves i at the field's position in the sum
                            ' list. The code that follows uses that i for both the column name and
                            ' the D alias.
                            If sumFields(i) = fid Then
                                IsAddRow = True
                                Exit For
                            End If
                        Next
                        If IsQuery = "0" And IsAddRow Then
                            If ftype = "int" Then
                                ' For int fields the aggregate is cast back to int. In both
                                ' branches coalesce turns an all-null group into 0.
                                FieldV = FieldV & ", cast(coalesce(" & GrouType & "(" & tableName & "." & sumFields(i) & "),0) as int) as D" & i.ToString
                            Else
                                FieldV = FieldV & ",coalesce(" & GrouType & "(" & tableName & "." & sumFields(i) & "),0) as D" & i.ToString
                            End If
                            currentColIndex = currentColIndex + 1
                        Else
                            ' NameValueCollection.Add appends to an existing key, so repeated
                            ' calls make OtherConditions a comma-separated list of field ids.
                            rtn.Add("OtherConditions", fid)
                        End If
                End Select

                ' The GROUP BY is rebuilt on every postback row. The value that ends up in the SQL
                ' uses the last strObjH and strObjV recorded, so both fields must have been seen
                ' by the end of the loop.
                rtable = " group by " & strObjH & "," & strObjV

                ' Query fields echo their title, type, condition code and values into rtn.
                ' GenerateReportTable uses them to print the applied-condition line and the V
                ' header.
                If IsQuery = "1" Then
                    '放置到返回值中，相应数据
                    rtn.Item(fid & "_Title") = strTitle
                    rtn.Item(fid & "_FieldType") = ftype
                    rtn.Item(fid & "_CodeQR") = QR
                    rtn.Item(fid & "_Value") = PBValue
                    rtn.Item(fid & "_endValue") = EndPBValue
                    currentRowIndex = currentRowIndex + 1
                End If
            End If

            ' Displayed query controls are built on first load and on postback alike. Their IDs,
            ' fid and "end" & fid, are the form keys read back at the top of the loop.
            If IsDisplayQR = "1" And IsQuery = "1" Then
                ' Two fields share one TableRow. For example, with three displayed fields the
                ' first two fill row one, and the third opens row two, which is added after the
                ' loop.
                If currentRowInTable Mod 2 = 0 Then '需要增加行TR
                    tr = New TableRow
                    IsAddTr = True
                End If
                Select Case codeft
                    Case "01"
                        ' A condition code of 01 builds one label cell and one input cell. The
                        ' label cell is coloured blue when the field does not allow empty values.
                        If QR = "01" Then '等于
                            td = New TableCell
                            lta = New Literal
                            lta.Text = strTitle & ":"
                            If allownull = "0" Then
                                td.ForeColor = Color.Blue
                            End If
                            td.Controls.Add(lta)
                            tr.Cells.Add(td)
                            td = New TableCell

                            ' The control follows the field type. Month inputs accept 7 characters
                            ' and date inputs 10, which match the lengths of "9999/01" and
                            ' "9999/01/01".
                            Select Case ftype
                                Case "date", "month"   'date
                                    Dim txtDate As New iTextBoxDate
                                    txtDate.ID = fid
                                    If autopb Then
                                        txtDate.AutoPostBack = True
                                    End If
                                    Dim strMaxValue As String
                                    If ftype = "month" Then
                                        txtDate.iItemType = iDateType.ItemIsMonth
                                        strMaxValue = "9999/01"
                                        txtDate.MaxLength = 7
                                    Else
                                        txtDate.iItemType = iDateType.ItemIsDate
                                        strMaxValue = "9999/01/01"
                                        txtDate.MaxLength = 10
                                    End If
                                    ' HandlePostBack is attached only to the control named by
                                    ' __EVENTTARGET, so it handles the change of the input that
                                    ' actually raised this postback.
                                    If Params("__EVENTTARGET") = fid Then
                                        txtDate.iValue = strMaxValue
                                        AddHandler txtDate.TextChanged, AddressOf HandlePostBack
                                    End If
                                    If allownull = "0" Then
                                        txtDate.AllowNull = False
                                    Else
                                        txtDate.AllowNull = True
                                    End If
                                    txtDate.Title = strTitle
                                    txtDate.iValue = PBValue
                                    txtDate.Width = Unit.Pixel(100)
                                    td.Controls.Add(txtDate)
                                    tr.Cells.Add(td)
                                Case "numeric", "money", "int", "idy"   'numeric,money,int
                                    Dim ci As New iTextBoxNumeric '文本数字
                                    If autopb Then
                                        ci.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = fid Then
                                        ci.iValue = "-9923453"
                                        AddHandler ci.TextChanged, AddressOf HandlePostBack
                                    End If
                                    ' Maps the field type to the numeric control kind. "idy" is
                                    ' treated like "int".
                                    Select Case ftype
                                        Case "numeric"
                                            ci.NumericType = iItemType.ItemIsNumeric
                                        Case "money"
                                            ci.NumericType = iItemType.ItemIsMoney
                                        Case "intmoney"
                                            ci.NumericType = iItemType.ItemIsIntegerMoney
                                        Case "int", "idy"
                                            ci.NumericType = iItemType.ItemIsInt
                                    End Select
                                    If allownull = "0" Then '控制只能非空，不允许置空
                                        ci.AllowNull = False
                                    Else
                                        ci.AllowNull = True
                                    End If
                                    ci.Title = strTitle
                                    ci.ID = fid
                                    ci.Width = Unit.Pixel(100)
                                    ci.iValue = PBValue
                                    td.Controls.Add(ci)
                                    tr.Cells.Add(td)
                                Case "string" 'string
                                    Dim tb As New iTextBox
                                    tb.ID = fid
                                    If autopb Then
                                        tb.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = fid Then
                                        AddHandler tb.TextChanged, AddressOf HandlePostBack
                                    End If
                                    If allownull = "0" Then
                                        tb.AllowNull = False
                                    Else
                                        tb.AllowNull = True
                                    End If
                                    tb.Title = strTitle
                                    tb.iValue = PBValue
                                    tb.Width = Unit.Pixel(100)
                                    td.Controls.Add(tb)
                                    tr.Cells.Add(td)
                            End Select
                        ElseIf QR = "02" Then '介于之间
                            td = New TableCell
                            lta = New Literal
                            If allownull = "0" Then
                                td.ForeColor = Color.Blue
                            End If
                            lta.Text = iMessage.GetString("Titile_Between") & strTitle & ":"
                            ' Date and month ranges register a client-side behavior that links the
                            ' title cell and both inputs. The key includes fid, so
                            ' RegisterStartupScript outputs it once per field even if the form is
                            ' built again.
                            If ftype = "date" Then
                                td.ID = fid & "_tc_title"
                                FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), "x_" & fid, "iDateBehavior(""" & fid & "_tc_title"",""" & fid & """,""end" & fid & """).initial();" & vbCrLf, True)
                            ElseIf ftype = "month" Then
                                td.ID = fid & "_tc_title"
                                FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), "xm_" & fid, "iMonthBehavior(""" & fid & "_tc_title"",""" & fid & """,""end" & fid & """).initial();" & vbCrLf, True)
                            End If
                            td.Controls.Add(lta)
                            tr.Cells.Add(td)
                            td = New TableCell
                            Select Case ftype
                                Case "date", "month" 'date
                                    Dim txtDate As New iTextBoxDate
                                    txtDate.ID = fid
                                    If autopb Then
                                        txtDate.AutoPostBack = True
                                    End If
                                    Dim strMaxValue As String
                                    If ftype = "month" Then
                                        txtDate.iItemType = iDateType.ItemIsMonth
                                        strMaxValue = "9999/01"
                                        txtDate.MaxLength = 7
                                    Else
                                        txtDate.iItemType = iDateType.ItemIsDate
                                        strMaxValue = "9999/01/01"
                                        txtDate.MaxLength = 10
                                    End If
                                    If Params("__EVENTTARGET") = fid Then
                                        txtDate.iValue = strMaxValue
                                        AddHandler txtDate.TextChanged, AddressOf HandlePostBack
                                    End If
                                    If allownull = "0" Then
                                        txtDate.AllowNull = False
                                    Else
                                        txtDate.AllowNull = True
                                    End If
                                    txtDate.Title = strTitle
                                    txtDate.Width = Unit.Pixel(100)
                                    txtDate.iValue = PBValue
                                    td.Controls.Add(txtDate)
                                    tr.Cells.Add(td)
                                Case "numeric", "money", "int", "idy"
                                    Dim ci As New iTextBoxNumeric '文本数字
                                    If autopb Then
                                        ci.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = fid Then
                                        AddHandler ci.TextChanged, AddressOf HandlePostBack
                                    End If
                                    Select Case ftype
                                        Case "numeric"
                                            ci.NumericType = iItemType.ItemIsNumeric
                                        Case "money"
                                            ci.NumericType = iItemType.ItemIsMoney
                                        Case "intmoney"
                                            ci.NumericType = iItemType.ItemIsIntegerMoney
                                        Case "int", "idy"
                                            ci.NumericType = iItemType.ItemIsInt
                                    End Select
                                    If allownull = "0" Then
                                        ci.AllowNull = False
                                    Else
                                        ci.AllowNull = True
                                    End If
                                    ci.Title = strTitle
                                    ci.ID = fid
                                    ci.iValue = PBValue
                                    ci.Width = Unit.Pixel(100)
                                    td.Controls.Add(ci)
                                    tr.Cells.Add(td)
                                Case "string" 'string
                                    Dim tb As New iTextBox
                                    tb.ID = fid
                                    If autopb Then
                                        tb.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = fid Then
                                        AddHandler tb.TextChanged, AddressOf HandlePostBack
                                    End If
                                    If allownull = "0" Then
                                        tb.AllowNull = False
                                    Else
                                        tb.AllowNull = True
                                    End If
                                    tb.Title = strTitle
                                    tb.iValue = PBValue
                                    tb.Width = Unit.Pixel(100)
                                    td.Controls.Add(tb)
                                    tr.Cells.Add(td)
                            End Select
                            ' The "~" separator and the end input go into the same cell as the
                            ' start input. The end control's ID, "end" & fid, is the key read back
                            ' as the end value.
                            lta = New Literal
                            lta.Text = "~"
                            td.Controls.Add(lta)
                            Select Case ftype
                                Case "date", "month" 'date
                                    Dim txtDate As New iTextBoxDate
                                    txtDate.ID = "end" & fid
                                    If autopb Then
                                        txtDate.AutoPostBack = True
                                    End If
                                    Dim strMaxValue As String
                                    If ftype = "month" Then
                                        txtDate.iItemType = iDateType.ItemIsMonth
                                        strMaxValue = "9999/01"
                                        txtDate.MaxLength = 7
                                    Else
                                        txtDate.iItemType = iDateType.ItemIsDate
                                        strMaxValue = "9999/01/01"
                                        txtDate.MaxLength = 10
                                    End If
                                    If Params("__EVENTTARGET") = txtDate.ID Then
                                        txtDate.iValue = strMaxValue
                                        AddHandler txtDate.TextChanged, AddressOf HandlePostBack
                                    End If
                                    If allownull = "0" Then
                                        txtDate.AllowNull = False
                                    Else
                                        txtDate.AllowNull = True
                                    End If
                                    txtDate.Title = strTitle
                                    txtDate.Width = Unit.Pixel(100)
                                    txtDate.iValue = EndPBValue
                                    td.Controls.Add(txtDate)
                                    tr.Cells.Add(td)
                                Case "numeric", "money", "int", "idy"
                                    Dim ci As New iTextBoxNumeric '文本数字
                                    Select Case ftype
                                        Case "numeric"
                                            ci.NumericType = iItemType.ItemIsNumeric
                                        Case "money"
                                            ci.NumericType = iItemType.ItemIsMoney
                                        Case "intmoney"
                                            ci.NumericType = iItemType.ItemIsIntegerMoney
                                        Case "int", "idy"
                                            ci.NumericType = iItemType.ItemIsInt
                                    End Select
                                    ci.ID = "end" & fid
                                    If autopb Then
                                        ci.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = ci.ID Then
                                        AddHandler ci.TextChanged, AddressOf HandlePostBack
                                    End If
                                    If allownull = "0" Then
                                        ci.AllowNull = False
                                    Else
                                        ci.AllowNull = True
                                    End If
                                    ci.Title = strTitle
                                    ci.iValue = EndPBValue
                                    ci.Width = Unit.Pixel(100)
                                    td.Controls.Add(ci)
                                    tr.Cells.Add(td)
                                Case "string"  'string
                                    Dim tb As New iTextBox
                                    tb.ID = "end" & fid
                                    If autopb Then
                                        tb.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = tb.ID Then
                                        AddHandler tb.TextChanged, AddressOf HandlePostBack
                                    End If
                                    If allownull = "0" Then
                                        tb.AllowNull = False
                                    Else
                                        tb.AllowNull = True
                                    End If
                                    tb.Title = strTitle
                                    tb.iValue = EndPBValue
                                    tb.Width = Unit.Pixel(100)
                                    td.Controls.Add(tb)
                                    tr.Cells.Add(td)
                            End Select
                        End If
                    ' Code 02 renders a checkbox. Its displayed value pair is chosen from
                    ' DisplayType, and it never posts back on its own.
                    Case "02"
                        td = New TableCell
                        lta = New Literal
                        lta.Text = strTitle & ":"
                        If allownull = "0" Then
                            td.ForeColor = Color.Blue
                        End If
                        td.Controls.Add(lta)
                        tr.Cells.Add(td)
                        td = New TableCell
                        Dim chk As New iCheckBox
                        chk.ID = fid
                        chk.AutoPostBack = False
                        ' DisplayType is matched case-insensitively. An unrecognised or empty type
                        ' falls back to l0.
                        Select Case DisplayType.ToUpper
                            Case "YN"
                                chk.ValueType = iValueType.YN
                            Case "YESNO"
                                chk.ValueType = iValueType.YesNo
                            Case "ONOFF"
                                chk.ValueType = iValueType.OnOff
                            Case "OPENCLOSE"
                                chk.ValueType = iValueType.OpenClose
                            Case "TF"
                                chk.ValueType = iValueType.TrueFalse
                            Case Else
                                chk.ValueType = iValueType.l0
                        End Select
                        chk.iValue = PBValue
                        td.Controls.Add(chk)
                        tr.Cells.Add(td)
                    Case "03"
                        td = New TableCell
                        lta = New Literal
                        If allownull = "0" Then
                            td.ForeColor = Color.Blue
                        End If
                        lta.Text = strTitle & ":"
                        td.Controls.Add(lta)
                        tr.Cells.Add(td)
                        td = New TableCell
                        ' Code 03 renders a drop-down list filled from the SQL that GetRealSQL
                        ' builds out of DDLConditions. A blank first item is requested when
                        ' isblankD is "1".
                        Dim ddl As New iDropDownList
                        ddl.ID = fid
                        If autopb Then
                            ddl.AutoPostBack = True
                        End If
                        If allownull = "0" Then
                            ddl.AllowNull = False
                        Else
                            ddl.AllowNull = True
                        End If
                        ddl.Title = strTitle
                        If Params("__EVENTTARGET") = ddl.ID Then
                            AddHandler ddl.SelectedIndexChanged, AddressOf HandlePostBack
                        End If
                        ddl.DataTextField = TextField
                        ddl.DataValueField = ValueField
                        ddl.DataBind(GetRealSQL(DDLConditions, NewLoad, FormTable, Params), isblankD = "1")
                        ' Any exception raised while selecting the incoming value is ignored, so
                        ' the form still renders.
                        Try
                            ddl.iValue = PBValue
                        Catch ex As Exception
                        End Try
                        td.Controls.Add(ddl)
                        tr.Cells.Add(td)
                    Case "12"
                        If QR = "01" Then
                            td = New TableCell
                            lta = New Literal
                            lta.Text = strTitle & ":"
                            If allownull = "0" Then
                                td.ForeColor = Color.Blue
                            End If
                            td.Controls.Add(lta)
                            tr.Cells.Add(td)
                            td = New TableCell
                            ' Code 12 renders a drop-down input whose choices are fetched from
                            ' ../common/QueryHandle.aspx for this Gid. Its displayed text is
                            ' resolved separately from the stored value.
                            Dim ddi As New iDropDownInput
                            ddi.ID = fid
                            If autopb Then
                                ddi.AutoPostBack = True
                            End If
                            If allownull = "0" Then
                                ddi.AllowNull = False
                            Else
                                ddi.AllowNull = True
                            End If
                            ddi.Title = strTitle
                            ddi.Width = Unit.Pixel(185)
                            If Params("__EVENTTARGET") = ddi.ID Then
                                AddHandler ddi.OnSelectedChange, AddressOf HandlePostBack
                            End If
                            ddi.DataTextField = TextField
                            ddi.DataValueField = ValueField
                            Select Case DisplayType.ToUpper
                                Case "TEXTANDVALUE"
                                    ddi.DisplayType = iDisplayType.TextAndValue
                                Case "ONLYVALUE"
                                    ddi.DisplayType = iDisplayType.OnlyValue
                                Case Else
                                    ddi.DisplayType = iDisplayType.OnlyText
                            End Select
                            ddi.Gid = Gid
                            ddi.DataValueField = ValueField
                            ddi.DataTextField = TextField
                            ddi.URL = "../common/QueryHandle.aspx"
                            ' FieldID carries the field id plus the current value of each field
                            ' listed in changeby. For example, fid "cust" with changeby
                            ' "area,kind" gives "cust&area=<encoded value>&kind=<encoded value>".
                            ' Empty entries from stray commas are skipped.
                            Dim changeBy As String = _row("changeby")
                            Dim fieldIds As String = fid
                            For Each changeField As String In changeBy.Split(","c)
                                If changeField <> "" Then
                                    fieldIds = fieldIds & "&" & changeField & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(changeField))
                                End If
                            Next
                            ddi.FieldID = fieldIds
                            ddi.iValue = PBValue
                            ' The visible text is looked up from the value through getControlText,
                            ' using the same conditions and extra table as the list.
                            ddi.Text = getControlText(DDLConditions, ExTbName, ValueField, TextField, PBValue, Params, NewLoad)
                            td.Controls.Add(ddi)
                            tr.Cells.Add(td)
                        ElseIf QR = "02" Then
                            td = New TableCell
                            lta = New Literal
                            lta.Text = iMessage.GetString("Titile_Between") & strTitle & ":"
                            If allownull = "0" Then
                                td.ForeColor = Color.Blue
                            End If
                            td.Controls.Add(lta)
                            tr.Cells.Add(td)
                            td = New TableCell
                            ' A borderless inner table with no padding keeps the start input, "~"
                            ' and the end input in three adjacent cells inside one outer cell.
                            Dim subTable As New Table
                            subTable.BorderWidth = Unit.Pixel(0)
                            subTable.CellPadding = 0
                            subTable.CellSpacing = 0
                            Dim subRow As New TableRow
                            Dim subCell As New TableCell
                            Dim ddi As New iDropDownInput
                            ddi.ID = fid
                            If autopb Then
                                ddi.AutoPostBack = True
                            End If
                            ddi.Title = strTitle
                            If allownull = "0" Then
                                ddi.AllowNull = False
                            Else
                                ddi.AllowNull = True
                            End If
                            If Params("__EVENTTARGET") = ddi.ID Then
                                AddHandler ddi.OnSelectedChange, AddressOf HandlePostBack
                            End If
                            ddi.DataTextField = TextField
                            ddi.DataValueField = ValueField
                            Select Case DisplayType.ToUpper
                                Case "TEXTANDVALUE"
                                    ddi.DisplayType = iDisplayType.TextAndValue
                                Case "ONLYVALUE"
                                    ddi.DisplayType = iDisplayType.OnlyValue
                                Case Else
                                    ddi.DisplayType = iDisplayType.OnlyText
                            End Select
                            ddi.Gid = Gid
                            ddi.DataValueField = ValueField
                            ddi.DataTextField = TextField
                            ddi.URL = "../common/QueryHandle.aspx"
                            Dim changeBy As String = _row("changeby")
                            Dim fieldIds As String = fid
                            For Each changeField As String In changeBy.Split(","c)
                                If changeField <> "" Then
                                    fieldIds = fieldIds & "&" & changeField & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(changeField))
                                End If
                            Next
                            ddi.FieldID = fieldIds
                            ddi.iValue = PBValue
                            ddi.Text = getControlText(DDLConditions, ExTbName, ValueField, TextField, PBValue, Params, NewLoad)
                            subCell.Controls.Add(ddi)
                            subRow.Cells.Add(subCell)
                            subCell = New TableCell
                            lta = New Literal
                            lta.Text = "~"
                            subCell.Controls.Add(lta)
                            subRow.Cells.Add(subCell)
                            subCell = New TableCell
                            ddi = New iDropDownInput
                            ddi.ID = "end" & fid
                            If autopb Then
                                ddi.AutoPostBack = True
                            End If
                            If allownull = "0" Then
                                ddi.AllowNull = False
                            Else
                                ddi.AllowNull = True
                            End If
                            ddi.Title = strTitle
                            If Params("__EVENTTARGET") = ddi.ID Then
                                AddHandler ddi.OnSelectedChange, AddressOf HandlePostBack
                            End If
                            ddi.DataTextField = TextField
                            ddi.DataValueField = ValueField
                            Select Case DisplayType.ToUpper
                                Case "TEXTANDVALUE"
                                    ddi.DisplayType = iDisplayType.TextAndValue
                                Case "ONLYVALUE"
                                    ddi.DisplayType = iDisplayType.OnlyValue
                                Case Else
                                    ddi.DisplayType = iDisplayType.OnlyText
                            End Select
                            ddi.Gid = Gid
                            ddi.DataValueField = ValueField
                            ddi.DataTextField = TextField
                            ddi.URL = "../common/QueryHandle.aspx"
                            changeBy = _row("changeby")
                            fieldIds = fid
                            For Each changeField As String In changeBy.Split(","c)
                                If changeField <> "" Then
                                    fieldIds = fieldIds & "&" & changeField & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(changeField))
                                End If
                            Next
                            ddi.FieldID = fieldIds
                            ddi.iValue = EndPBValue
                            ' The end input resolves its own text from EndPBValue, independently
                            ' of the start input.
                            ddi.Text = getControlText(DDLConditions, ExTbName, ValueField, TextField, EndPBValue, Params, NewLoad)
                            subCell.Controls.Add(ddi)
                            subRow.Cells.Add(subCell)
                            subTable.Rows.Add(subRow)
                            td.Controls.Add(subTable)
                            tr.Cells.Add(td)
                        End If
                    ' Code 15 uses a date-picker control. Neither branch enables auto-postback on
                    ' the picker.
                    Case "15"
                        If QR = "01" Then
                            td = New TableCell
                            lta = New Literal
                            lta.Text = strTitle & ":"
                            If allownull = "0" Then
                                td.ForeColor = Color.Blue
                            End If
                            td.Controls.Add(lta)
                            tr.Cells.Add(td)
                            td = New TableCell
                            Dim sd As New iSelectDate
                            If allownull = "0" Then
                                sd.AllowNull = False
                            Else
                                sd.AllowNull = True
                            End If
                            sd.Title = strTitle
                            sd.ID = fid
                            sd.Width = Unit.Pixel(100)
                            sd.AutoPostBack = False
                            sd.iValue = PBValue
                            td.Controls.Add(sd)
                            tr.Cells.Add(td)
                        ElseIf QR = "02" Then
                            td = New TableCell
                            lta = New Literal
                            If allownull = "0" Then
                                td.ForeColor = Color.Blue
                            End If
                            lta.Text = iMessage.GetString("Titile_Between") & strTitle & ":"
                            td.ID = fid & "_tc_title"
                            ' This range registers iDateBehavior under the same "x_" & fid key
                            ' used by the text date range, so only one script per field is output.
                            FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), "x_" & fid, "iDateBehavior(""" & fid & "_tc_title"",""" & fid & """,""end" & fid & """).initial();" & vbCrLf, True)
                            td.Controls.Add(lta)
                            tr.Cells.Add(td)
                            td = New TableCell
                            Dim subTable As New Table
                            subTable.BorderWidth = Unit.Pixel(0)
                            subTable.CellPadding = 0
                            subTable.CellSpacing = 0
                            Dim subRow As New TableRow
                            Dim subCell As New TableCell
                            ' Wrap is turned off on the outer cell so the two pickers and the
                            ' separator stay on one line.
                            td.Wrap = False
                            Dim sd As New iSelectDate
                            sd.ID = fid
                            If allownull = "0" Then
                                sd.AllowNull = False
                            Else
                                sd.AllowNull = True
                            End If
                            sd.Title = strTitle
                            sd.Width = Unit.Pixel(100)
                            sd.iValue = PBValue
                            subCell.Controls.Add(sd)
                            subRow.Cells.Add(subCell)
                            subCell = New TableCell
                            lta = New Literal
                            lta.Text = "~"
                            subCell.Controls.Add(lta)
                            subRow.Cells.Add(subCell)
                            subCell = New TableCell
                            sd = New iSelectDate
                            sd.ID = "end" & fid
                            If allownull = "0" Then
                                sd.AllowNull = False
                            Else
                                sd.AllowNull = True
                            End If
                            sd.Title = strTitle
                            sd.Width = Unit.Pixel(100)
                            sd.iValue = EndPBValue
                            subCell.Controls.Add(sd)
                            subRow.Cells.Add(subCell)
                            subTable.Rows.Add(subRow)
                            td.Controls.Add(subTable)
                            tr.Cells.Add(td)
                        End If
                End Select
                ' An odd index means this field filled the second half of the row, so the row is
                ' complete and is added to the form.
                If currentRowInTable Mod 2 = 1 Then '需要增加行TR
                    FormTable.Rows.Add(tr)
                    IsAddTr = False
                End If
                currentRowInTable = currentRowInTable + 1
            End If
        Next
        _rows = Nothing
        _row = Nothing

        ' A row still open after the loop holds a single field. Its input cell spans three columns
        ' to take the width of the missing label and input pair.
        If IsAddTr Then
            If tr.Cells.Count > 1 Then tr.Cells(1).ColumnSpan = 3
            FormTable.Rows.Add(tr)
        End If

        '新增标题行
        tr = New TableRow
        ' A fixed last row holds the report title textbox, whose posted value becomes TitleName.
        td = New TableCell
        lta = New Literal
        lta.Text = iMessage.GetString("Sta_Title") & ":"
        td.Controls.Add(lta)
        tr.Cells.Add(td)

        td = New TableCell
        Dim tbTitle As New iTextBox
        tbTitle.ID = "titletxtbox"

        ' The title is prefilled from the program record only on first load. On postback the box
        ' is left to the value posted back to it.
        If Not PostBack Then
            Dim dr As DataRow = iXmlProvider.SelectDataRowProgramm(Gid)
            If Not dr Is Nothing Then
                tbTitle.iValue = iMessage.GetTitle(dr("titlekey"), dr("name"))
            Else
                tbTitle.iValue = ""
            End If
            dr = Nothing
        End If
        tbTitle.Width = Unit.Pixel(210)
        td.Controls.Add(tbTitle)
        tr.Cells.Add(td)
        FormTable.Rows.Add(tr)

        rtn("TitleName") = Params("titletxtbox")

        ' The chosen V and H names are stripped to word characters before being placed in the
        ' blank-value filter.
        Dim safeFieldH As String = Regex.Replace(Params("fieldH") & "", "[^\w]", "")
        Dim safeFieldV As String = Regex.Replace(Params("fieldV") & "", "[^\w]", "")
        ' The 5-character trailing " and " is cut off. For example, "t.a = 'x' and " becomes
        ' "where t.a = 'x'". Either way, rows whose H or V value is empty or blank after trimming
        ' are excluded.
        If strAnd <> "" Then
            strAnd = " where " & Left(strAnd, Len(strAnd) - 5)
            strAnd = strAnd & " and TRIM(coalesce(" & tableName & "." & safeFieldH & ",''))<>''"
            strAnd = strAnd & " and TRIM(coalesce(" & tableName & "." & safeFieldV & ",''))<>''"
        Else
            strAnd = " WHERE TRIM(coalesce(" & tableName & "." & safeFieldH & ",''))<>''"
            strAnd = strAnd & " and TRIM(coalesce(" & tableName & "." & safeFieldV & ",''))<>''"
        End If
        strWhereCondition = ""
        ' The sum-field tests are joined with OR, so a source row is kept if at least one sum
        ' field is non-zero. For qty and amt this gives "(coalesce(t.qty,'0')<>0 or
        ' coalesce(t.amt,'0')<>0 )".
        For Each sumField As String In sumFields
            If strWhereCondition <> "" Then strWhereCondition = strWhereCondition & " or "
            strWhereCondition = strWhereCondition & "coalesce(" & tableName & "." & sumField & ",'0')<>0 "
        Next
        strAnd = strAnd & " and (" & strWhereCondition & ")"
        ' Chooses how the extra tables attach to the grouped subquery. If the combined join text
        ' contains " join ", it is used verbatim. Otherwise the comma-prefixed table list follows
        ' "datatable1", and whichever V and H join conditions exist become its WHERE clause.
        If PostBack Then
            exConditionWhere = joinCondition & " " & joinConditionH
            If exConditionWhere.ToLower.IndexOf(" join ") > -1 Then
                exConditionWhere = joinCondition & " " & joinConditionH
            ElseIf Trim(joinCondition) = "" And Trim(joinConditionH) = "" Then
                exConditionWhere = strExTable
            ElseIf Trim(joinCondition) = "" And Trim(joinConditionH) <> "" Then
                exConditionWhere = strExTable & " where " & joinConditionH & " "
            ElseIf Trim(joinCondition) <> "" And Trim(joinConditionH) = "" Then
                exConditionWhere = strExTable & " where " & joinCondition & " "
            Else
                exConditionWhere = strExTable & " where " & joinCondition & " and " & joinConditionH & " "
            End If
            ' Final shape: "select V, FullV, H, FullH, D0.. from ( select V, H, aggregates,
            ' count(*) as icount from table where ... group by H, V ) datatable1 <extra tables>".
            ' icount is the number of source rows per pair, which GenerateReportTable uses to
            ' compute averages.
            SqlString = FullValue & " from ( " & FieldV & ",count(*) as icount from " & tableName & strAnd & rtable & ") datatable1 " & exConditionWhere
            ' Pairs whose V or H is empty are dropped again at the outer level. Rows are ordered
            ' by V then H.
            SqlString = SqlString & " Where coalesce(V,'')<>'' and coalesce(H,'')<>'' order by V,H"
            rtn("TableName") = tableName
            rtn("SqlString") = SqlString
            Return rtn
        Else
            ' On first load there is no SQL to run, so the caller receives Nothing instead of a
            ' collection.
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Renders the cross-tab from the collection returned by GenerateInputTable. Cells are looked
    ''' up by the (V, H) pair. Totals are computed with DataTable.Compute per V row, per H column
    ''' and overall, and are divided by summed icount for avg fields. Cell text is wrapped with
    ''' GetTrueUrl for drill-down formatting. SumName supplies the comma-separated column captions.
    ''' </summary>
    Public Overrides Function GenerateReportTable(ByVal RequestParams As NameValueCollection, ByVal SumName As String) As NameValueCollection
        Dim SumCount As Integer
        Dim arrListV As ArrayList
        Dim arrListH As ArrayList
        Dim HList As NameValueCollection
        Dim tmpCollection As NameValueCollection
        Dim VList As NameValueCollection
        Dim colIndex As Integer = 0
        Dim QR As String
        Dim db As BaseDataProvider
        Dim dateFunc As iDateFunctions
        Dim dt As DataTable
        Dim GroupTypes As NameValueCollection
        Dim IsFound As Boolean
        Dim HField As String
        Dim RecordCount As Integer = 1
        Dim Precisions As NameValueCollection
        Dim rtn As NameValueCollection
        Dim Separators As NameValueCollection
        Dim SqlString As String
        Dim SumValue As Decimal
        Dim nIndex, hIndex, vIndex, aIndex, colLoop As Integer
        SumValue = 0
        arrListV = New ArrayList
        tmpCollection = New NameValueCollection
        arrListH = New ArrayList
        IsFound = False
        rtn = New NameValueCollection
        Precisions = New NameValueCollection
        Separators = New NameValueCollection
        GroupTypes = New NameValueCollection
        dateFunc = New iDateFunctions
        db = DbSelector.GetDbClass()
        Dim VField As String
        Dim rowIndex As Integer = 0
        ' Clears the report table first so that calling this again does not stack rows from an
        ' earlier run.
        ReportTable.Rows.Clear()
        VField = RequestParams("VField")
        HField = RequestParams("HField")
        SqlString = RequestParams("SqlString")
        dt = New DataTable
        ' If the query fails, the connection is disposed and a new exception carrying the SQL text
        ' as its message is thrown in place of the original one.
        Try
            dt = db.GetDataTable(SqlString).Copy()
        Catch ex As Exception
            db.Dispose()
            Throw New Exception(SqlString)
        End Try
        ' Case-sensitive matching and a (V, H) primary key make Rows.Find and Compute filters
        ' match values exactly. The GROUP BY in the generated SQL yields one row per pair, which
        ' the key requires.
        dt.CaseSensitive = True
        dt.PrimaryKey = New DataColumn() {dt.Columns("V"), dt.Columns("H")}
        db.Dispose()
        rtn.Add("col", "")
        VList = New NameValueCollection
        HList = New NameValueCollection

        Dim tr As TableRow
        Dim td As TableCell
        If dt.Rows.Count > 0 Then
            ' NameValueCollection keys are case-insensitive, so "sumfield" and "SumField" read the
            ' same entry written by GenerateInputTable. SumCount is the number of comma-separated
            ' names, including empty ones.
            SumCount = RequestParams("sumfield").Split(","c).GetLength(0)
            Dim arrSum() As String = RequestParams("SumField").Split(","c)
            ' Reads the same field definitions as GenerateInputTable, in porder order, using the
            ' Gid that method set.
            Dim _rows As DataRow() = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "'", "porder asc")
            Dim queryIndex As Integer = 1
            Dim queryText As String = ""
            For Each _row As DataRow In _rows
                Dim fid As String = _row("fid")
                Dim IsQuery As String = _row("IsQuery")
                If Array.IndexOf(arrSum, fid) > -1 Then
                    ' Each sum field gets formatting defaults: precision 2 and separator flag 1
                    ' when the stored value is null or not numeric. Its grouptype falls back to
                    ' sum as in GenerateInputTable.
                    Precisions(fid) = IIf(IsDBNull(_row("precision")) Or Not IsNumeric(_row("precision")), "2", _row("precision"))
                    Separators(fid) = IIf(IsDBNull(_row("separator")) Or Not IsNumeric(_row("separator")), "1", _row("separator"))
                    GroupTypes(fid) = IIf(String.IsNullOrEmpty(_row("grouptype")) Or _row("grouptype") = "none", "sum", _row("grouptype"))
                End If
                ' Every field's drill-down link definition is recorded in NextLevelLink under its
                ' fid, whether or not it is a sum field.
                NextLevelLink(fid) = _row("NextLevelLink")
                QR = _row("CodeQR")
                ' Builds a readable line of the applied conditions. Values are HTML-encoded, items
                ' are separated by four non-breaking spaces, and range items show "start~end".
                If IsQuery = "1" Then
                    If QR = "01" Then
                        If RequestParams(fid & "_Value") <> "" Then
                            If queryText <> "" Then queryText = queryText & "&nbsp;&nbsp;&nbsp;&nbsp;"
                            queryText = queryText & RequestParams(fid & "_Title") & ":" & HttpUtility.HtmlEncode(RequestParams(fid & "_Value"))
                            ' A line break is added after every second listed item. For example,
                            ' items 1, 2 and 3 give "a    b" + newline + "    c".
                            If queryIndex Mod 2 = 0 Then queryText = queryText & vbCrLf
                            queryIndex = queryIndex + 1
                        End If
                    ElseIf QR = "02" Then
                        If RequestParams(fid & "_Value") <> "" Or RequestParams(fid & "_endValue") <> "" Then
                            If queryText <> "" Then queryText = queryText & "&nbsp;&nbsp;&nbsp;&nbsp;"
                            queryText = queryText & iMessage.GetString("Titile_Between") & RequestParams(fid & "_Title") & ":" & HttpUtility.HtmlEncode(RequestParams(fid & "_Value")) & "~" & HttpUtility.HtmlEncode(RequestParams(fid & "_endValue"))
                            If queryIndex Mod 2 = 0 Then queryText = queryText & vbCrLf
                            queryIndex = queryIndex + 1
                        End If
                    End If
                End If
            Next

            ' Distinct (V, FullV) and (H, FullH) pairs are sorted by value. Because
            ' NameValueCollection.Add merges equal keys, a V value that appears with two different
            ' FullV texts ends up with both texts joined by a comma.
            Dim dv As DataView = dt.DefaultView
            Dim dtTemp As DataTable = dv.ToTable(True, "V", "FullV")
            For Each drV As DataRow In dtTemp.Select("", "V")
                VList.Add(CStr(drV("V")), CStr(drV("FullV")))
            Next
            dtTemp = dv.ToTable(True, "H", "FullH")
            For Each drH As DataRow In dtTemp.Select("", "H")
                HList.Add(CStr(drH("H")), CStr(drH("FullH")))
            Next
            dtTemp.Dispose()

            tr = New TableRow
            td = New TableCell
            ' The title spans one label column, SumCount columns per H value and SumCount total
            ' columns. For example, 3 H values and 2 sums give (3+1)*2+1 = 9.
            td.ColumnSpan = (HList.Count + 1) * SumCount + 1
            td.Text = HttpUtility.HtmlEncode(RequestParams("TitleName"))
            td.CssClass = "reportheader"
            tr.Cells.Add(td)
            ReportTable.Rows.Add(tr)
            If Trim(queryText) <> "" Then
                tr = New TableRow
                td = New TableCell
                td.ColumnSpan = (HList.Count + 1) * SumCount + 1
                td.Text = queryText
                td.CssClass = "reportquery"
                tr.Cells.Add(td)
                ReportTable.Rows.Add(tr)
            End If

            ' First header row: the V field title spans two rows, each H value spans SumCount
            ' columns, and a Total group follows.
            tr = New TableRow
            td = New TableCell
            td.CssClass = "reportheadercell"
            td.RowSpan = 2
            td.Text = RequestParams(VField & "_Title")
            tr.Cells.Add(td)
            For Each hKey As String In HList.AllKeys
                td = New TableCell
                td.CssClass = "reportheadercell"
                td.ColumnSpan = SumCount
                ' The text is HTML-encoded, then the encoded "<br />" that FullH carries from the
                ' SQL is turned back into a real line break.
                td.Text = HttpUtility.HtmlEncode(HList(hKey)).Replace("&lt;br /&gt;", "<br />")
                td.Wrap = False
                td.HorizontalAlign = HorizontalAlign.Center
                tr.Cells.Add(td)
            Next
            td = New TableCell
            td.ColumnSpan = SumCount
            td.CssClass = "reportheadercell"
            td.Text = iMessage.GetString("Sta_Total")
            td.HorizontalAlign = HorizontalAlign.Center
            tr.Cells.Add(td)
            ReportTable.Rows.Add(tr)

            tr = New TableRow
            tr.Height = New Unit(22)
            Dim SumNames() As String = Split(SumName, ",")
            ' The loop runs HList.Count + 1 times so the sum captions repeat under every H value
            ' and once more under the total group. For example, 3 H values give 4 repetitions.
            For colLoop = 0 To HList.Count
                For Each sumTitle As String In SumNames
                    td = New TableCell
                    td.CssClass = "reportheadercelldetail"
                    td.Text = sumTitle
                    td.Wrap = False
                    td.HorizontalAlign = HorizontalAlign.Center
                    tr.Cells.Add(td)
                Next
            Next
            ReportTable.Rows.Add(tr)

            ' One body row per V value: a label cell, then SumCount cells for each H value, then
            ' the row totals.
            For Each vKey As String In VList.AllKeys
                tr = New TableRow
                td = New TableCell
                td.CssClass = "reportheadercell"
                td.Text = HttpUtility.HtmlEncode(VList(vKey)).Replace("&lt;br /&gt;", "<br />")
                tr.Cells.Add(td)
                For Each hKey As String In HList.AllKeys
                    For nIndex = 0 To SumNames.Count() - 1
                        td = New TableCell
                        td.CssClass = "reportcell"
                        ' A missing (V, H) pair shows a plain "0" without formatting or a link. A
                        ' present pair reads column d plus the sum index and formats it with that
                        ' field's precision and separator.
                        Dim found As DataRow = dt.Rows.Find(New Object() {vKey, hKey})
                        If Not found Is Nothing Then
                            Dim fmt As String = iFunctions.GetDataGridFormatString(Precisions(arrSum(nIndex)), Separators(arrSum(nIndex)))
                            ' GetTrueUrl returns a composite format string, and the formatted
                            ' number is inserted at its first placeholder, which lets the cell
                            ' carry drill-down markup.
                            td.Text = String.Format(GetTrueUrl(iAnalyzer.SumType.NoSum, RequestParams, vKey, hKey, nIndex), String.Format(fmt, CDec(found("d" & nIndex.ToString()))))
                        Else
                            td.Text = "0"
                        End If
                        found = Nothing
                        tr.Cells.Add(td)
                    Next
                Next
                ' Row totals add up the column of each sum field over all rows with this V value.
                ' Quotes in the key are doubled so the Compute filter stays a valid string
                ' literal.
                For hIndex = 0 To SumNames.Count() - 1
                    td = New TableCell
                    SumValue = CDec(dt.Compute("sum(d" & hIndex.ToString() & ")", "V='" & Replace(vKey, "'", "''") & "'"))
                    ' For avg fields the summed cell values are divided by the summed icount. For
                    ' example, cell values 4 and 6 with icounts 2 and 3 give 10 / 5 = 2. A zero
                    ' count shows 0.
                    If GroupTypes(arrSum(hIndex)) = "avg" Then
                        RecordCount = CInt(dt.Compute("sum(icount)", "V='" & Replace(vKey, "'", "''") & "'"))
                        If RecordCount = 0 Then
                            td.Text = "0"
                        Else
                            td.Text = (SumValue / RecordCount).ToString()
                        End If
                    Else
                        td.Text = SumValue.ToString()
                    End If
                    ' The total is parsed back from its text and formatted the same way as the
                    ' cells, inside a HorizontalSum link format.
                    td.Text = String.Format(GetTrueUrl(iAnalyzer.SumType.HorizontalSum, RequestParams, vKey, "", hIndex), String.Format(iFunctions.GetDataGridFormatString(Precisions(arrSum(hIndex)), Separators(arrSum(hIndex))), CDec(td.Text)))
                    td.CssClass = "reportcell"
                    tr.Cells.Add(td)
                Next
                ReportTable.Rows.Add(tr)
            Next

            ' Subtotal row: for each H value and each sum field, the column total across all V
            ' rows, computed with the same avg rule.
            tr = New TableRow
            td = New TableCell
            td.CssClass = "reportheadercell"
            td.Text = iMessage.GetString("Subtotal")
            tr.Cells.Add(td)
            Dim colValues As String = ""
            For Each hKey As String In HList.AllKeys
                For vIndex = 0 To SumNames.Count() - 1
                    td = New TableCell
                    SumValue = CDec(dt.Compute("sum(d" & vIndex.ToString() & ")", "H='" & Replace(hKey, "'", "''") & "'"))
                    If GroupTypes(arrSum(vIndex)) = "avg" Then
                        RecordCount = CInt(dt.Compute("sum(icount)", "H='" & Replace(hKey, "'", "''") & "'"))
                        If RecordCount = 0 Then
                            td.Text = "0"
                        Else
                            td.Text = (SumValue / RecordCount).ToString()
                        End If
                    Else
                        td.Text = SumValue.ToString()
                    End If
                    ' colValues records raw totals for the caller. For two sums and H value "A"
                    ' this gives "10@@5@@A,", and the groups for each H value are joined by
                    ' commas.
                    colValues = colValues & td.Text & "@@"
                    ' maxCol plus the sum index keeps the largest column total per sum field. On
                    ' the first comparison the missing entry converts to 0 through
                    ' Convert.ToDecimal.
                    rtn("maxCol" & vIndex.ToString()) = IIf(Convert.ToDecimal(rtn("maxCol" & vIndex.ToString())) > CDec(td.Text), rtn("maxCol" & vIndex.ToString()), td.Text)
                    Dim fmt As String = iFunctions.GetDataGridFormatString(Precisions(arrSum(vIndex)), Separators(arrSum(vIndex)))
                    td.Text = String.Format(GetTrueUrl(iAnalyzer.SumType.VerticalSum, RequestParams, "", hKey, vIndex), String.Format(fmt, CDec(td.Text)))
                    td.CssClass = "reportcell"
                    tr.Cells.Add(td)
                Next
                colValues = colValues & hKey & ","
            Next
            ' The trailing comma is removed. With no H values, col keeps the empty string set at
            ' the start.
            If colValues <> "" Then rtn("col") = Left(colValues, Len(colValues) - 1)
            ' The grand total cells use an empty filter over all rows. For avg fields the result
            ' is divided by the overall icount.
            For aIndex = 0 To SumNames.Count() - 1
                td = New TableCell
                SumValue = CDec(dt.Compute("sum(d" & aIndex.ToString() & ")", "").ToString())
                If GroupTypes(arrSum(aIndex)) = "avg" Then
                    RecordCount = CInt(dt.Compute("sum(icount)", ""))
                    If RecordCount = 0 Then
                        td.Text = "0"
                    Else
                        td.Text = (SumValue / RecordCount).ToString()
                    End If
                Else
                    td.Text = SumValue.ToString()
                End If
                Dim fmt As String = iFunctions.GetDataGridFormatString(Precisions(arrSum(aIndex)), Separators(arrSum(aIndex)))
                td.Text = String.Format(GetTrueUrl(iAnalyzer.SumType.AllSum, RequestParams, "", "", aIndex), String.Format(fmt, CDec(td.Text)))
                td.CssClass = "reportcell"
                tr.Cells.Add(td)
            Next
            ReportTable.Rows.Add(tr)
        Else
            ' An empty result produces a single centred No_Record_Found row, and no headers or
            ' totals are built.
            tr = New TableRow
            td = New TableCell
            td.HorizontalAlign = HorizontalAlign.Center
            td.Text = iMessage.GetString("No_Record_Found")
            tr.Cells.Add(td)
            ReportTable.Rows.Add(tr)
        End If
        dt.Dispose()
        ' ColSpan reports the number of sum columns per H group. It stays 0 when the query
        ' returned no rows, because SumCount is only set in the non-empty branch.
        rtn("ColSpan") = CStr(SumCount)
        Return rtn
    End Function

End Class
