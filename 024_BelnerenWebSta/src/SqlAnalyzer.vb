Imports System.Web
Imports Belneren.Web.Utility.iMessage
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.Business
Imports Belneren.Web.Modular

''' <summary>
''' Builds a two-pass cross-tab statistics report. GenerateInputTable reads the program's field
''' definitions and lays out query controls two per row in FormTable. On postback it also composes a
''' grouped SQL statement that keys each row by a vertical value V and a horizontal value H and
''' carries aggregate columns D0, D1 and so on. GenerateReportTable receives the returned
''' collection, runs that SQL and renders ReportTable as a grid of V rows by H column groups with
''' totals. The keys the first method writes (VField, HField, SqlString, SumField, TitleName,
''' fieldid_Title and others) are the ones the second reads, so they must change together.
''' </summary>
Public Class SqlAnalyzer
    Inherits iAnalyzer

    ''' <summary>
    ''' Each overridden property only forwards to the base member, so reading through SqlAnalyzer or
    ''' through iAnalyzer reaches the same stored value.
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
    ''' GenerateInputTable appends query rows to this table and reaches its Page to register client
    ''' startup scripts, so it must be set and placed on a page before that method runs.
    ''' </summary>
    Public Overrides Property FormTable() As System.Web.UI.WebControls.Table
        Get
            Return MyBase.FormTable
        End Get
        Set(ByVal value As System.Web.UI.WebControls.Table)
            MyBase.FormTable = value
        End Set
    End Property

    ''' <summary>
    ''' GenerateReportTable clears this table and rebuilds the whole report into it on each call.
    ''' </summary>
    Public Overrides Property ReportTable() As System.Web.UI.WebControls.Table
        Get
            Return MyBase.ReportTable
        End Get
        Set(ByVal value As System.Web.UI.WebControls.Table)
            MyBase.ReportTable = value
        End Set
    End Property

    ''' <summary>
    ''' Walks the field definitions in porder sequence. For each field it resolves the current
    ''' value, renders query controls when the field is flagged for display, and on postback adds
    ''' SQL fragments: RC holds filter conditions, DN the inner select list, SUF the outer select
    ''' list, CL, RN and RNH the joins to lookup tables, and SQ the group-by. Returns the assembled
    ''' parameters on postback and Nothing on first load, so only a postback result can be handed to
    ''' GenerateReportTable.
    ''' </summary>
    Public Overrides Function GenerateInputTable(ByVal PostBack As Boolean) As Specialized.NameValueCollection
        '将结果保存到行列表中，最后保存到表中
        Dim CL As String = ""
        Dim SQ As String = ""
        Dim RN As String = ""
        Dim RNH As String = ""
        Dim RC As String = ""
        Dim DN As String = ""
        Dim SUF As String = ""
        ' Stays True while a started two-column row holds only its first field, so that row can
        ' still be added to FormTable after the loop.
        Dim BR As Boolean = False '是否分行输出
        Dim TR As TableRow = Nothing
        Dim GroupH As String = ""
        Dim GroupV As String = ""
        Dim FullSQ As String
        '获取泛型本调用中UI元素的值
        Dim Params As System.Collections.Specialized.NameValueCollection = HttpContext.Current.Request.Form
        ' Set per field in the Case Else branch to True when the current field appears in ssfList;
        ' only such fields can become aggregate columns.
        Dim IsNumber_Not As Boolean = False
        '用于将 公式的参数值返还到浏览器用于前台js调用的
        Dim UIParams As New System.Collections.Specialized.NameValueCollection
        Dim VALUE, enVALUE, fieldtype, IsDisplayQR As String
        Dim IsBlankV, AllownULL, grouptype As String
        ' Counts displayed query fields. Even counts open a new table row and odd counts close it,
        ' which gives two fields per row.
        Dim num As Integer = 0
        Dim ii As Integer = 0
        Dim sumnum As Integer = 0
        ''得到横向汇总字段值
        Dim ssf As String
        Dim sclv, k As Integer
        ' SumField_Value is the posted comma-separated list of field ids to aggregate; the raw
        ' list is echoed first and replaced further down by the filtered one.
        ssf = Params("SumField_Value")
        UIParams.Item("SumField") = ssf
        Dim ssfList As String() = Split(ssf, ",")
        sclv = ssfList.GetLength(0)

        '得到主表表名
        Gid = Pgid
        Dim MainTable As String = DataAccess.ModularService.GetTableName(Gid)
        Dim dr As DataRow()
        Dim drow As DataRow

        ' Field definitions come back ordered by porder, and that order fixes the layout of query
        ' controls and the position of columns in DN.
        dr = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" + Gid + "'", "porder asc")
        Dim fieldIds As New System.Collections.Generic.List(Of String)
        For Each drow In dr
            fieldIds.Add(CType(drow("fid"), String))
        Next
        ' Drops any posted sum field id that is not a field of this program and keeps the posted
        ' order. For example, SumField_Value "qty,zz,amt" with fields qty and amt gives {qty,
        ' amt}, sclv 2 and SumField "qty,amt". A field's position in this list later becomes the D
        ' index of its aggregate column.
        ssfList = Array.FindAll(ssfList, Function(f As String) fieldIds.Contains(f))
        sclv = ssfList.GetLength(0)
        UIParams.Item("SumField") = String.Join(",", ssfList)
        Dim noAutoPostBack As Boolean
        Dim _fid As String
        ' Each pass handles one field completely: value resolution, SQL fragments on postback,
        ' then rendering of its query controls.
        For Each drow In dr
            _fid = drow("fid")
            fieldtype = drow.Item("fieldtype")
            Dim Codeft As String = drow.Item("codeft")
            Dim FieldName As String = GetTitle(drow("titlekey1"), drow.Item("fname"))
            Dim Strdf As String = drow("definedf")
            IsDisplayQR = drow("IsDisplayQR")
            Dim ddl_ExTbName As String = drow("ExTbName")
            Dim CodeDf As String = drow("codedf")
            Dim txt_sql As String = drow("sqlstr")
            Dim ddl_dtv As String = drow("datatextd")
            Dim ddl_dvv As String = drow("datavalued")
            Dim ddl_cdty As String = drow("ddlconditions")
            Dim ddl_dtf As String = drow("datatextl")
            Dim JoinConditions As String = drow("JoinConditions")
            Dim CodeQR As String = drow("CodeQR")
            Dim IsQuery As String = drow("IsQuery")
            Dim displayType As String = drow("DisplayType")
            IsBlankV = drow("isblankD")
            AllownULL = drow("allownull")
            ' An empty or "none" group type falls back to sum. The result is spliced into the SQL
            ' as the aggregate function name, as in sum(T.amt).
            grouptype = IIf(String.IsNullOrEmpty(drow.Item("grouptype")) Or (drow.Item("grouptype") = "none"), "sum", drow.Item("grouptype"))
            ' Date, month and string fields that are not query fields are counted instead of
            ' summed, so a date field with IsQuery "0" yields count(T.f).
            If (fieldtype = "date" Or fieldtype = "month" Or fieldtype = "string") And IsQuery = "0" Then grouptype = "count"
            ' An empty allownull setting is treated as "1", so controls default to accepting blank
            ' input.
            If AllownULL = "" Then AllownULL = "1"
            ' autopb "0" turns off automatic postback on the field's controls; any other value
            ' leaves it on.
            If drow("autopb") = "0" Then
                noAutoPostBack = True
            Else
                noAutoPostBack = False
            End If

            'Getting the values in the textbox ...
            If PostBack = True Then
                VALUE = Params(_fid)
                enVALUE = Params("end" + _fid)
            Else
                VALUE = HttpContext.Current.Request.QueryString(_fid)
                enVALUE = HttpContext.Current.Request.QueryString("end" + _fid)
            End If
            ' Defaults apply only to query fields whose value is absent altogether. A posted empty
            ' string is not Nothing, so a box the user cleared stays empty and does not get its
            ' default back.
            If IsQuery = "1" And VALUE Is Nothing Then
                ' CodeDf chooses the default: 01 takes a user profile item keyed by definedf or
                ' else by the field id; 02 and the fallback take the posted form value; 03, 04 and
                ' 05 take the current day, month and year; 06 takes empty; dc takes the constant
                ' in definedf; ds takes the result of the SQL in definedf. In every case the range
                ' end gets the same value as the start.
                Select Case CodeDf
                    Case "01"
                        If Strdf <> "" Then
                            VALUE = UserProfile.Items(Strdf)
                        Else
                            VALUE = UserProfile.Items(_fid)
                        End If
                        enVALUE = VALUE
                    Case "02"                       'session传值
                        VALUE = Params(_fid)
                        enVALUE = VALUE
                    Case "03"
                        VALUE = iDateFunctions.Today()
                        enVALUE = VALUE
                    Case "04"
                        VALUE = iDateFunctions.thisMonth()
                        enVALUE = VALUE
                    Case "05"
                        VALUE = iDateFunctions.thisYear() '年份时间查询
                        enVALUE = VALUE
                    Case "06"
                        VALUE = ""
                        enVALUE = ""
                    Case "dc"   '自定义常量
                        VALUE = Strdf
                        enVALUE = VALUE
                    Case "ds"   '自定义SQL
                        ' The SQL held in definedf is evaluated through GetSqlResult with the
                        ' posted form values available for substitution.
                        VALUE = GetSqlResult(Strdf, Params)
                        enVALUE = VALUE
                    Case Else
                        'textbox 的值
                        VALUE = Params(_fid)
                        enVALUE = VALUE
                End Select
            End If
            ' From here on VALUE and enVALUE are never Nothing, so the comparisons below can test
            ' against an empty string.
            If VALUE Is Nothing Then
                VALUE = ""
            End If
            If enVALUE Is Nothing Then
                enVALUE = ""
            End If


            ' Filter conditions are built only on postback. Each ends with " and ", which is
            ' trimmed once after the loop.
            If PostBack = True Then
                ' CodeQR 01 is an equality test and 02 a range. Date, month and string values are
                ' quoted with single quotes doubled, so an embedded quote stays part of the
                ' literal. Other types are inserted unquoted and only when IsNumeric accepts them,
                ' so a non-numeric entry adds no condition.
                Select Case CodeQR
                    Case "01"
                        If fieldtype = "date" Or fieldtype = "month" Or fieldtype = "string" Then
                            If VALUE <> "" Then
                                RC = RC + MainTable + "." + _fid + " = '" + VALUE.Replace("'", "''") + "' and "
                            End If
                        Else
                            If VALUE <> "" And IsNumeric(VALUE) Then
                                RC = RC + MainTable + "." + _fid + " = " + VALUE + " and "
                            End If
                        End If
                    ' With only a start value the range uses >=, with only an end value <=, and
                    ' with both a between. For numeric field amt of table T with 10 and 50, this
                    ' adds "T.amt between  10 and 50 and ".
                    Case "02"
                        If fieldtype = "date" Or fieldtype = "month" Or fieldtype = "string" Then
                            If VALUE <> "" And enVALUE = "" Then
                                RC = RC + MainTable + "." + _fid + " >= '" + VALUE.Replace("'", "''") + "' and "
                            ElseIf VALUE = "" And enVALUE <> "" Then
                                RC = RC + MainTable + "." + _fid + " <= '" + enVALUE.Replace("'", "''") + "' and "
                            ElseIf VALUE <> "" And enVALUE <> "" Then
                                RC = RC + MainTable + "." + _fid + " between  '" + VALUE.Replace("'", "''") + "' and '" + enVALUE.Replace("'", "''") + "' and "
                            End If
                        Else
                            If VALUE <> "" And IsNumeric(VALUE) And enVALUE = "" Then
                                RC = RC + MainTable + "." + _fid + " >= " + VALUE + " and "
                            ElseIf VALUE = "" And enVALUE <> "" And IsNumeric(enVALUE) Then
                                RC = RC + MainTable + "." + _fid + " <= " + enVALUE + " and "
                            ElseIf VALUE <> "" And enVALUE <> "" And IsNumeric(VALUE) And IsNumeric(enVALUE) Then
                                RC = RC + MainTable + "." + _fid + " between  " + VALUE + " and " + enVALUE + " and "
                            End If
                        End If
                End Select


                ' The field id is compared with the posted fieldV and fieldH choices. The first
                ' matching Case wins, so a field chosen for both roles acts only as V.
                Select Case _fid
                    Case Params("fieldV")
                        UIParams.Item("VField") = _fid
                        ' The V expression is prepended and the H expression appended, so DN
                        ' always starts with "select ... as V" whatever the porder of these
                        ' fields. Aggregate columns are appended in the order their fields are
                        ' reached.
                        DN = " select isnull(cast(" + MainTable + "." + _fid + "  as varchar), '') as  V " + DN
                        ' When the field names a lookup table and a display column, the outer
                        ' query joins that table. FullV then shows the raw value followed by the
                        ' looked-up text in parentheses after a line break; otherwise FullV is
                        ' just V.
                        If Not ddl_ExTbName = "" And Not ddl_dtf = "" Then
                            CL &= "," + ddl_ExTbName
                            SUF = " select isnull(datatable1.V,' ') as V , isnull(datatable1.V,'') +'<br />('+isnull(" + ddl_ExTbName + "." + ddl_dtf + ",' ')+')' as  FullV " + SUF
                            ' The first line of JoinConditions, after GetRealSql substitution,
                            ' becomes the left side of an equality with datatable1.V. Each later
                            ' non-blank line is appended as substituted, and a space follows each
                            ' later line.
                            Dim sr As New System.IO.StringReader(JoinConditions)
                            Dim strWhere As String = sr.ReadLine
                            strWhere = iFunctions.GetRealSql(strWhere, Params)
                            RN = RN + strWhere + "= datatable1.V "
                            strWhere = sr.ReadLine
                            Do While strWhere IsNot Nothing
                                If Not strWhere = "" Then RN &= iFunctions.GetRealSql(strWhere, Params)
                                strWhere = sr.ReadLine()
                                RN = RN + " "
                            Loop
                        Else
                            SUF = " select isnull(datatable1.V,' ') as V , isnull(datatable1.V,' ') as  FullV " + SUF
                        End If
                        GroupV = MainTable + "." + _fid
                    ' Mirrors the V branch for the horizontal field, building RNH instead of RN
                    ' and FullH instead of FullV.
                    Case Params("fieldH")
                        UIParams("HField") = _fid
                        ' Appended after whatever DN already holds, so H may sit before or after
                        ' aggregate columns depending on porder.
                        DN = DN + ",isnull(cast(" + MainTable + "." + _fid + " as varchar),'') as H"
                        If Not ddl_ExTbName = "" And Not ddl_dtf = "" Then
                            CL &= "," + ddl_ExTbName
                            SUF = SUF + " ,isnull(datatable1.H,' ') as H," + _
                            "isnull(datatable1.H,' ') +'<br />('+isnull(" + ddl_ExTbName + "." + ddl_dtf + ",' ')+')' as  FullH "
                            Dim sr As New System.IO.StringReader(JoinConditions)
                            Dim strWhere As String = sr.ReadLine
                            strWhere = iFunctions.GetRealSql(strWhere, Params)
                            RNH = RNH + strWhere + "=datatable1.H "
                            strWhere = sr.ReadLine
                            Do While strWhere IsNot Nothing
                                If Not strWhere = "" Then RNH &= iFunctions.GetRealSql(strWhere, Params)
                                strWhere = sr.ReadLine()
                                RNH = RNH + " "
                            Loop
                        Else
                            SUF += ",isnull(datatable1.H,'') as H ,isnull(datatable1.H,'') as FullH"
                        End If
                        ' The outer select list gets the aggregate columns D0 to D(sclv-1) here,
                        ' after H and FullH. With two sum fields it gains ",datatable1.D0
                        ' ,datatable1.D1".
                        For k = 0 To sclv - 1
                            SUF = SUF & " ,datatable1.D" & k.ToString
                        Next
                        ' GroupH and GroupV hold the raw column expressions used in the group-by
                        ' clause.
                        GroupH = MainTable + "." + _fid
                    Case Else
                        IsNumber_Not = False
                        ' When a match is found, Exit For leaves k at that field's position in
                        ' ssfList, and that k names the column below. With ssfList {qty, amt},
                        ' field amt gets k = 1 and becomes D1 whatever its porder, which keeps D
                        ' indexes aligned with SumField.
                        For k = 0 To sclv - 1
                            If ssfList(k) = _fid Then
                                IsNumber_Not = True
                                Exit For
                            End If
                        Next
                        ' Only non-query fields listed as sum fields become aggregates, wrapped in
                        ' isnull(...,0); int fields are also cast back to int. Any other field is
                        ' recorded under OtherConditions, where repeated Add calls collect the ids
                        ' as a comma-separated list.
                        If IsQuery = "0" And IsNumber_Not = True Then
                            If fieldtype = "int" Then
                                DN = DN & ", cast(isnull(" + grouptype +
                                    "(" & MainTable & "." & _fid & ")" & ",0) as int) as D" & k.ToString
                            Else
                                DN = DN & ",isnull(" + grouptype + "(" & MainTable & "." & _fid & ")" & ",0) as D" _
                                    & k.ToString
                            End If
                            sumnum += 1
                        Else
                            UIParams.Add("OtherConditions", _fid)
                        End If
                End Select
                ' Rewritten on each pass, so the final group-by uses GroupH and GroupV as they
                ' stand after the last field.
                SQ = " group by " + GroupH + "," + GroupV

                ' Query fields pass their title, type, comparison code and both values back keyed
                ' by field id, so GenerateReportTable can print the applied conditions.
                If IsQuery = "1" Then
                    UIParams.Item(_fid + "_Title") = FieldName
                    UIParams.Item(_fid + "_FieldType") = fieldtype
                    UIParams.Item(_fid + "_CodeQR") = CodeQR
                    UIParams.Item(_fid + "_Value") = VALUE
                    UIParams.Item(_fid + "_endValue") = enVALUE
                    ii += 1
                End If
            End If


            ' Only fields that are both displayed and used as query conditions get controls. Each
            ' field takes a label cell and an input cell, two fields per row.
            If IsDisplayQR = "1" And IsQuery = "1" Then
                '每行两列
                If (num Mod 2 = 0) Then
                    ' A new row starts on the first field of each pair, and BR marks it as not yet
                    ' added to FormTable.
                    TR = New TableRow()
                    BR = True
                End If

                ' Codeft selects the control kind: 01 gives text, date or numeric boxes by field
                ' type, 02 a checkbox, 03 a drop-down list, 12 a drop-down input that queries a
                ' handler page, and 15 a date picker. For 01, 12 and 15, a CodeQR of 02 renders a
                ' start control and an end control separated by a tilde.
                Select Case Codeft
                    Case "01"   '一般框
                        If CodeQR = "01" Then
                            Dim QRTC1 As New TableCell()
                            Dim QRLiteral1 As New Literal()
                            QRLiteral1.Text = FieldName + ":"
                            QRTC1.Controls.Add(QRLiteral1)
                            TR.Cells.Add(QRTC1)
                            ' A blue label marks a field that does not accept blank input.
                            If AllownULL = "0" Then QRTC1.ForeColor = Drawing.Color.Blue
                            Dim QRTC2 As New TableCell()
                            Select Case fieldtype
                                Case "date", "month"
                                    ' The control ID equals the field id, which is the name its
                                    ' value is read back under from the posted form on the next
                                    ' request.
                                    Dim datebox1 As New iTextBoxDate
                                    datebox1.ID = _fid
                                    If noAutoPostBack = False Then
                                        datebox1.AutoPostBack = True
                                    End If
                                    Dim maxStr As String
                                    ' Month boxes allow seven characters and date boxes ten, the
                                    ' same lengths as the corresponding maxStr patterns.
                                    If fieldtype = "month" Then
                                        datebox1.iItemType = iDateType.ItemIsMonth
                                        maxStr = "9999/01"
                                        datebox1.MaxLength = 7
                                    Else
                                        datebox1.iItemType = iDateType.ItemIsDate
                                        maxStr = "9999/01/01"
                                        datebox1.MaxLength = 10
                                    End If
                                    ' __EVENTTARGET names the control that caused the postback.
                                    ' The change handler is attached only to that control, so
                                    ' HandlePostBack runs for the field the user just changed and
                                    ' for no other.
                                    If Params("__EVENTTARGET") = _fid Then
                                        datebox1.iValue = maxStr
                                        AddHandler datebox1.TextChanged, AddressOf Me.HandlePostBack
                                    End If
                                    If AllownULL = "0" Then
                                        datebox1.AllowNull = False
                                    Else
                                        datebox1.AllowNull = True
                                    End If
                                    datebox1.Title = FieldName
                                    datebox1.iValue = VALUE
                                    datebox1.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    QRTC2.Controls.Add(datebox1)
                                    TR.Cells.Add(QRTC2)
                                ' All numeric-like types share one box kind, whose NumericType is
                                ' then chosen from the field type.
                                Case "numeric", "money", "int", "idy"
                                    Dim Numeric As New iTextBoxNumeric
                                    'exist the back-data event
                                    If noAutoPostBack = False Then
                                        Numeric.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = _fid Then
                                        Numeric.iValue = "-9923453"
                                        AddHandler Numeric.TextChanged, AddressOf Me.HandlePostBack
                                    End If
                                    Select Case fieldtype
                                        Case "numeric"
                                            Numeric.NumericType = iItemType.ItemIsNumeric
                                        Case "money"
                                            Numeric.NumericType = iItemType.ItemIsMoney
                                        Case "intmoney"
                                            Numeric.NumericType = iItemType.ItemIsIntegerMoney
                                        Case "int", "idy"
                                            Numeric.NumericType = iItemType.ItemIsInt
                                    End Select
                                    If AllownULL = "0" Then
                                        Numeric.AllowNull = False
                                    Else
                                        Numeric.AllowNull = True
                                    End If
                                    Numeric.Title = FieldName
                                    Numeric.ID = _fid
                                    Numeric.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    Numeric.iValue = VALUE
                                    QRTC2.Controls.Add(Numeric)
                                    TR.Cells.Add(QRTC2)
                                Case "string"
                                    Dim strBox As New iTextBox()
                                    strBox.ID = _fid
                                    If noAutoPostBack = False Then
                                        strBox.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = _fid Then
                                        AddHandler strBox.TextChanged, AddressOf Me.HandlePostBack
                                    End If
                                    If AllownULL = "0" Then
                                        strBox.AllowNull = False
                                    Else
                                        strBox.AllowNull = True
                                    End If
                                    strBox.Title = FieldName
                                    strBox.iValue = VALUE
                                    strBox.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    QRTC2.Controls.Add(strBox)
                                    TR.Cells.Add(QRTC2)
                            End Select

                        ElseIf CodeQR = "02" Then
                            Dim QRTC1 As New TableCell()
                            Dim QRLiteral1 As New Literal()
                            ' The label is prefixed with the localized between text to mark the
                            ' field as a range.
                            QRLiteral1.Text = GetString("Titile_Between") + FieldName + ":"
                            If AllownULL = "0" Then QRTC1.ForeColor = Drawing.Color.Blue
                            If fieldtype = "date" Then
                                QRTC1.ID = _fid + "_tc_title"
                                ' For range date and month fields, the label cell gets a fixed ID
                                ' and a startup script links it with the start box (the field id)
                                ' and the end box ("end" plus the field id). The key "x_" plus the
                                ' field id lets the page register the script once per field.
                                FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), "x_" + _fid, "iDateBehavior(""" + _fid + "_tc_title"",""" + _fid + """,""end" + _fid + """).initial();" & vbCrLf, True)
                            ElseIf fieldtype = "month" Then
                                QRTC1.ID = _fid + "_tc_title"
                                FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), "x_" + _fid, "iMonthBehavior(""" + _fid + "_tc_title"",""" + _fid + """,""end" + _fid + """).initial();" & vbCrLf, True)
                            End If

                            QRTC1.Controls.Add(QRLiteral1)
                            TR.Cells.Add(QRTC1)


                            Dim QRTC2 As New TableCell()
                            Select Case fieldtype
                                Case "date", "month"
                                    Dim datebox1 As New iTextBoxDate
                                    datebox1.ID = _fid
                                    If noAutoPostBack = False Then
                                        datebox1.AutoPostBack = True
                                    End If
                                    Dim maxStr As String
                                    If fieldtype = "month" Then
                                        datebox1.iItemType = iDateType.ItemIsMonth
                                        maxStr = "9999/01"
                                        datebox1.MaxLength = 7
                                    Else
                                        datebox1.iItemType = iDateType.ItemIsDate
                                        maxStr = "9999/01/01"
                                        datebox1.MaxLength = 10
                                    End If
                                    If Params("__EVENTTARGET") = _fid Then
                                        datebox1.iValue = maxStr
                                        AddHandler datebox1.TextChanged, AddressOf Me.HandlePostBack
                                    End If
                                    If AllownULL = "0" Then
                                        datebox1.AllowNull = False
                                    Else
                                        datebox1.AllowNull = True
                                    End If
                                    datebox1.Title = FieldName
                                    datebox1.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    datebox1.iValue = VALUE
                                    QRTC2.Controls.Add(datebox1)
                                    TR.Cells.Add(QRTC2)
                                Case "numeric", "money", "int", "idy"
                                    Dim Numeric As New iTextBoxNumeric
                                    'exist the back-data event
                                    If noAutoPostBack = False Then
                                        Numeric.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = _fid Then
                                        AddHandler Numeric.TextChanged, AddressOf Me.HandlePostBack
                                    End If

                                    Select Case fieldtype
                                        Case "numeric"
                                            Numeric.NumericType = iItemType.ItemIsNumeric
                                        Case "money"
                                            Numeric.NumericType = iItemType.ItemIsMoney
                                        Case "intmoney"
                                            Numeric.NumericType = iItemType.ItemIsIntegerMoney
                                        Case "int", "idy"
                                            Numeric.NumericType = iItemType.ItemIsInt
                                    End Select
                                    If AllownULL = "0" Then
                                        Numeric.AllowNull = False
                                    Else
                                        Numeric.AllowNull = True
                                    End If
                                    Numeric.Title = FieldName
                                    Numeric.ID = _fid

                                    Numeric.iValue = VALUE

                                    Numeric.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    QRTC2.Controls.Add(Numeric)
                                    TR.Cells.Add(QRTC2)
                                Case "string"
                                    Dim Str As New iTextBox()
                                    Str.ID = _fid
                                    If noAutoPostBack = False Then
                                        Str.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = _fid Then
                                        AddHandler Str.TextChanged, AddressOf Me.HandlePostBack
                                    End If
                                    If AllownULL = "0" Then
                                        Str.AllowNull = False
                                    Else
                                        Str.AllowNull = True
                                    End If
                                    Str.Title = FieldName
                                    Str.iValue = VALUE
                                    Str.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    QRTC2.Controls.Add(Str)
                                    TR.Cells.Add(QRTC2)
                            End Select

                            Dim QRLiteral2 As New Literal()
                            ' The tilde and the end control go into the same cell as the start
                            ' control, so both bounds sit side by side after one label.
                            QRLiteral2.Text = "~"
                            QRTC2.Controls.Add(QRLiteral2)
                            Select Case fieldtype
                                Case "date", "month"
                                    Dim datebox2 As New iTextBoxDate
                                    ' The end control's ID is "end" plus the field id, the name
                                    ' read back as enVALUE on the next postback.
                                    datebox2.ID = "end" + _fid
                                    If noAutoPostBack = False Then
                                        datebox2.AutoPostBack = True
                                    End If
                                    Dim maxStr As String
                                    If fieldtype = "month" Then
                                        datebox2.iItemType = iDateType.ItemIsMonth
                                        maxStr = "9999/01"
                                        datebox2.MaxLength = 7
                                    Else
                                        datebox2.iItemType = iDateType.ItemIsDate
                                        maxStr = "9999/01/01"
                                        datebox2.MaxLength = 10
                                    End If
                                    If Params("__EVENTTARGET") = datebox2.ID Then
                                        datebox2.iValue = maxStr
                                        AddHandler datebox2.TextChanged, AddressOf Me.HandlePostBack
                                    End If
                                    If AllownULL = "0" Then
                                        datebox2.AllowNull = False
                                    Else
                                        datebox2.AllowNull = True
                                    End If

                                    datebox2.Title = FieldName
                                    datebox2.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    datebox2.iValue = enVALUE
                                    QRTC2.Controls.Add(datebox2)
                                    TR.Cells.Add(QRTC2)
                                Case "numeric", "money", "int", "idy"
                                    Dim Numeric As New iTextBoxNumeric
                                    Select Case fieldtype
                                        Case "numeric"
                                            Numeric.NumericType = iItemType.ItemIsNumeric
                                        Case "money"
                                            Numeric.NumericType = iItemType.ItemIsMoney
                                        Case "intmoney"
                                            Numeric.NumericType = iItemType.ItemIsIntegerMoney
                                        Case "int", "idy"
                                            Numeric.NumericType = iItemType.ItemIsInt
                                    End Select
                                    Numeric.ID = "end" + _fid
                                    'exist the back-data event
                                    If noAutoPostBack = False Then
                                        Numeric.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = Numeric.ID Then
                                        AddHandler Numeric.TextChanged, AddressOf Me.HandlePostBack
                                    End If

                                    If AllownULL = "0" Then
                                        Numeric.AllowNull = False
                                    Else
                                        Numeric.AllowNull = True
                                    End If
                                    Numeric.Title = FieldName
                                    Numeric.iValue = enVALUE
                                    Numeric.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    QRTC2.Controls.Add(Numeric)
                                    TR.Cells.Add(QRTC2)
                                Case "string"
                                    Dim Str As New iTextBox()
                                    Str.ID = "end" + _fid
                                    If noAutoPostBack = False Then
                                        Str.AutoPostBack = True
                                    End If
                                    If Params("__EVENTTARGET") = Str.ID Then
                                        AddHandler Str.TextChanged, AddressOf Me.HandlePostBack
                                    End If
                                    If AllownULL = "0" Then
                                        Str.AllowNull = False
                                    Else
                                        Str.AllowNull = True
                                    End If
                                    Str.Title = FieldName
                                    Str.iValue = enVALUE
                                    Str.Width = System.Web.UI.WebControls.Unit.Pixel(100)
                                    QRTC2.Controls.Add(Str)
                                    TR.Cells.Add(QRTC2)
                            End Select
                        End If
                    Case "02"
                        Dim QRTC1 As New TableCell()
                        Dim QRLiteral1 As New Literal()
                        QRLiteral1.Text = FieldName + ":"
                        If AllownULL = "0" Then QRTC1.ForeColor = Drawing.Color.Blue
                        QRTC1.Controls.Add(QRLiteral1)
                        TR.Cells.Add(QRTC1)
                        Dim QRTC2 As New TableCell()
                        ' The checkbox never posts back by itself. DisplayType, compared in upper
                        ' case, picks which pair of values it stands for, with l0 as the fallback.
                        Dim _checkBox As New iCheckBox()
                        _checkBox.ID = _fid
                        _checkBox.AutoPostBack = False
                        Select Case displayType.ToUpper
                            Case "YN"
                                _checkBox.ValueType = iValueType.YN
                            Case "YESNO"
                                _checkBox.ValueType = iValueType.YesNo
                            Case "ONOFF"
                                _checkBox.ValueType = iValueType.OnOff
                            Case "OPENCLOSE"
                                _checkBox.ValueType = iValueType.OpenClose
                            Case "TF"
                                _checkBox.ValueType = iValueType.TrueFalse
                            Case Else
                                _checkBox.ValueType = iValueType.l0
                        End Select
                        _checkBox.iValue = VALUE

                        QRTC2.Controls.Add(_checkBox)
                        TR.Cells.Add(QRTC2)

                    Case "03"   '下拉列表
                        Dim QRTC1 As New TableCell()
                        Dim QRLiteral1 As New Literal()
                        QRLiteral1.Text = FieldName + ":"
                        If AllownULL = "0" Then QRTC1.ForeColor = Drawing.Color.Blue
                        QRTC1.Controls.Add(QRLiteral1)
                        TR.Cells.Add(QRTC1)

                        Dim QRTC2 As New TableCell()
                        ' The list is bound from the ddlconditions SQL after GetRealSQL
                        ' substitution with NewLoad, FormTable and the posted values; datatextd
                        ' and datavalued name its text and value columns.
                        Dim ddl_QR As New iDropDownList()
                        ddl_QR.ID = _fid
                        If noAutoPostBack = False Then
                            ddl_QR.AutoPostBack = True
                        End If
                        If AllownULL = "0" Then
                            ddl_QR.AllowNull = False
                        Else
                            ddl_QR.AllowNull = True
                        End If
                        ddl_QR.Title = FieldName
                        If Params("__EVENTTARGET") = ddl_QR.ID Then
                            AddHandler ddl_QR.SelectedIndexChanged, AddressOf Me.HandlePostBack
                        End If
                        ddl_QR.DataTextField = ddl_dtv
                        ddl_QR.DataValueField = ddl_dvv
                        ddl_QR.DataBind(GetRealSQL(ddl_cdty, NewLoad, FormTable, Params), IsBlankV = "1")

                        ' Any exception raised while assigning the stored value is swallowed, so a
                        ' failure to select it does not stop the form from rendering.
                        Try
                            ddl_QR.iValue = VALUE
                        Catch ex As Exception

                        End Try
                        QRTC2.Controls.Add(ddl_QR)
                        TR.Cells.Add(QRTC2)

                    Case "12"   '模态框
                        If CodeQR = "01" Then

                            Dim QRTC1 As New TableCell()
                            Dim QRLiteral1 As New Literal()
                            QRLiteral1.Text = FieldName + ":"
                            If AllownULL = "0" Then QRTC1.ForeColor = Drawing.Color.Blue
                            QRTC1.Controls.Add(QRLiteral1)
                            TR.Cells.Add(QRTC1)
                            Dim QRTC2 As New TableCell()
                            ' The drop-down input looks values up through QueryHandle.aspx. Its
                            ' FieldID carries the field id followed by one query-string pair for
                            ' each field named in changeby.
                            Dim ddi As New iDropDownInput

                            ddi.ID = _fid
                            If noAutoPostBack = False Then
                                ddi.AutoPostBack = True
                            End If
                            If AllownULL = "0" Then
                                ddi.AllowNull = False
                            Else
                                ddi.AllowNull = True
                            End If
                            ddi.Title = FieldName
                            ddi.Width = System.Web.UI.WebControls.Unit.Pixel(185)

                            If Params("__EVENTTARGET") = ddi.ID Then
                                AddHandler ddi.OnSelectedChange, AddressOf Me.HandlePostBack
                            End If
                            ddi.DataTextField = ddl_dtv
                            ddi.DataValueField = ddl_dvv
                            ' DisplayType is upper-cased before comparison, so the match ignores
                            ' case; anything unrecognized shows only the text.
                            Select Case displayType.ToUpper
                                Case "TEXTANDVALUE"
                                    ddi.DisplayType = iDisplayType.TextAndValue
                                Case "ONLYVALUE"
                                    ddi.DisplayType = iDisplayType.OnlyValue
                                Case Else
                                    ddi.DisplayType = iDisplayType.onlyText
                            End Select
                            ddi.Gid = Gid
                            ddi.DataValueField = ddl_dvv
                            ddi.DataTextField = ddl_dtv
                            ddi.URL = "../common/QueryHandle.aspx"
                            Dim changeby As String = drow("changeby")
                            Dim _str As String = _fid
                            ' For field dept with changeby "org,,area", FieldID becomes
                            ' dept&org=<value>&area=<value>, with each value taken from
                            ' GetValueFromTable and URL-encoded; empty entries from doubled commas
                            ' are skipped.
                            For Each s As String In changeby.Split(CType(",", Char))
                                If s <> "" Then
                                    _str &= "&" & s & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(s))
                                End If
                            Next
                            ddi.FieldID = _str
                            ddi.iValue = VALUE
                            ' The visible text is looked up separately from the stored value
                            ' through getControlText, so the box shows the display text that
                            ' belongs to VALUE.
                            ddi.Text = getControlText(ddl_cdty, ddl_ExTbName, ddl_dvv, ddl_dtv, VALUE, Params, NewLoad)

                            QRTC2.Controls.Add(ddi)
                            TR.Cells.Add(QRTC2)
                        ElseIf CodeQR = "02" Then


                            Dim QRTC1 As New TableCell()
                            Dim QRLiteral1 As New Literal()
                            QRLiteral1.Text = GetString("Titile_Between") + FieldName + ":"
                            If AllownULL = "0" Then QRTC1.ForeColor = Drawing.Color.Blue
                            QRTC1.Controls.Add(QRLiteral1)
                            TR.Cells.Add(QRTC1)
                            Dim QRTC2 As New TableCell()
                            ' A borderless nested table holds start input, tilde and end input in
                            ' three cells of one row, keeping them together inside the outer cell.
                            Dim subTable As New Table()
                            subTable.BorderWidth = Unit.Pixel(0)
                            subTable.CellPadding = 0
                            subTable.CellSpacing = 0
                            Dim subRow As New TableRow
                            Dim subCell As New TableCell

                            Dim ddi As New iDropDownInput

                            ddi.ID = _fid
                            If noAutoPostBack = False Then
                                ddi.AutoPostBack = True
                            End If
                            If AllownULL = "0" Then
                                ddi.AllowNull = False
                            Else
                                ddi.AllowNull = True
                            End If
                            ddi.Title = FieldName
                            If Params("__EVENTTARGET") = ddi.ID Then
                                AddHandler ddi.OnSelectedChange, AddressOf Me.HandlePostBack
                            End If
                            ddi.DataTextField = ddl_dtv
                            ddi.DataValueField = ddl_dvv
                            Select Case displayType.ToUpper
                                Case "TEXTANDVALUE"
                                    ddi.DisplayType = iDisplayType.TextAndValue
                                Case "ONLYVALUE"
                                    ddi.DisplayType = iDisplayType.OnlyValue
                                Case Else
                                    ddi.DisplayType = iDisplayType.onlyText
                            End Select
                            ddi.Gid = Gid
                            ddi.DataValueField = ddl_dvv
                            ddi.DataTextField = ddl_dtv
                            ddi.URL = "../common/QueryHandle.aspx"
                            Dim changeby As String = drow("changeby")
                            Dim _str As String = _fid
                            For Each s As String In changeby.Split(CType(",", Char))
                                If s <> "" Then
                                    _str &= "&" & s & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(s))
                                End If
                            Next
                            ddi.FieldID = _str
                            ddi.iValue = VALUE
                            ddi.Text = getControlText(ddl_cdty, ddl_ExTbName, ddl_dvv, ddl_dtv, VALUE, Params, NewLoad)
                            subCell.Controls.Add(ddi)
                            subRow.Cells.Add(subCell)


                            subCell = New TableCell
                            Dim tildeLiteral As New Literal
                            tildeLiteral.Text = "~"
                            subCell.Controls.Add(tildeLiteral)
                            subRow.Cells.Add(subCell)

                            subCell = New TableCell
                            ' The end input repeats the start input's setup, but with ID "end"
                            ' plus the field id and with enVALUE for both value and text.
                            ddi = New iDropDownInput
                            ddi.ID = "end" & _fid

                            If AllownULL = "0" Then
                                ddi.AllowNull = False
                            Else
                                ddi.AllowNull = True
                            End If
                            ddi.Title = FieldName
                            If noAutoPostBack = False Then
                                ddi.AutoPostBack = True
                            End If
                            If Params("__EVENTTARGET") = ddi.ID Then
                                AddHandler ddi.OnSelectedChange, AddressOf Me.HandlePostBack
                            End If
                            ddi.DataTextField = ddl_dtv
                            ddi.DataValueField = ddl_dvv
                            Select Case displayType.ToUpper
                                Case "TEXTANDVALUE"
                                    ddi.DisplayType = iDisplayType.TextAndValue
                                Case "ONLYVALUE"
                                    ddi.DisplayType = iDisplayType.OnlyValue
                                Case Else
                                    ddi.DisplayType = iDisplayType.onlyText
                            End Select
                            ddi.Gid = Gid
                            ddi.DataValueField = ddl_dvv
                            ddi.DataTextField = ddl_dtv

                            ddi.URL = "../common/QueryHandle.aspx"
                            changeby = drow("changeby")
                            _str = _fid
                            For Each s As String In changeby.Split(CType(",", Char))
                                If s <> "" Then
                                    _str &= "&" & s & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(s))
                                End If
                            Next
                            ddi.FieldID = _str
                            ddi.iValue = enVALUE
                            ddi.Text = getControlText(ddl_cdty, ddl_ExTbName, ddl_dvv, ddl_dtv, enVALUE, Params, NewLoad)

                            subCell.Controls.Add(ddi)
                            subRow.Cells.Add(subCell)

                            subTable.Rows.Add(subRow)
                            QRTC2.Controls.Add(subTable)
                            TR.Cells.Add(QRTC2)
                        End If
                    Case "15"   '日期选择框
                        If CodeQR = "01" Then

                            Dim QRTC1 As New TableCell()
                            Dim QRLiteral1 As New Literal()
                            QRLiteral1.Text = FieldName + ":"
                            If AllownULL = "0" Then QRTC1.ForeColor = Drawing.Color.Blue
                            QRTC1.Controls.Add(QRLiteral1)
                            TR.Cells.Add(QRTC1)
                            Dim QRTC2 As New TableCell()

                            ' Date pickers never post back automatically and get no change
                            ' handler.
                            Dim sd As New iSelectDate

                            sd.ID = _fid
                            If AllownULL = "0" Then
                                sd.AllowNull = False
                            Else
                                sd.AllowNull = True
                            End If

                            sd.Title = FieldName
                            sd.Width = Unit.Pixel(100)

                            sd.AutoPostBack = False


                            sd.iValue = VALUE
                            QRTC2.Controls.Add(sd)

                            TR.Cells.Add(QRTC2)
                        ElseIf CodeQR = "02" Then


                            Dim QRTC1 As New TableCell()
                            Dim QRLiteral1 As New Literal()
                            QRLiteral1.Text = GetString("Titile_Between") + FieldName + ":"
                            If AllownULL = "0" Then QRTC1.ForeColor = Drawing.Color.Blue
                            QRTC1.ID = _fid + "_tc_title"
                            ' Range date pickers use the same label-cell ID and startup script as
                            ' range date boxes.
                            FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), "x_" + _fid, "iDateBehavior(""" + _fid + "_tc_title"",""" + _fid + """,""end" + _fid + """).initial();" & vbCrLf, True)
                            QRTC1.Controls.Add(QRLiteral1)
                            TR.Cells.Add(QRTC1)
                            Dim QRTC2 As New TableCell()

                            Dim subTable As New Table
                            subTable.BorderWidth = Unit.Pixel(0)
                            subTable.CellPadding = 0
                            subTable.CellSpacing = 0
                            Dim subRow As New TableRow


                            Dim subCell As New TableCell

                            ' Wrapping is turned off so the two pickers and the tilde stay on one
                            ' line.
                            QRTC2.Wrap = False

                            Dim sd As New iSelectDate

                            sd.ID = _fid
                            If AllownULL = "0" Then
                                sd.AllowNull = False
                            Else
                                sd.AllowNull = True
                            End If

                            sd.Title = FieldName
                            sd.Width = Unit.Pixel(100)
                            sd.iValue = VALUE
                            subCell.Controls.Add(sd)

                            subRow.Cells.Add(subCell)

                            subCell = New TableCell

                            Dim tildeLiteral As New Literal
                            tildeLiteral.Text = "~"
                            subCell.Controls.Add(tildeLiteral)
                            subRow.Cells.Add(subCell)
                            subCell = New TableCell

                            sd = New iSelectDate
                            sd.ID = "end" & _fid

                            If AllownULL = "0" Then
                                sd.AllowNull = False
                            Else
                                sd.AllowNull = True
                            End If

                            sd.Title = FieldName
                            sd.Width = Unit.Pixel(100)
                            sd.iValue = enVALUE
                            subCell.Controls.Add(sd)

                            subRow.Cells.Add(subCell)

                            subTable.Rows.Add(subRow)


                            QRTC2.Controls.Add(subTable)

                            TR.Cells.Add(QRTC2)
                        End If
                End Select
                ' After the second field of a pair the row is complete and is added; BR is cleared
                ' so the row is not added a second time after the loop.
                If num Mod 2 = 1 Then
                    FormTable.Rows.Add(TR)
                    BR = False
                End If
                num += 1
            End If
        Next

        dr = Nothing
        drow = Nothing
        ' A leftover half row holds only a label and an input, and the input cell spans three
        ' columns to fill the space of the missing pair. With three displayed fields, the third
        ' opens a row the loop never closes, so that row is added here.
        If BR = True Then
            If TR.Cells.Count > 1 Then TR.Cells(1).ColumnSpan = 3
            FormTable.Rows.Add(TR)
        End If

        ' A final row holds the report title box. On first load it is filled with the program's
        ' localized title, and the posted title goes back as TitleName.
        TR = New TableRow()
        Dim tc3 As New TableCell
        Dim Literal2 As New Literal
        Literal2.Text = GetString("Sta_Title") & ":"
        tc3.Controls.Add(Literal2)
        TR.Cells.Add(tc3)
        Dim tc4 As New TableCell
        Dim tbTitle As New iTextBox
        tbTitle.ID = "titletxtbox"
        If Not PostBack Then
            Dim drp As DataRow = iXmlProvider.SelectDataRowProgramm(Gid)
            If Not drp Is Nothing Then
                tbTitle.iValue = iMessage.GetTitle(drp("titlekey"), CType(drp("name"), String))
            Else
                tbTitle.iValue = ""
            End If
            drp = Nothing
        End If

        tbTitle.Width = System.Web.UI.WebControls.Unit.Pixel(210)
        tc4.Controls.Add(tbTitle)
        TR.Cells.Add(tc4)
        FormTable.Rows.Add(TR)

        UIParams("TitleName") = Params("titletxtbox")
        '----------------------------------------------------------------
        '生成表格的 分析函数所需要的where语句
        If RC <> "" Then
            ' Removes the trailing " and " (five characters) left by the last condition, so "T.a =
            ' 'x' and " becomes "T.a = 'x'". It then requires non-blank H and V columns, so rows
            ' with a blank group value are excluded.
            RC = " where " + Microsoft.VisualBasic.Left(RC, Len(RC) - 5)
            RC += " and RTRIM(isnull(" + MainTable + "." + UIParams("HField") + ",''))<>''"
            RC += " and RTRIM(isnull(" + MainTable + "." + UIParams("VField") + ",''))<>''"
        Else
            RC = " WHERE RTRIM(isnull(" + MainTable + "." + UIParams("HField") + ",''))<>''"
            RC += " and RTRIM(isnull(" + MainTable + "." + UIParams("VField") + ",''))<>''"
        End If
        Dim str2 As String = ""    '横向可进行汇总字段排除0 控制的where 语句添加

        ' Keeps only rows where at least one sum field is non-zero. With sum fields qty and amt
        ' this adds " and (isnull(T.qty,'0')<>0 or isnull(T.amt,'0')<>0 )".
        For Each ssfstr As String In ssfList
            If str2 <> "" Then str2 &= " or "
            str2 &= "isnull(" & MainTable & "." & ssfstr & ",'0')<>0 "
        Next
        If str2 <> "" Then RC = RC & " and (" & str2 & ")"

        If PostBack Then
            ' If the join text already contains " join ", RN and RNH are used as complete join
            ' clauses. Otherwise the lookup tables in CL follow datatable1 with commas, and the
            ' equalities become a where clause joined by and when both exist.
            Dim exConditionWhere As String = RN + " " + RNH
            If exConditionWhere.ToLower.IndexOf(" join ") > -1 Then
                exConditionWhere = RN + " " + RNH
            Else
                If Trim(RN) = "" And Trim(RNH) = "" Then
                    exConditionWhere = CL
                ElseIf Trim(RN) = "" And Trim(RNH) <> "" Then
                    exConditionWhere = CL + " where " + RNH + " "
                ElseIf Trim(RN) <> "" And Trim(RNH) = "" Then
                    exConditionWhere = CL + " where " + RN + " "
                Else
                    exConditionWhere = CL + " where " + RN + " and " + RNH + " "
                End If
            End If


            ' The inner query groups the main table by H and V and aggregates the sum fields. The
            ' outer query aliases it as datatable1, adds the lookup text, keeps rows with
            ' non-empty V and H, and sorts by V then H.
            FullSQ = SUF + " from ( " + DN + ",count(*) as icount from " + MainTable + RC + SQ + ") datatable1 " + exConditionWhere

            FullSQ &= " Where isnull(V,'')<>'' and isnull(H,'')<>'' order by V,H"
            ' TableName and SqlString complete the set of keys that GenerateReportTable reads.
            UIParams("TableName") = MainTable      ''把通过泛型传递的参数传到全局参数中
            UIParams("SqlString") = FullSQ

            Return UIParams
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Runs the SQL from RequestParams and renders a title row, an optional row of applied
    ''' conditions, a two-row header, one row per V value, a subtotal row and grand totals into
    ''' ReportTable. SumName is split on commas into column headings, and its entry count drives the
    ''' inner loops, so it must list one title per sum field in SumField order. Returns col, maxColN
    ''' and ColSpan.
    ''' </summary>
    Public Overrides Function GenerateReportTable(ByVal RequestParams As Specialized.NameValueCollection, ByVal SumName As String) As Specialized.NameValueCollection

        Dim i As Integer
        Dim Hashcol As Collections.ArrayList
        Dim Hashrow As Collections.ArrayList
        Dim streamColVals As Collections.Specialized.NameValueCollection
        Dim streamRowVals As Collections.Specialized.NameValueCollection
        Dim CountFieldD As Integer = 0
        Dim dbclass As BaseDataProvider
        Dim iDate As iDateFunctions
        '存储数据的dt表
        Dim dt As DataTable
        Dim UnitNameValueCollection As Collections.Specialized.NameValueCollection
        Dim IsSelected As Boolean '是否使用个性化修改
        Dim AVGCount1 As Integer = 1 ''求得平均数的次数默认设置为1 为了第一次除的时候不为零
        Dim PrecisionCollection As Collections.Specialized.NameValueCollection
        Dim UnitSeparator As Collections.Specialized.NameValueCollection
        Dim sqlstr As String
        Dim TotalValue As Decimal = 0
        Dim key As String
        Hashcol = New Collections.ArrayList
        streamColVals = New Collections.Specialized.NameValueCollection
        Hashrow = New Collections.ArrayList
        IsSelected = False
        streamRowVals = New Collections.Specialized.NameValueCollection
        PrecisionCollection = New Collections.Specialized.NameValueCollection
        UnitSeparator = New Collections.Specialized.NameValueCollection
        UnitNameValueCollection = New Collections.Specialized.NameValueCollection
        'Initialize objects...
        iDate = New iDateFunctions
        ' The data provider is disposed both when the query fails, before the exception is
        ' rethrown, and after a successful load.
        dbclass = DbSelector.GetDbClass()

        Dim defaultv, defaulth As String
        Dim j As Integer = 0
        ReportTable.Rows.Clear()

        'get the vField，hField、sql
        defaultv = RequestParams("VField")
        defaulth = RequestParams("HField")
        sqlstr = RequestParams("SqlString")

        dt = New DataTable
        Try
            ' The result is copied into a new DataTable before the provider is disposed.
            dt = dbclass.GetDataTable(sqlstr).Copy
        Catch ex As Exception
            dbclass.Dispose()
            Throw
        End Try
        With dt
            '按照行列设置主键
            .PrimaryKey = New DataColumn() {dt.Columns("V"), dt.Columns("H")}
        End With

        dbclass.Dispose()

        ' col is seeded empty so the returned collection has it even when no rows come back.
        streamRowVals.Add("col", "")
        Dim hashtableVH As New Specialized.NameValueCollection
        Dim ht As New Specialized.NameValueCollection

        If dt.Rows.Count > 0 Then

            ' i is the number of sum fields and sets the column span of each H group.
            ' NameValueCollection keys ignore case, so "sumfield" reads the same entry as
            ' SumField.
            i = RequestParams("sumfield").Split(","c).GetLength(0)

            Dim ssfList As String() = RequestParams("SumField").Split(","c)
            Dim _dr As DataRow()

            ' Field definitions are read again, this time with the instance's current Gid, to
            ' collect per-sum-field formatting and to describe the query conditions.
            _dr = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" + Gid + "'", "porder asc")
            Dim _sortId As Integer = 1
            Dim queryText As String = ""
            Dim _fid As String
            Dim _isQuery As String
            For Each drow As DataRow In _dr
                _fid = CType(drow.Item("fid"), String)
                _isQuery = CType(drow.Item("IsQuery"), String)
                If Array.IndexOf(ssfList, _fid) > -1 Then


                    ' Precision defaults to 2 and separator to 1 when missing or not numeric; both
                    ' feed GetDataGridFormatString. Group type again falls back to sum, and only
                    ' avg changes how totals are computed below.
                    PrecisionCollection(_fid) = IIf(IsDBNull(drow.Item("precision")) Or _
                    (Not IsNumeric(drow.Item("precision"))), "2", drow.Item("precision"))
                    UnitSeparator(_fid) = IIf(IsDBNull(drow.Item("separator")) Or _
                    (Not IsNumeric(drow.Item("separator"))), "1", drow.Item("separator"))
                    UnitNameValueCollection(_fid) = IIf( _
                        String.IsNullOrEmpty(drow.Item("grouptype")) Or _
                        (drow.Item("grouptype") = "none"), "sum", _
                        drow.Item("grouptype"))
                End If
                ' NextLevelLink is recorded for every field, not only for sum fields.
                NextLevelLink(_fid) = CType(drow.Item("NextLevelLink"), String)

                Dim CodeQR As String = CType(drow.Item("CodeQR"), String)

                ' Each non-empty condition becomes title:value, or between-title:start~end for
                ' ranges, separated by four non-breaking spaces, with a line break after every
                ' second entry. The values are HTML-encoded before being placed into the cell
                ' text.
                If _isQuery = "1" Then

                    If CodeQR = "01" Then
                        If RequestParams.Item(_fid + "_Value") <> "" Then
                            If queryText <> "" Then queryText &= "&nbsp;&nbsp;&nbsp;&nbsp;"
                            queryText &= RequestParams.Item(_fid + "_Title") + ":" + HttpUtility.HtmlEncode(RequestParams.Item(_fid + "_Value"))
                            If _sortId Mod 2 = 0 Then
                                queryText &= vbCrLf
                            End If
                            _sortId += 1
                        End If
                    ElseIf CodeQR = "02" Then
                        If RequestParams.Item(_fid + "_Value") <> "" Or RequestParams.Item(_fid + "_endValue") <> "" Then
                            If queryText <> "" Then queryText &= "&nbsp;&nbsp;&nbsp;&nbsp;"
                            queryText &= GetString("Titile_Between") + RequestParams.Item(_fid + "_Title") + ":" + HttpUtility.HtmlEncode(RequestParams.Item(_fid + "_Value")) + "~" + HttpUtility.HtmlEncode(RequestParams.Item(_fid + "_endValue"))
                            If _sortId Mod 2 = 0 Then
                                queryText &= vbCrLf
                            End If
                            _sortId += 1
                        End If
                    End If
                End If
            Next

            '将dt中的行列值拷到另一个dt中
            Dim orginalDv As DataView
            Dim tmpdt As DataTable


            orginalDv = dt.DefaultView
            ' ToTable with distinct set to True yields one row per V and FullV pair, and sorting
            ' by V gives the ordered row labels. If one V had two different FullV texts, Add would
            ' join them with a comma under one key.
            tmpdt = orginalDv.ToTable(True, "V", "FullV")
            Dim _dr2 As DataRow() = tmpdt.Select("", "V")
            For Each dr2 As DataRow In _dr2
                hashtableVH.Add(CType(dr2.Item("V"), String), CType(dr2.Item("FullV"), String))
            Next


            ' Builds the ordered H to FullH labels the same way; their count fixes how many column
            ' groups the grid has.
            tmpdt = orginalDv.ToTable(True, "H", "FullH")
            Dim _dr3 As DataRow() = tmpdt.Select("", "H")
            For Each dr3 As DataRow In _dr3
                ht.Add(CType(dr3.Item("H"), String), CType(dr3.Item("FullH"), String))
            Next

            tmpdt.Dispose()


            Dim tr As New TableRow
            Dim tc As New TableCell

            ' The title spans one label column, plus i columns per H value, plus i total columns.
            ' With three H values and two sum fields that is (3+1)*2+1 = 9 cells.
            tc.ColumnSpan = (ht.Count + 1) * i + 1
            tc.Text = HttpUtility.HtmlEncode(RequestParams("TitleName"))
            tc.CssClass = "reportheader"
            tr.Cells.Add(tc)
            ReportTable.Rows.Add(tr)

            ' The conditions row is added only when at least one condition carried a value.
            If Not Trim(queryText) = "" Then
                tr = New TableRow
                tc = New TableCell

                tc.ColumnSpan = (ht.Count + 1) * i + 1

                tc.Text = queryText
                tc.CssClass = "reportquery"
                tr.Cells.Add(tc)
                ReportTable.Rows.Add(tr)
            End If



            '添加行列头
            tr = New TableRow
            tc = New TableCell

            tc.RowSpan = 2
            ' The label column is headed by the title stored under the V field id plus _Title and
            ' spans both header rows.
            tc.Text = RequestParams(defaultv + "_Title")
            tc.CssClass = "reportheadercell"
            tr.Cells.Add(tc)
            For Each key In ht.AllKeys
                tc = New TableCell

                tc.ColumnSpan = i
                ' Labels are HTML-encoded and then the encoded line break is restored, so the
                ' break built into FullH by the SQL still renders.
                tc.Text = HttpUtility.HtmlEncode(ht(key)).Replace("&lt;br /&gt;", "<br />")
                tc.Wrap = False
                tc.CssClass = "reportheadercell"
                tr.Cells.Add(tc)
            Next
            tc = New TableCell

            tc.ColumnSpan = i
            tc.Text = GetString("Sta_Total")
            tc.CssClass = "reportheadercell"
            tr.Cells.Add(tc)
            ReportTable.Rows.Add(tr)

            Dim strs As String()
            tr = New TableRow
            strs = Split(SumName, ",")
            ' Runs ht.Count + 1 times, once per H value and once for the total group, each time
            ' repeating the SumName titles.
            For hIndex As Integer = 0 To ht.Count
                For Each sumTitle As String In strs
                    tc = New TableCell
                    tc.Text = sumTitle
                    tc.Wrap = False
                    tc.CssClass = "reportheadercelldetail"
                    tc.HorizontalAlign = HorizontalAlign.Center
                    tr.Cells.Add(tc)
                Next
            Next

            ReportTable.Rows.Add(tr)


            ' Each V value becomes a body row. For every H value and every sum index, the matching
            ' result row is found by the composite key.
            For Each key2 As String In hashtableVH.AllKeys
                tr = New TableRow
                tc = New TableCell

                tc.CssClass = "reportheadercell"
                tc.Text = HttpUtility.HtmlEncode(hashtableVH.Item(key2)).Replace("&lt;br /&gt;", "<br />")

                tc.HorizontalAlign = HorizontalAlign.Center
                tr.Cells.Add(tc)

                For Each key3 As String In ht.AllKeys
                    For collist As Integer = 0 To strs.Count - 1
                        tc = New TableCell

                        Dim dr1 As DataRow = dt.Rows.Find(New Object() {key2, key3})


                        If Not dr1 Is Nothing Then
                            ' The value is formatted with the field's precision and separator and
                            ' then inserted as {0} into the template that GetTrueUrl returns for
                            ' this V, H and column. A missing pair shows an unformatted 0.
                            Dim _format As String = iFunctions.GetDataGridFormatString(PrecisionCollection(ssfList(collist)), UnitSeparator(ssfList(collist)))
                            ' Column names d0, d1 and so on reach the D columns of the SQL because
                            ' DataRow column lookup falls back to a case-insensitive match.
                            tc.Text = String.Format(GetTrueUrl(iAnalyzer.SumType.NoSum, RequestParams, key2, key3, collist), _
                                String.Format(_format, CType(dr1("d" + collist.ToString), Decimal)))
                        Else
                            tc.Text = "0"
                        End If
                        dr1 = Nothing

                        tc.CssClass = "reportcell"
                        tr.Cells.Add(tc)
                    Next

                Next
                For collist As Integer = 0 To strs.Count - 1
                    tc = New TableCell
                    ' Row totals use Compute over the rows of this V, with quotes doubled in the
                    ' filter. For avg the sum is divided by sum(icount) over the same rows, and a
                    ' zero count shows 0 instead of dividing.
                    TotalValue = CType(dt.Compute("sum(d" + collist.ToString + ")", "V='" + key2.Replace("'", "''") + "'"), Decimal)
                    If UnitNameValueCollection(ssfList(collist)) = "avg" Then
                        AVGCount1 = CType(dt.Compute("sum(icount)", "V='" + key2.Replace("'", "''") + "'"), Int32)
                        If AVGCount1 = 0 Then
                            tc.Text = "0"
                        Else
                            tc.Text = (TotalValue / AVGCount1).ToString
                        End If
                    Else
                        tc.Text = TotalValue.ToString
                    End If
                    ' The total is formatted like the cells and wrapped by GetTrueUrl with
                    ' HorizontalSum and an empty H.
                    tc.Text = String.Format(GetTrueUrl(iAnalyzer.SumType.HorizontalSum, RequestParams, key2, "", collist), _
                        String.Format(iFunctions.GetDataGridFormatString(PrecisionCollection(ssfList(collist)), UnitSeparator(ssfList(collist))), CType(tc.Text, Decimal)))

                    tc.CssClass = "reportcell"
                    tr.Cells.Add(tc)
                Next
                ReportTable.Rows.Add(tr)

            Next


            ' The subtotal row sums each column over all V values for one H value.
            tr = New TableRow
            tc = New TableCell

            tc.CssClass = "reportheadercell"
            tc.Text = GetString("Subtotal")
            tc.HorizontalAlign = HorizontalAlign.Center
            tr.Cells.Add(tc)

            Dim colgl As String = ""
            For Each key3 As String In ht.AllKeys
                For collist As Integer = 0 To strs.Count - 1
                    tc = New TableCell

                    TotalValue = CType(dt.Compute("sum(d" + collist.ToString + ")", "H='" + key3.Replace("'", "''") + "'"), Decimal)
                    If UnitNameValueCollection(ssfList(collist)) = "avg" Then
                        AVGCount1 = CType(dt.Compute("sum(icount)", "H='" + key3.Replace("'", "''") + "'"), Int32)
                        If AVGCount1 = 0 Then
                            tc.Text = "0"
                        Else
                            tc.Text = (TotalValue / AVGCount1).ToString
                        End If
                    Else
                        tc.Text = TotalValue.ToString
                    End If
                    ' colgl records, for each H value, its subtotals followed by the H value. With
                    ' H values A and B and two sum fields it becomes "10@@5@@A,7@@3@@B,", and once
                    ' the last comma is trimmed it is returned as col.
                    colgl &= tc.Text & "@@"
                    ' maxColN keeps the largest subtotal for sum index N. On the first comparison
                    ' the missing entry converts to 0.
                    streamRowVals.Item("maxCol" + collist.ToString) = IIf(Convert.ToDecimal(streamRowVals.Item("maxCol" + collist.ToString)) > CDec(tc.Text), _
                        streamRowVals.Item("maxCol" + collist.ToString), tc.Text)
                    Dim _format As String = iFunctions.GetDataGridFormatString( _
                        PrecisionCollection(ssfList(collist)), UnitSeparator(ssfList(collist)))
                    tc.Text = String.Format(GetTrueUrl(iAnalyzer.SumType.VerticalSum, RequestParams, "", key3, collist), _
                        String.Format(_format, CType(tc.Text, Decimal)))

                    tc.CssClass = "reportcell"
                    tr.Cells.Add(tc)
                Next

                colgl &= key3 & ","
            Next
            If Not colgl = "" Then
                streamRowVals.Item("col") = Microsoft.VisualBasic.Strings.Left(colgl, Len(colgl) - 1)
            End If


            'stated the total...
            For collist As Integer = 0 To strs.Count - 1
                tc = New TableCell

                ' The grand total aggregates each sum column over all rows, and avg again divides
                ' by the summed icount.
                TotalValue = CType(dt.Compute("sum(d" + collist.ToString + ")", "").ToString, Decimal)
                If UnitNameValueCollection(ssfList(collist)) = "avg" Then
                    AVGCount1 = CType(dt.Compute("sum(icount)", ""), Int32)
                    If AVGCount1 = 0 Then
                        tc.Text = "0"
                    Else
                        tc.Text = (TotalValue / AVGCount1).ToString
                    End If
                Else
                    tc.Text = TotalValue.ToString
                End If
                Dim _format As String = iFunctions.GetDataGridFormatString( _
                    PrecisionCollection(ssfList(collist)), UnitSeparator(ssfList(collist)))
                tc.Text = String.Format(GetTrueUrl(iAnalyzer.SumType.AllSum, RequestParams, "", "", collist), _
                    String.Format(_format, CType(tc.Text, Decimal)))
                tc.CssClass = "reportcell"
                tr.Cells.Add(tc)
            Next
            ReportTable.Rows.Add(tr)

        Else
            ' With no result rows, only a single not-found message row is rendered.
            Dim tr As New TableRow
            Dim tc As New TableCell
            tc.HorizontalAlign = HorizontalAlign.Center
            tc.Text = GetString("No_Record_Found")
            tr.Cells.Add(tc)
            ReportTable.Rows.Add(tr)
        End If

        'Release the resource of the objects
        dt.Dispose()
        ' ColSpan returns i, which stays 0 when the query returned no rows.
        streamRowVals.Item("ColSpan") = CStr(i)
        Return streamRowVals

    End Function
End Class
