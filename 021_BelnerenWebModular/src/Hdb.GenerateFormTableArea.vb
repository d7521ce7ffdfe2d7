' Builds one form area of a data-entry page at run time. It reads the apfield rows of the current
' gid, works out each field's value, and adds a title cell and an input control per field to the
' given Table, on a grid of numonpage columns. A field's value comes either from a default rule
' chosen by codedf or from the posted FieldsAndValue collection, depending on NewLoad, PgMode and
' the pressed button. The column schema of the gid's table supplies key, length and nullability
' details. Each field also appends a script object to FormJason, and fields not set for display
' become hidden inputs in the first cell. Pgid, Gid and FormTable must be set before the call; the
' returned string is always empty, so the work shows up in AreaTable's rows and the members
' written along the way.
Imports System.Data
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Linq
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.Business
Imports iWebControls = Belneren.Web.UI.WebControls
Imports iHtmlControls = Belneren.Web.UI.HtmlControls

Partial Public Class Hdb
    Implements IDisposable
    ''' <summary>
    ''' TabId chooses which fields are drawn: a named tab, or the pseudo values NOFIELDSET
    ''' (displayed fields outside every registered tab) and Hidden (undisplayed fields outside every
    ''' tab). With isArea False the tab is ignored and every field of the gid is drawn. The closing
    ''' span adjustment measures AreaTable.Rows(0), which is the row this method adds first only
    ''' when AreaTable starts empty.
    ''' </summary>
    Public Function GenerateFormTableArea(ByVal _FieldsAndValue As System.Collections.Specialized.NameValueCollection, ByVal _PgMode As PageMode, ByVal _NewLoad As Boolean, ByVal _btnid As ButtionID, ByVal AreaTable As Table, ByVal TabId As String, Optional ByVal isArea As Boolean = True) As String
        Dim realSql As String = Nothing
        ' The arguments are copied into instance members first, because the loop below reads
        ' PgMode, NewLoad, BtnID and FieldsAndValue mostly through those members rather than
        ' through the parameters.
        PgMode = _PgMode
        NewLoad = _NewLoad
        BtnID = _btnid
        FieldsAndValue = _FieldsAndValue
        ' _Page is needed at the end of the loop to register key-check scripts; when none was
        ' supplied, the page hosting FormTable is used.
        If _Page Is Nothing Then _Page = FormTable.Page
        ' The apmodelg row of this gid must exist: it supplies numonpage for the whole-form and
        ' pseudo-tab layouts, and when it is missing the build stops with an exception that names
        ' the gid.
        Dim arowGid As DataRow = DataAccess.iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)
        If arowGid Is Nothing Then Throw New Exception("Unable to find " & Gid & " in apmodelg table")
        ' The tab row is looked up by the pair (Gid, TabId) on every call but is read only in the
        ' named-tab branch; there a missing row leaves arowTab as Nothing, and reading its num
        ' column fails.
        Dim arowTab As DataRow = DataAccess.iXmlProvider.SelectSingleRecordRunTime("apmodelgtab", Pgid, New Object() {Gid, TabId})
        Dim drAttr As DataRow()
        Dim numonpage As Integer
        If isArea Then
            If TabId = "NOFIELDSET" Or TabId = "Hidden" Then  '取所有地区的字段
                '去除已经显示的字段
                Dim TabIdL() As DataRow = DataAccess.iXmlProvider.SelectRecordsRunTime("apmodelgtab", Pgid, "gid='" & Gid & "'")
                ' For the two pseudo tabs the filter starts from all fields of the gid and
                ' excludes every tabid registered in apmodelgtab, so only fields outside any named
                ' tab remain. Example: with tabs T1 and T2 and TabId NOFIELDSET, the filter
                ' becomes gid='G' and tabid<>'T1' and tabid<>'T2' and isdisplay='1'.
                Dim _filter As String = "gid='" & Gid & "'"
                For Each _row As DataRow In TabIdL
                    _filter &= " and tabid<>'" & _row("tabid").ToString & "'"
                Next
                ' The two pseudo tabs differ only in the display flag they keep: NOFIELDSET keeps
                ' isdisplay 1 and Hidden keeps isdisplay 0. Hidden fields then become hidden
                ' inputs instead of visible cells.
                If TabId = "NOFIELDSET" Then
                    _filter &= " and isdisplay='1'"
                ElseIf TabId = "Hidden" Then
                    _filter &= " and isdisplay='0'"
                End If
                ' Grid columns per row. Null or empty means 6 for the whole form and the pseudo
                ' tabs, Null 4 for a named tab. A field takes a title and a data column, so 6 fits
                ' three colspan-1 fields.
                numonpage = IIf(arowGid("numonpage").ToString = "", 6, arowGid("numonpage"))
                ' Fields are drawn in ascending porder. That order alone decides where each field
                ' lands on the grid and which control gets initial focus.
                drAttr = DataAccess.iXmlProvider.SelectRecordsRunTime("apfield", Pgid, _filter, "porder asc")
            Else
                ' A named tab takes its column count from the num column of its apmodelgtab row,
                ' using 4 when that column is null.
                numonpage = IIf(IsDBNull(arowTab("num")), 4, arowTab("num"))
                drAttr = DataAccess.iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "' and tabid='" & TabId & "'", "porder asc")
            End If
        Else
            numonpage = IIf(arowGid("numonpage").ToString = "", 6, arowGid("numonpage"))
            ' Outside area mode every field of the gid is read, whatever its tab or display flag;
            ' undisplayed ones still turn into hidden inputs inside the loop.
            drAttr = DataAccess.iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "'", "porder asc")
        End If
        ' The database provider is used only to read the schema of the gid's table. It is disposed
        ' right after the key names are collected, while the schema DataTable stays in use until
        ' after the loop.
        Dim db As DataAccess.BaseDataProvider = DataAccess.DbSelector.GetDbClass
        Dim TableName As String = DataAccess.ModularService.GetTableName(Gid)
        Dim ortTableSchema As DataTable = db.GetDataTableSchemaOnly(TableName)
        Dim PrimaryKeyList As New List(Of String)
        Dim PrimaryKeys As String = "" '此变量为 Key#Key1#Key2形式，用#分隔开
        ' Key names are lower-cased here, and field ids are lower-cased at the lookup below, so
        ' key detection ignores case. A table without a primary key leaves the list empty, and
        ' then no field counts as a key.
        For Each _column As DataColumn In ortTableSchema.PrimaryKey
            PrimaryKeyList.Add(_column.ColumnName.ToLower)
        Next
        db.Dispose()
        ' Layout state shared by all iterations. isTitle turns True after the first displayed
        ' field, whose title goes into the first cell made below. hasfocus lets only the first
        ' focusable control take initial focus. colNum counts the grid columns already used in the
        ' current row.
        Dim isTitle As Boolean = False
        Dim hasfocus As Boolean = False
        ' colNum starts at 1 because the first cell, created below, already fills a column before
        ' any field is placed.
        Dim colNum As Integer = 1
        Dim tmpTitle As iTableCell
        ' The first cell of the first row takes the title label of the first displayed field and
        ' every hidden input of the area, so undisplayed fields never use grid columns.
        tmpTitle = New iTableCell
        Dim tmpTableRow As iTableRow
        tmpTableRow = New iTableRow
        tmpTableRow.Cells.Add(tmpTitle)
        AreaTable.Rows.Add(tmpTableRow)
        Dim rsdr As DataRow
        ' Each apfield row becomes one field. Its settings are read as strings and empty flags get
        ' defaults before the value and the layout are decided.
        For Each rsdr In drAttr
            Dim fid As String = rsdr("fid")
            Dim codeft As String = rsdr("codeft")
            Dim fname As String = iMessage.GetTitle(rsdr("titlekey1"), rsdr("fname"))
            Dim fieldtype As String = rsdr("fieldtype")
            Dim NotNull As String
            Dim ReadOnlyAdd As String
            Dim ReadOnlyEdit As String
            ReadOnlyAdd = "0"
            ReadOnlyEdit = "0"
            NotNull = "0"
            Dim updatedf As String = rsdr("updatedf")
            Dim insertdf As String = rsdr("insertdf")
            Dim alwaysdf As String = rsdr("alwaysdf")
            Dim checkkey As String = rsdr("checkkey")
            Dim gidforlink As String = rsdr("gidforlink")
            ' Empty default flags are set to 0 so the later tests against 1 and 0 see a definite
            ' value; an empty flag therefore acts like an explicit 0.
            If alwaysdf = "" Then alwaysdf = "0"
            If insertdf = "" Then insertdf = "0"
            If updatedf = "" Then updatedf = "0"

            Dim LengthOfTableField As Integer
            ' A field with a matching schema column takes its length, key status and nullability
            ' from the table. A field with no column of that name falls back to a length of 30,
            ' which gives the narrowest text width below, and is never treated as a key.
            If ortTableSchema.Columns(fid) IsNot Nothing Then
                ' MaxLength is -1 for a column without a length limit, a case the string and image
                ' branches test for.
                LengthOfTableField = ortTableSchema.Columns(fid).MaxLength
                ' ReadOnlyAdd marks key columns. Below, it makes the control read-only in Edit
                ' mode, colours the title red and is published as isPrimaryKey in the script
                ' entry.
                If PrimaryKeyList.Contains(fid.ToLower) Then
                    ReadOnlyAdd = "1"
                End If
                If ortTableSchema.Columns(fid).ReadOnly Then
                    ReadOnlyEdit = "1"
                End If
                If ortTableSchema.Columns(fid).AllowDBNull = False Then
                    NotNull = "1"
                End If
            Else
                LengthOfTableField = 30
            End If
            ' Key field ids are collected into PrimaryKeys, each followed by a semicolon; keys a
            ' and b give a;b;.
            If ReadOnlyAdd = "1" Then PrimaryKeys &= fid & ";"
            Dim datatextd As String = rsdr("datatextd")
            Dim datavalued As String = rsdr("datavalued")
            Dim extbname As String = rsdr("extbname")

            Dim fieldTip As String
            fieldTip = iMessage.GetTitle(rsdr("titlekey3"), rsdr("fieldtip"))
            Dim isautopb As Boolean
            ' Only the exact value 0 turns auto postback off; an empty autopb counts as on.
            If rsdr("autopb") = "0" Then
                isautopb = False
            Else
                isautopb = True
            End If
            Dim changeby As String = rsdr("changeby")

            Dim isDisplay As Boolean
            ' Likewise, only isdisplay 0 hides a field; any other value, empty included, shows it.
            If rsdr("isdisplay") = "0" Then
                isDisplay = False
            Else
                isDisplay = True
            End If
            Dim codedf As String = rsdr("codedf")
            Dim fieldTableName As String = TableName
            Dim definedf As String = rsdr("definedf")
            Dim isdisable As String = rsdr("isdisable")
            ' Auto-numbered fields (dq and dh) are forced to isdisable 1. Their controls are
            ' therefore read-only in Add mode, and the ReadOnlyAdd they publish is 1.
            If codedf = "dq" Or codedf = "dh" Then
                isdisable = "1"
            End If
            Dim isgroup As String = rsdr("isgroup")

            Dim ForProperty As String = rsdr("ForProperty")
            Dim MsgVal As String = rsdr("MsgVal")
            Dim MsgText As String = rsdr("MsgText")
            Dim isblankD As String = rsdr("isblankD")
            ' ddlconditions is the datasource for list types; the list and select branches may
            ' rewrite it, and the select form reuses it for the query it builds.
            Dim ddlconditions As String = rsdr("ddlconditions")
            Dim AllowNull As String = rsdr("allownull")
            Dim titleClassName As String = rsdr("titleClassName")
            Dim titleStyles As String = rsdr("titleStyles")
            Dim dataClassName As String = rsdr("dataClassName")
            Dim dataStyles As String = rsdr("dataStyles")

            ' colspan is the number of grid columns the value cell spans. The title cell takes one
            ' more column, unless titles are hidden or the control is a button type.
            Dim colspan As Integer = rsdr("colspan")
            Dim displayType As String = rsdr("displaytype")
            Dim isdisplaytitle As String = rsdr("isdisplaytitle")
            ' An empty isdisplaytitle means the title is shown.
            If isdisplaytitle = "" Then isdisplaytitle = "1"
            Dim precision As String = rsdr("precision")
            Dim separator As String = rsdr("separator")
            Dim xcludetype As String = rsdr("excludetype")
            Dim xcludeChars As String = rsdr("excludechars")

            '设定当在加载时从User表或者本页中的其他表或者字段中取得默认值，当为更新时如果更新默认为1的情况（失败条件需要注意）
            Dim FieldValue As String
            ' On a new load the value comes from the default rule when isDefault is set, and from
            ' the posted collection otherwise. isDefault is True in four cases: in Add mode with
            ' an empty posted value, unless updatedf is 1 and insertdf is 0; in Edit mode on Save
            ' when updatedf is 1; and whenever alwaysdf is 1. Example: Add mode, empty value,
            ' updatedf 1, insertdf 0 and alwaysdf 0 give no default, so the posted value is kept.
            If NewLoad Then
                Dim isDefault As Boolean = False
                If (PgMode = PageMode.Add And FieldsAndValue(fid) = "") Then '仅定义增加时的默认值
                    If updatedf = "0" Then
                        isDefault = True
                    ElseIf insertdf = "1" Then '在第一次增加时有效
                        isDefault = True
                    Else
                        isDefault = False
                    End If
                ElseIf updatedf = "1" And PgMode = PageMode.Edit And BtnID = ButtionID.Save Then '修改时有效，且在点击保存时有效
                    isDefault = True
                End If
                If alwaysdf = "1" Then
                    isDefault = True
                End If
                If isDefault Then '加载默认
                    ' Whenever isDefault is set, the rule replaces the posted value even when it
                    ' yields nothing. A codedf outside the listed codes, empty included, gives an
                    ' empty string, so for example an Edit-mode save with updatedf 1 and no codedf
                    ' clears the field.
                    Select Case codedf
                        Case "01" '如果是取用户相关信息
                            If definedf <> "" Then
                                FieldValue = UserProfile.Items(definedf)  '用户相关信息约定：不定义字段，则取与字段相同内容的信息；如果有定义字段，则取定义字段中用户相关信息(定义的字段为比如：hrpers_dept.depid, hrpers_dept.deptext等等）
                            Else
                                FieldValue = UserProfile.Items(fid) '取当前表的字段用户信息
                            End If
                        Case "02" '如果是取表中的信息
                            ' With codedf 02 and an empty definedf the value stays the posted one;
                            ' otherwise GetValueFromTable resolves the field named by definedf.
                            If definedf = "" Then
                                FieldValue = FieldsAndValue(fid)
                            Else
                                FieldValue = GetValueFromTable(definedf)
                            End If
                        Case "03" '取当前日期
                            FieldValue = iDateFunctions.Today()
                        Case "07" '取当前时间
                            FieldValue = iDateFunctions.thisTime()
                        Case "04" '取当前月
                            FieldValue = iDateFunctions.thisMonth()
                        Case "05" '取当前年
                            FieldValue = iDateFunctions.thisYear()
                        Case "dc" '常数
                            FieldValue = definedf
                        Case "ds" '取得SQL语句结果
                            ' A SQL failure is rethrown with the field title and the SQL text, and
                            ' the original exception is kept as the inner exception, so a bad
                            ' default names the field that owns it.
                            Try
                                FieldValue = GetSqlResult(definedf, _FormTable)
                            Catch ex As Exception
                                Throw New Exception("[" & fname & "]'s defaultValue has a error Of sql:" & definedf, ex)
                            End Try
                        Case "dq" '取得自动编号
                            Try
                                FieldValue = GetSqlResult(definedf, _FormTable)
                            Catch ex As Exception
                                Throw New Exception("[" & fname & "]'s AutoID(SQL) has a error Of sql:" & definedf, ex)
                            End Try
                        Case "dh" '取得自动编号
                            ' For dh, definedf holds two comma-separated parts: the first becomes
                            ' Hid, and the second is the ID of a control in FormTable whose value
                            ' supplies the date for numbering. Example: definedf A,B sets Hid to A
                            ' and reads control B. Without a comma, index 1 of the split result
                            ' does not exist and an IndexOutOfRangeException is raised.
                            Dim objAutoID As New iAutoID
                            objAutoID.Pgid = Pgid
                            objAutoID.CompID = Business.Business.Compid
                            objAutoID.Hid = Split(definedf, ",")(0)
                            Dim DateControlID As String
                            DateControlID = Split(definedf, ",")(1)
                            ' The date control must already be in FormTable's control tree when
                            ' this field is processed. Otherwise FindControl returns Nothing and
                            ' the build stops with the error below.
                            Dim DateArea As iWebControl = FormTable.FindControl(DateControlID)
                            If DateArea Is Nothing Then Throw New Exception(fname & " setting:" & vbCrLf & _
                            DateControlID & " hasn't found, or position of " & DateControlID & " isn't correct!")
                            objAutoID.inDate = DateArea.iValue
                            ' On a new load the number is only read for display. The seed is not
                            ' advanced here, unlike the Add-mode save branch below, which also
                            ' calls UpddateHid.
                            FieldValue = iAutoID.GetAutoID(objAutoID).AutoID
                        Case Else
                            FieldValue = ""
                    End Select
                Else
                    ' Without a default, a new load shows whatever FieldsAndValue holds for the
                    ' field.
                    FieldValue = FieldsAndValue(fid) '其他时候为前面的修改结果
                End If
            ElseIf (codedf = "dh" Or codedf = "dq") And PgMode = PageMode.Add And BtnID = ButtionID.Save Then
                '仅在新增保存时且为自动编号时的处理过程
                If codedf = "dh" Then '取得自动编号
                    Dim objAutoID As New iAutoID()
                    objAutoID.CompID = Business.Business.Compid
                    objAutoID.Pgid = Pgid
                    objAutoID.Hid = Split(definedf, ",")(0)
                    Dim DateControlID As String
                    DateControlID = Split(definedf, ",")(1)
                    Dim DateArea As iWebControl = FormTable.FindControl(DateControlID)
                    If DateArea Is Nothing Then Throw New Exception("[" & fname & "] setting:" & vbCrLf & _
                    DateControlID & " hasn't found, or position of " & DateControlID & " isn't correct!")
                    objAutoID.inDate = DateArea.iValue
                    ' The generated number is committed through UpddateHid and written into
                    ' _ValueChanged under the field id. This happens once per Add-mode save for
                    ' each dh field.
                    Dim newSeed As String = iAutoID.GetAutoID(objAutoID).AutoID
                    If _btnid = ButtionID.Save And PgMode = PageMode.Add Then
                        iAutoID.UpddateHid(objAutoID) '当不在页面中定义保存时，更新取得编号
                        _ValueChanged(fid) = newSeed
                        FieldValue = newSeed
                    End If
                ElseIf codedf = "dq" Then '取得自动编号
                    ' dq runs its SQL again at save time. Unlike the new-load path, an error here
                    ' is not wrapped with the field title.
                    FieldValue = GetSqlResult(definedf, _FormTable)
                End If


            ElseIf (updatedf = "1" And BtnID = ButtionID.Save Or alwaysdf = "1") Then
                Select Case codedf
                    Case "01" '如果是取用户相关信息
                        If definedf <> "" Then
                            FieldValue = UserProfile.Items(definedf)  '用户相关信息约定：不定义字段，则取与字段相同内容的信息；如果有定义字段，则取定义字段中用户相关信息(定义的字段为比如：hrpers_dept.depid, hrpers_dept.deptext等等）
                        Else
                            FieldValue = UserProfile.Items(fid) '取当前表的字段用户信息
                        End If
                    Case "02" '如果是取表中的信息
                        If definedf = "" Then
                            FieldValue = FieldsAndValue(fid)
                        Else
                            FieldValue = GetValueFromTable(definedf)
                        End If
                    Case "03" '取当前日期
                        FieldValue = iDateFunctions.Today()
                    Case "07" '取当前时间
                        FieldValue = iDateFunctions.thisTime()
                    Case "04" '取当前月
                        FieldValue = iDateFunctions.thisMonth()
                    Case "05" '取当前年
                        FieldValue = iDateFunctions.thisYear()
                    Case "dc" '常数
                        FieldValue = definedf
                    Case "ds" '取得SQL语句结果
                        Try
                            FieldValue = GetSqlResult(definedf, _FormTable)
                        Catch ex As Exception
                            Throw New Exception("[" & fname & "]'s defaultValue has a error Of sql:" & definedf, ex)
                        End Try
                    Case "dq" '取得自动编号
                        Try
                            FieldValue = GetSqlResult(definedf, _FormTable)
                        Catch ex As Exception
                            Throw New Exception("[" & fname & "]'s AutoID(SQL) has a error Of sql:" & definedf, ex)
                        End Try
                    Case "dh" '取得自动编号
                        Dim objAutoID As New iAutoID
                        objAutoID.Pgid = Pgid
                        objAutoID.CompID = Business.Business.Compid
                        objAutoID.Hid = Split(definedf, ",")(0)
                        Dim DateControlID As String
                        DateControlID = Split(definedf, ",")(1)
                        Dim DateArea As iWebControl = FormTable.FindControl(DateControlID)
                        If DateArea Is Nothing Then Throw New Exception("[" & fname & "] setting:" & vbCrLf & _
                        DateControlID & " hasn't found, or position of " & DateControlID & " isn't correct!")
                        objAutoID.inDate = DateArea.iValue
                        FieldValue = iAutoID.GetAutoID(objAutoID).AutoID
                    Case Else
                        FieldValue = ""
                End Select
                _ValueChanged.Add(fid, FieldValue)
            Else '不在NewLoad时，不更新的内容保持原先值

                ' Every other postback keeps what was posted for this field.
                FieldValue = FieldsAndValue(fid) '其他时候为前面的修改结果
            End If
            ' One pair of enclosing single quotes is removed. Example: 'ABC' becomes ABC and 'x'
            ' becomes x; a bare '' is kept, because its length is not above 2.
            If Left(FieldValue, 1) = "'" And Right(FieldValue, 1) = "'" And Len(FieldValue) > 2 Then
                FieldValue = Mid(FieldValue, 2, Len(FieldValue) - 2)
            End If
            ' An undisplayed field becomes a hidden input with the field id as its ID, placed in
            ' the first cell, plus a script entry of ControlType 01. Continue For skips the
            ' layout, so the field takes no grid column and no title. Its title is published
            ' untranslated, because translation happens further down.
            If Not isDisplay Then '可设置某些字段不在页面上显示，右在后台保存
                Dim hidden As iHtmlControls.iHtmlInputHidden
                hidden = New iHtmlControls.iHtmlInputHidden
                hidden.Attributes("isPrimaryKey") = ReadOnlyAdd
                hidden.Value = FieldValue
                hidden.ID = fid
                tmpTitle.Controls.Add(hidden)
                ' The script entry publishes isgroup as ReadOnlyEdit, and as ReadOnlyAdd it
                ' publishes 1 for key fields and isdisable for the rest. This matches the
                ' read-only rules the visible controls apply in Edit and Add mode.
                FormJason &= vbCrLf & "BelnerenScript_Control={ControlID:'" & fid & "',ControlType:'01',isPrimaryKey:'" & ReadOnlyAdd & "',"
                FormJason &= "AllowEmpty:'" & AllowNull & "',TitleName:'" & fname & "',ReadOnlyEdit:'" & isgroup & "',ReadOnlyAdd:'" & IIf(ReadOnlyAdd = "1", "1", isdisable) & "',ValueType:""" & displayType.ToUpper & """" & "};"
                FormJason = FormJason & vbCrLf & "BelnerenScript_PageJason.Controls.Add('" & fid & "',BelnerenScript_Control);" & vbCrLf
                Continue For
            ElseIf (colNum Mod numonpage = 0) Then
                colNum = 0
                tmpTableRow = New iTableRow
                AreaTable.Rows.Add(tmpTableRow)
            End If
            Dim consp As Integer
            ' consp is the column this field would reach: used columns, plus one for the title,
            ' plus the span. The very first displayed field adds no title column, because its
            ' title sits in the first cell, already counted in colNum. A hidden title removes one
            ' column.
            If isTitle Then
                consp = colNum + 1 + colspan
            Else
                consp = colNum + colspan
            End If
            If isdisplaytitle = "0" Then consp = consp - 1
            ' When the field would overflow the row, the rest of the row is padded with empty
            ' cells and the field starts a new row holding its title and value. Example: numonpage
            ' 6, colNum 4 and colspan 3 give consp 8, so two blank cells pad the row and colNum
            ' becomes 1 + 3 = 4 on the new row.
            If consp > numonpage Then
                consp = numonpage - colNum
                For jj As Integer = 1 To consp
                    tmpTableRow.Cells.Add(New TableCell)
                Next
                colNum = 1 + colspan
                tmpTableRow = New iTableRow
                AreaTable.Rows.Add(tmpTableRow)
            Else
                colNum = consp
            End If
            ' The title is translated after the layout step and before it is used for the label,
            ' the title cell and the script entry, so all three show the translated text.
            fname = iMessage.LangTranslation(fname)
            '开始处理Title
            If Not isTitle Then
                ' The first displayed field puts its title as a label into the first cell instead
                ' of a new cell. The title colour marks special input: red for key fields, blue
                ' for fields whose allownull is 0.
                If isdisplaytitle = "1" Then
                    Dim title As New iWebControls.iLabel
                    title.Text = fname
                    title.ToolTip = fieldTip
                    If ReadOnlyAdd = "1" Then
                        title.ForeColor = Drawing.Color.Red
                    ElseIf AllowNull = "0" Then
                        title.ForeColor = Drawing.Color.Blue
                    End If
                    If titleClassName <> "" Then title.CssClass = titleClassName
                    If titleStyles <> "" Then title.Attributes("style") = titleStyles
                    tmpTitle.Controls.Add(title)
                End If
                isTitle = True
            Else
                ' Button types 10, 13 and 16 get no title cell. Their value cell spans one extra
                ' column below instead, so the row uses as many columns as it would for a titled
                ' field.
                If Not (codeft = "10" Or codeft = "13" Or codeft = "16") Then
                    If isdisplaytitle = "1" Then
                        Dim title As New iTableCell
                        If ReadOnlyAdd = "1" Then
                            title.ForeColor = Drawing.Color.Red
                        ElseIf AllowNull = "0" Then
                            title.ForeColor = Drawing.Color.Blue
                        End If
                        If titleClassName <> "" Then title.CssClass = titleClassName
                        If titleStyles <> "" Then title.Attributes("style") = titleStyles
                        If String.IsNullOrEmpty(fieldTip) Then
                            title.Text = fname
                        Else
                            title.ToolTip = fieldTip
                            title.Text = fname
                        End If
                        tmpTableRow.Cells.Add(title)
                    End If
                End If
            End If
            Dim tmpCell As New iTableCell
            ' Each displayed field adds one script object describing it to FormJason, then
            ' registers it under its field id with BelnerenScript_PageJason.Controls.Add.
            FormJason &= vbCrLf & "BelnerenScript_Control={ControlID:'" & fid & "',ControlType:'" & codeft & "',isPrimaryKey:'" & ReadOnlyAdd & "',"
            FormJason &= "AllowEmpty:'" & AllowNull & "',TitleName:'" & fname & "',ReadOnlyEdit:'" & isgroup & "',ReadOnlyAdd:'" & IIf(ReadOnlyAdd = "1", "1", isdisable) & "',ValueType:""" & displayType.ToUpper & """" & "};" 'iJason属性定义
            FormJason = FormJason & vbCrLf & "BelnerenScript_PageJason.Controls.Add('" & fid & "',BelnerenScript_Control);" & vbCrLf 'iJason属性添加
            If codeft = "10" Or codeft = "13" Or codeft = "16" Then '如果是button/image/text
                ' Example: a button with colspan 1 gets a cell span of 2, covering the column a
                ' title would have used.
                tmpCell.ColumnSpan = colspan + 1
            Else
                tmpCell.ColumnSpan = colspan
            End If
            tmpTableRow.Cells.Add(tmpCell)
            ' codeft chooses the control. Most branches follow one pattern: set the ID and title,
            ' apply class and style, derive ReadOnly from the mode, register MsgVal script, then
            ' set the value. The control that raised the postback gets HandlePostBack instead.
            ' Finally the control goes into the cell and takes initial focus if no earlier control
            ' has.
            Select Case codeft
                Case "01" '默认的text识别为日期、数字、字符串
                    'FieldValue在上面进行了处理，如果是NEWLOAD时有效，否则为之前的操作数，如果不更新时为之前的数
                    Select Case fieldtype
                        ' date and month share one control; month limits input to 7 characters and
                        ' date to 10.
                        Case "date", "month" '日期
                            Dim textBox As New iWebControls.iTextBoxDate
                            textBox.ID = fid
                            textBox.Title = fname
                            textBox.EnableViewState = False
                            textBox.Width = Unit.Pixel(100)
                            Select Case fieldtype
                                Case "month"
                                    textBox.MaxLength = 7
                                    textBox.iItemType = iDateType.ItemIsMonth
                                Case Else
                                    textBox.MaxLength = 10
                                    textBox.iItemType = iDateType.ItemIsDate
                            End Select
                            If dataClassName <> "" Then textBox.CssClass = dataClassName
                            If dataStyles <> "" Then textBox.Attributes("style") = dataStyles

                            ' The first = assigns and the second compares. In Add mode only
                            ' isdisable decides; in Edit mode isgroup or key status does; in any
                            ' other mode ReadOnly is left as it is. Read-only controls leave the
                            ' tab order through TabIndex -1.
                            If PgMode = PageMode.Add Then
                                textBox.ReadOnly = isdisable = "1"
                            ElseIf PgMode = PageMode.Edit Then
                                textBox.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                            End If
                            If textBox.ReadOnly Then textBox.TabIndex = -1
                            ' Date and numeric boxes change AllowNull only when allownull is
                            ' exactly 0; other values leave the control's own setting.
                            If AllowNull = "0" Then
                                textBox.AllowNull = False
                            End If
                            ' MsgVal counts as script only when it has at least two lines. The
                            ' first line is read and dropped, and the second decides the kind: if
                            ' it contains StartupScript the whole MsgVal is registered as a
                            ' startup script, otherwise as a client script block. The key is built
                            ' from ClientID, _HDB_ and ForProperty. A one-line MsgVal registers
                            ' nothing.
                            If MsgVal <> "" Then
                                Dim sRead As New System.IO.StringReader(MsgVal)
                                Dim IsScript As Boolean = True
                                If Not sRead.ReadLine Is Nothing Then
                                    Dim tmpValue As String = sRead.ReadLine
                                    If Not tmpValue Is Nothing Then
                                        If tmpValue.IndexOf("StartupScript") > (-1) Then
                                            textBox.RegisterStartupScript(textBox.ClientID & "_HDB_" & ForProperty, MsgVal)
                                        Else
                                            textBox.RegisterClientScriptBlock(textBox.ClientID & "_HDB_" & ForProperty, MsgVal)
                                        End If
                                    End If
                                End If
                                sRead.Dispose()
                            End If
                            If isautopb Then
                                textBox.AutoPostBack = True
                            End If
                            ' __EVENTTARGET names the control that caused the postback. Only that
                            ' field gets HandlePostBack on its change event, and it gets a fixed
                            ' literal instead of FieldValue; every other date field shows
                            ' FieldValue.
                            If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                                textBox.iValue = "0001/01/01"
                                AddHandler textBox.TextChanged, AddressOf Me.HandlePostBack
                            Else
                                textBox.iValue = FieldValue
                            End If
                            ' The control reaches the cell through GetUpdatePanel, together with
                            ' the field's changeby list, rather than being added directly.
                            tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, textBox, ""))
                            ' Only the first control that reaches this point gets initial focus;
                            ' hasfocus stops all later ones.
                            If Not hasfocus Then
                                textBox.FocusOnPageLoad(False) = True
                                hasfocus = True
                            End If
                        Case "numeric", "int", "money", "intmoney", "idy"
                            Dim textBox As New iWebControls.iTextBoxNumeric
                            ' precision is converted with CInt, so numeric fields need a numeric
                            ' precision string; an empty one makes the conversion throw.
                            textBox.Precision = CInt(precision)
                            textBox.HasSeparator = (separator = "1")
                            ' int and idy both map to the integer type.
                            Select Case fieldtype
                                Case "numeric"
                                    textBox.NumericType = iItemType.ItemIsNumeric
                                Case "int", "idy"
                                    textBox.NumericType = iItemType.ItemIsInt
                                Case "money"
                                    textBox.NumericType = iItemType.ItemIsMoney
                                Case "intmoney"
                                    textBox.NumericType = iItemType.ItemIsIntegerMoney
                            End Select
                            textBox.ID = fid
                            textBox.Title = fname
                            textBox.EnableViewState = False
                            textBox.Width = Unit.Pixel(100)
                            If dataClassName <> "" Then textBox.CssClass = dataClassName
                            If dataStyles <> "" Then textBox.Attributes("style") = dataStyles
                            If PgMode = PageMode.Add Then
                                textBox.ReadOnly = isdisable = "1"
                            ElseIf PgMode = PageMode.Edit Then
                                textBox.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                            End If
                            If textBox.ReadOnly Then textBox.TabIndex = -1
                            If AllowNull = "0" Then
                                textBox.AllowNull = False
                            End If
                            If MsgVal <> "" Then
                                Dim sRead As New System.IO.StringReader(MsgVal)
                                Dim IsScript As Boolean = True
                                If Not sRead.ReadLine Is Nothing Then
                                    Dim tmpValue As String = sRead.ReadLine
                                    If Not tmpValue Is Nothing Then
                                        If tmpValue.IndexOf("StartupScript") > (-1) Then
                                            textBox.RegisterStartupScript(textBox.ClientID & "_HDB_" & ForProperty, MsgVal)
                                        Else
                                            textBox.RegisterClientScriptBlock(textBox.ClientID & "_HDB_" & ForProperty, MsgVal)
                                        End If
                                    End If
                                End If
                                sRead.Dispose()
                            End If
                            If isautopb Then
                                textBox.AutoPostBack = True
                            End If
                            ' Same postback rule as the date branch, with its own fixed literal.
                            If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                                textBox.iValue = "-999999"
                                AddHandler textBox.TextChanged, AddressOf Me.HandlePostBack
                            Else
                                textBox.iValue = FieldValue
                            End If
                            tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, textBox, ""))
                            If Not hasfocus Then
                                textBox.FocusOnPageLoad(False) = True
                                hasfocus = True
                            End If
                        Case "string"
                            Dim textBox As New iWebControls.iTextBox
                            ' dh fields start read-only here. In Add or Edit mode the assignments
                            ' below overwrite ReadOnly, and the forced isdisable is what keeps dh
                            ' read-only in Add mode.
                            If codedf = "dh" Then textBox.ReadOnly = True
                            textBox.ID = fid
                            textBox.Title = fname
                            textBox.EnableViewState = False
                            ' Width follows the column's MaxLength: up to 30 gives 100 pixels, up
                            ' to 60 gives 300, above 60 gives 500. An unlimited column (-1) first
                            ' falls into the 100-pixel case and is then widened to 300, with no
                            ' MaxLength set. Example: a 50-character column gets 300 pixels and
                            ' MaxLength 50.
                            If LengthOfTableField <= 30 Then
                                textBox.Width = Unit.Pixel(100)
                            ElseIf LengthOfTableField > 30 And LengthOfTableField <= 60 Then
                                textBox.Width = Unit.Pixel(300)
                            ElseIf LengthOfTableField > 60 Then
                                textBox.Width = Unit.Pixel(500)
                            End If
                            If LengthOfTableField <> -1 Then
                                textBox.MaxLength = LengthOfTableField
                            Else
                                textBox.Width = Unit.Pixel(300)
                            End If
                            If dataClassName <> "" Then textBox.CssClass = dataClassName
                            If dataStyles <> "" Then textBox.Attributes("style") = dataStyles
                            If PgMode = PageMode.Add Then
                                textBox.ReadOnly = isdisable = "1"
                            ElseIf PgMode = PageMode.Edit Then
                                textBox.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                            End If
                            If textBox.ReadOnly Then textBox.TabIndex = -1
                            ' excludetype 1 to 5 chooses which characters the box rejects; types 4
                            ' and 5 also take their character set from excludechars. Any other
                            ' value leaves the control's default.
                            If xcludetype = "1" Then
                                textBox.ExcludeCharType = iWebControls.ExcludeType.ExcludeWords
                            ElseIf xcludetype = "2" Then
                                textBox.ExcludeCharType = iWebControls.ExcludeType.ExcludeChinese
                            ElseIf xcludetype = "3" Then
                                textBox.ExcludeCharType = iWebControls.ExcludeType.ExcludeChinesePunctuation
                            ElseIf xcludetype = "4" Then
                                textBox.ExcludeCharType = iWebControls.ExcludeType.ExcludeChar
                                textBox.ExcludeChars = xcludeChars
                            ElseIf xcludetype = "5" Then
                                textBox.ExcludeCharType = iWebControls.ExcludeType.ExcludeCharList
                                textBox.ExcludeChars = xcludeChars
                            End If
                            ' Here only allownull 1 allows empty input, so an empty allownull
                            ' makes the box required, unlike the date and numeric boxes.
                            textBox.AllowNull = (AllowNull = "1")
                            If MsgVal <> "" Then
                                Dim sRead As New System.IO.StringReader(MsgVal)
                                Dim IsScript As Boolean = True
                                If Not sRead.ReadLine Is Nothing Then
                                    Dim tmpValue As String = sRead.ReadLine
                                    If Not tmpValue Is Nothing Then
                                        If tmpValue.IndexOf("StartupScript") > (-1) Then
                                            textBox.RegisterStartupScript(textBox.ClientID & "_HDB_" & ForProperty, MsgVal)
                                        Else
                                            textBox.RegisterClientScriptBlock(textBox.ClientID & "_HDB_" & ForProperty, MsgVal)
                                        End If
                                    End If
                                End If
                                sRead.Dispose()
                            End If
                            If isautopb Then
                                textBox.AutoPostBack = True
                            End If
                            If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                                textBox.iValue = "~!@#%$^^(&*)"
                                AddHandler textBox.TextChanged, AddressOf Me.HandlePostBack
                            Else
                                textBox.iValue = FieldValue
                            End If
                            tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, textBox, ""))
                            If Not hasfocus Then
                                textBox.FocusOnPageLoad(False) = True
                                hasfocus = True
                            End If
                    End Select
                Case "02"  'CheckBox
                    Dim checkBox As New iWebControls.iCheckBox
                    ' The cell carries the upper-cased displaytype as a ValueType attribute next
                    ' to the checkbox.
                    tmpCell.Attributes("ValueType") = displayType.ToUpper
                    ' displaytype chooses the pair of stored values. On a postback a checked box
                    ' posts on, which maps to the true value, and anything else maps to the false
                    ' one. On a new load any value other than the exact true value becomes the
                    ' false value. Example for YN: a loaded empty value becomes N, and a posted on
                    ' becomes Y.
                    Select Case displayType.ToUpper
                        Case "YN"
                            checkBox.ValueType = iValueType.YN
                            If Not NewLoad Then
                                If FieldValue = "on" Then
                                    FieldValue = "Y"
                                Else
                                    FieldValue = "N"
                                End If
                            Else
                                If FieldValue <> "Y" Then FieldValue = "N"
                            End If
                        Case "YESNO"
                            checkBox.ValueType = iValueType.YESNO
                            If Not NewLoad Then
                                If FieldValue = "on" Then
                                    FieldValue = "YES"
                                Else
                                    FieldValue = "NO"
                                End If
                            Else
                                If FieldValue <> "YES" Then FieldValue = "NO"
                            End If
                        Case "ONOFF"
                            checkBox.ValueType = iValueType.ONOFF
                            If Not NewLoad Then
                                If FieldValue = "on" Then
                                    FieldValue = "ON"
                                Else
                                    FieldValue = "OFF"
                                End If
                            Else
                                If FieldValue <> "ON" Then FieldValue = "OFF"
                            End If
                        Case "OPENCLOSE"
                            checkBox.ValueType = iValueType.OpenClose
                            If Not NewLoad Then
                                If FieldValue = "on" Then
                                    FieldValue = "OPEN"
                                Else
                                    FieldValue = "CLOSE"
                                End If
                            Else
                                If FieldValue <> "OPEN" Then FieldValue = "CLOSE"
                            End If
                        Case "TF"
                            checkBox.ValueType = iValueType.TrueFalse
                            If Not NewLoad Then
                                If FieldValue = "on" Then
                                    FieldValue = "TRUE"
                                Else
                                    FieldValue = "FALSE"
                                End If
                            Else
                                If FieldValue <> "TRUE" Then FieldValue = "FALSE"
                            End If
                        Case Else
                            checkBox.ValueType = iValueType.l0
                            If Not NewLoad Then
                                If FieldValue = "on" Then
                                    FieldValue = "1"
                                Else
                                    FieldValue = "0"
                                End If
                            Else
                                If FieldValue <> "1" Then FieldValue = "0"
                            End If
                    End Select
                    checkBox.AutoPostBack = isautopb
                    checkBox.ID = fid
                    If dataClassName <> "" Then checkBox.CssClass = dataClassName
                    If dataStyles <> "" Then checkBox.Attributes("style") = dataStyles
                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    checkBox.RegisterStartupScript(checkBox.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    checkBox.RegisterClientScriptBlock(checkBox.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If
                    ' Only the checkbox that raised the postback gets HandlePostBack; its value is
                    ' still the mapped FieldValue.
                    If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                        AddHandler checkBox.CheckedChanged, AddressOf Me.HandlePostBack
                    End If
                    If PgMode = PageMode.Add Then
                        checkBox.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        checkBox.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If checkBox.ReadOnly Then checkBox.TabIndex = -1
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, checkBox, ""))
                    ' iValue is set after the checkbox has been placed in its cell.
                    checkBox.iValue = FieldValue
                    If Not hasfocus Then
                        checkBox.FocusOnPageLoad(False) = True
                        hasfocus = True
                    End If
                Case "03" 'DropDownList
                    Dim Dropdownlist As New iWebControls.iDropDownList
                    Dropdownlist.ID = fid
                    Dropdownlist.Title = fname
                    If dataClassName <> "" Then Dropdownlist.CssClass = dataClassName
                    If dataStyles <> "" Then Dropdownlist.Attributes("style") = dataStyles
                    Dropdownlist.DataTextField = datatextd
                    Dropdownlist.DataValueField = datavalued

                    Dim datasetForPG As Boolean = False 'Display是全部取值（XML），而Data实际值取行业的PG值
                    ' A datasource prefixed xml:: (in any case) is read through the XML provider.
                    ' The five-character prefix is cut, the rest goes through GetRealSQL and is
                    ' then passed with extbname to GetDataView. Example: xml::abc leaves abc.
                    ' Otherwise ddlconditions must not be empty, and GetRealSQL turns it into
                    ' realSql.
                    If Left(ddlconditions, 5).ToLower = "xml::" Then
                        datasetForPG = True
                        ddlconditions = Right(ddlconditions, Len(ddlconditions) - 5)
                        ddlconditions = GetRealSQL(ddlconditions, NewLoad, FormTable, FieldsAndValue)
                    Else
                        If ddlconditions = "" Then
                            Throw New Exception("[" & fname & "] hasn't set the datasource!")
                        End If
                        realSql = GetRealSQL(ddlconditions, NewLoad, _FormTable, FieldsAndValue)
                    End If
                    Dropdownlist.AutoPostBack = isautopb

                    ' The blank flag passed to DataBind is True only for isblankD 1.
                    Dim blankValue As Boolean = (isblankD = "1")
                    Dropdownlist.AllowNull = (AllowNull = "1")
                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    Dropdownlist.RegisterStartupScript(Dropdownlist.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    Dropdownlist.RegisterClientScriptBlock(Dropdownlist.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If
                    ' The dropdown that raised the postback is rebound with its selection cleared
                    ' and gets HandlePostBack; other dropdowns are bound and given FieldValue.
                    If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                        If Not datasetForPG Then
                            Dropdownlist.DataBind(realSql, blankValue, GetFieldType(fieldtype))
                        Else
                            Dim dv As System.Data.DataView
                            dv = DataAccess.iXmlProvider.GetDataView(extbname, ddlconditions)
                            Dropdownlist.DataBind(dv, blankValue, GetFieldType(fieldtype))
                        End If
                        Dropdownlist.SelectedIndex = -1
                        AddHandler Dropdownlist.SelectedIndexChanged, AddressOf Me.HandlePostBack
                    Else
                        If Not datasetForPG Then
                            ' A failing SQL-bound list is rethrown with the SQL text in the
                            ' message. Exceptions in the XML-bound path are caught and ignored,
                            ' and the build carries on.
                            Try
                                Dropdownlist.DataBind(realSql, blankValue, GetFieldType(fieldtype))
                                Dropdownlist.iValue = FieldValue
                            Catch ex As Exception
                                Throw New Exception(realSql & vbCrLf & ex.Message)
                            End Try
                        Else
                            Try
                                Dim dv As System.Data.DataView
                                dv = DataAccess.iXmlProvider.GetDataView(extbname, ddlconditions)
                                Dropdownlist.DataBind(dv, blankValue, GetFieldType(fieldtype))
                                Dropdownlist.iValue = FieldValue
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    Dropdownlist.EnableViewState = False
                    If PgMode = PageMode.Add Then
                        Dropdownlist.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        Dropdownlist.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If Dropdownlist.ReadOnly Then Dropdownlist.TabIndex = -1
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, Dropdownlist, ""))
                    If Not hasfocus Then
                        Dropdownlist.FocusOnPageLoad(False) = True
                        hasfocus = True
                    End If
                Case "04"  'radiobuttonlist
                    Dim radioButton As New iWebControls.iRadioButtonList
                    If isautopb Then
                        radioButton.AutoPostBack = True
                    End If
                    If PgMode = PageMode.Add Then
                        radioButton.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        radioButton.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If radioButton.ReadOnly Then radioButton.TabIndex = -1
                    radioButton.ID = fid
                    radioButton.Font.Size = FontUnit.Point(10)
                    ' displaytype v stacks the items vertically; any other value lays them out
                    ' horizontally.
                    If displayType = "v" Then
                        radioButton.RepeatDirection = RepeatDirection.Vertical
                    Else
                        radioButton.RepeatDirection = RepeatDirection.Horizontal
                    End If
                    radioButton.DataTextField = datatextd
                    radioButton.DataValueField = datavalued
                    If dataClassName <> "" Then radioButton.CssClass = dataClassName
                    If dataStyles <> "" Then
                        radioButton.Attributes("style") = dataStyles
                        radioButton.cssStyle = dataStyles
                    End If
                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    radioButton.RegisterStartupScript(radioButton.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    radioButton.RegisterClientScriptBlock(radioButton.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If
                    Dim isDataViewType As Boolean = False 'Display是取值全部（XML)，Data是取出PGid的数据筛选
                    ' Same xml:: rule as the dropdown, except that an empty datasource is not
                    ' rejected here.
                    If Left(ddlconditions, 5).ToLower = "xml::" Then
                        isDataViewType = True
                        ddlconditions = Right(ddlconditions, Len(ddlconditions) - 5)
                        ddlconditions = GetRealSQL(ddlconditions, NewLoad, FormTable, FieldsAndValue)
                    Else
                        realSql = GetRealSQL(ddlconditions, NewLoad, _FormTable, FieldsAndValue)
                    End If
                    ' A RadioButtonList item posts with the list's ID followed by $ and an index,
                    ' so the event target is matched by prefix rather than by equality. A missing
                    ' __EVENTTARGET is read as empty.
                    Dim eventarget As String = ""
                    If Not FieldsAndValue("__EVENTTARGET") Is Nothing Then
                        eventarget = FieldsAndValue("__EVENTTARGET")
                    End If
                    If eventarget.StartsWith(fid & "$") Then
                        If Not isDataViewType Then
                            radioButton.DataBind(realSql, "")
                        Else
                            Dim dv As System.Data.DataView
                            dv = DataAccess.iXmlProvider.GetDataView(extbname, ddlconditions)
                            radioButton.DataBind(dv, "")
                        End If
                        radioButton.SelectedIndex = -1
                        AddHandler radioButton.SelectedIndexChanged, AddressOf Me.HandlePostBack
                    Else
                        If Not isDataViewType Then
                            Try
                                radioButton.DataBind(realSql, "")
                            Catch ex As Exception
                                Throw New Exception(realSql & vbCrLf & ex.Message)
                            End Try
                        Else
                            Dim dv As System.Data.DataView
                            dv = DataAccess.iXmlProvider.GetDataView(extbname, ddlconditions)
                            radioButton.DataBind(dv, "")
                        End If
                    End If
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, radioButton, ""))
                    ' The value is set after binding, and any exception from setting it is
                    ' ignored.
                    Try
                        radioButton.iValue = FieldValue
                    Catch ex As Exception
                    End Try
                    If Not hasfocus Then
                        radioButton.FocusOnPageLoad(False) = True
                        hasfocus = True
                    End If
                Case "05" 'textarea
                    ' The multi-line box has a fixed 500 by 100 pixel size and, unlike the
                    ' single-line box, sets no MaxLength.
                    Dim textMultiLine As New iWebControls.iTextBox
                    textMultiLine.TextMode = TextBoxMode.MultiLine
                    textMultiLine.Height = Unit.Pixel(100)
                    textMultiLine.Width = Unit.Pixel(500)
                    textMultiLine.ID = fid
                    textMultiLine.Title = fname
                    textMultiLine.AllowNull = (AllowNull = "1")
                    If PgMode = PageMode.Add Then
                        textMultiLine.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        textMultiLine.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If textMultiLine.ReadOnly Then textMultiLine.TabIndex = -1
                    If dataClassName <> "" Then textMultiLine.CssClass = dataClassName
                    If dataStyles <> "" Then textMultiLine.Attributes("style") = dataStyles

                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    textMultiLine.RegisterStartupScript(textMultiLine.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    textMultiLine.RegisterClientScriptBlock(textMultiLine.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If

                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, textMultiLine, ""))
                    textMultiLine.iValue = FieldValue
                ' 06 adds the title and an empty value cell, so it takes grid columns like any
                ' other field.
                Case "06"
                    '空的，用于提示
                Case "08" '输入内容为显示,不保存
                    ' 08 shows the value without an input control. Its MsgVal is registered as a
                    ' client script block directly, without the two-line test used elsewhere.
                    Dim textLabel As New iWebControls.iLabel
                    textLabel.ID = fid
                    textLabel.EnableViewState = False
                    If dataClassName <> "" Then textLabel.CssClass = dataClassName
                    If dataStyles <> "" Then textLabel.Attributes("style") = dataStyles
                    textLabel.ItemType = GetFieldType(fieldtype)
                    If MsgVal <> "" Then
                        textLabel.RegisterClientScriptBlock(textLabel.ClientID & "_HDB_" & ForProperty, MsgVal)
                    End If
                    ' The width steps match the text box, but a length above 100 leaves the width
                    ' unset. An unlimited length (-1) falls into the 100-pixel step.
                    If LengthOfTableField <= 30 Then
                        textLabel.Width = Unit.Pixel(100)
                    ElseIf LengthOfTableField > 30 And LengthOfTableField <= 60 Then
                        textLabel.Width = Unit.Pixel(300)
                    ElseIf LengthOfTableField > 60 And LengthOfTableField <= 100 Then
                        textLabel.Width = Unit.Pixel(500)
                    End If
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, textLabel, ""))
                    textLabel.Text = FieldValue
                    ' shown as text: Text keeps the value as it is saved
                    textLabel.Controls.Add(New LiteralControl(System.Web.HttpUtility.HtmlEncode(FieldValue)))
                Case "09" '分类字段1为下拉框，2为checkboxlist
                    ' 09 binds a checkbox list from SQL. On a normal request DataBind also
                    ' receives FieldValue, and iValue is set again after placement, with errors
                    ' ignored.
                    Dim checkList As New iWebControls.iCheckBoxList
                    checkList.ID = fid
                    If dataClassName <> "" Then checkList.CssClass = dataClassName
                    If dataStyles <> "" Then
                        checkList.Attributes("style") = dataStyles
                        checkList.cssStyle = dataStyles
                    End If
                    checkList.DataTextField = datatextd
                    checkList.DataValueField = datavalued
                    '下面简略处理
                    realSql = GetRealSQL(ddlconditions, NewLoad, _FormTable, FieldsAndValue)
                    If isautopb Then
                        checkList.AutoPostBack = True
                    End If
                    Dim blankValue As Boolean
                    If isblankD = "1" Then
                        blankValue = False
                    Else
                        blankValue = True
                    End If
                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    checkList.RegisterStartupScript(checkList.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    checkList.RegisterClientScriptBlock(checkList.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If
                    If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                        checkList.DataBind(realSql, "")
                        checkList.SelectedIndex = -1
                        AddHandler checkList.SelectedIndexChanged, AddressOf Me.HandlePostBack
                    Else
                        checkList.DataBind(realSql, FieldValue)
                    End If
                    checkList.EnableViewState = False
                    If PgMode = PageMode.Add Then
                        checkList.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        checkList.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If checkList.ReadOnly Then checkList.TabIndex = -1
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, checkList, ""))
                    Try
                        checkList.iValue = FieldValue
                    Catch ex As Exception
                    End Try
                    If Not hasfocus Then
                        checkList.FocusOnPageLoad(False) = True
                        hasfocus = True
                    End If
                Case "10" 'button
                    ' The button's caption is the field title, which is why no title cell was
                    ' added. Read-only buttons are greyed and leave the tab order. The button goes
                    ' into the cell directly, not through GetUpdatePanel.
                    Dim htmlButton As New iHtmlControls.iHtmlInputButton
                    htmlButton.ID = fid
                    htmlButton.Value = fname
                    If dataClassName <> "" Then htmlButton.Attributes("class") = dataClassName
                    If dataStyles <> "" Then htmlButton.Attributes("style") = dataStyles
                    If PgMode = PageMode.Add Then
                        htmlButton.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        htmlButton.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If htmlButton.ReadOnly Then
                        htmlButton.TabIndex = -1
                        htmlButton.Style("color") = "gray"
                    End If
                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    htmlButton.RegisterStartupScript(htmlButton.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    htmlButton.RegisterClientScriptBlock(htmlButton.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If
                    tmpCell.Controls.Add(htmlButton)
                Case "11"  'DataDlg查询
                    Dim SelForm As New iWebControls.iSelectForm
                    If codedf = "dh" Then SelForm.ReadOnly = True
                    SelForm.ID = fid
                    SelForm.Title = fname
                    SelForm.EnableViewState = False
                    If dataClassName <> "" Then SelForm.CssClass = dataClassName
                    If dataStyles <> "" Then
                        SelForm.cssStyle = dataStyles
                    End If
                    If PgMode = PageMode.Add Then
                        SelForm.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        SelForm.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If SelForm.ReadOnly Then SelForm.TabIndex = -1
                    SelForm.AllowNull = (AllowNull = "1")
                    SelForm.EnableViewState = False
                    SelForm.DataSchema = Gid
                    SelForm.FieldID = fid
                    SelForm.AutoPostBack = (isautopb = True)
                    If displayType = "textandvalue" Then
                        SelForm.DisplayType = iDisplayType.TextAndValue
                    ElseIf displayType = "onlyvalue" Then
                        SelForm.DisplayType = iDisplayType.OnlyValue
                    Else
                        SelForm.DisplayType = iDisplayType.OnlyText
                    End If
                    ' Parameters carries the current value of each field named in changeby as
                    ' &id=value pairs with URL-encoded values, skipping empty entries. Example:
                    ' changeby a,,b gives &a=…&b=…, with the values taken from GetValueFromTable.
                    Dim Parameters As String = ""
                    Dim changeByList As String = rsdr("changeby")
                    For Each cgby0 As String In Split(changeByList, ",")
                        If cgby0 <> "" Then
                            Parameters &= "&" & cgby0 & "=" & System.Web.HttpContext.Current.Server.UrlEncode(GetValueFromTable(cgby0))
                        End If
                    Next
                    ' ddlconditions is cleared so that, without MsgVal, GetFormLeftJoinText
                    ' receives an empty query.
                    ddlconditions = ""
                    ' Here MsgVal holds XML, not script. The first row of its RVOTHER table gives
                    ' the dialog size, the value and text fields, the join clause, the text
                    ' expression and the external table. The text expression defaults to
                    ' ExtbName.DataTextD, and the query becomes Select <text> From <this table>
                    ' <join clause>. Example: ExtbName e, DataTextD t, an empty DataTextL and join
                    ' clause J give Select e.t From <table> J. A missing RVOTHER table or row
                    ' makes these lookups throw.
                    If MsgVal <> "" Then
                        Dim dtSet As New DataSet
                        Dim sRead As New IO.StringReader(MsgVal)
                        dtSet.ReadXml(sRead, XmlReadMode.InferSchema)
                        Dim tWidth, tHeight As String
                        tWidth = dtSet.Tables("RVOTHER").Rows(0).Item("tWidth")
                        tHeight = dtSet.Tables("RVOTHER").Rows(0).Item("tHeight")
                        datavalued = dtSet.Tables("RVOTHER").Rows(0).Item("DataValueD")
                        datatextd = dtSet.Tables("RVOTHER").Rows(0).Item("DataTextD")
                        ddlconditions = dtSet.Tables("RVOTHER").Rows(0).Item("JoinConditions")
                        Dim datatextL As String = dtSet.Tables("RVOTHER").Rows(0).Item("DataTextL")
                        Dim extbname0 As String = dtSet.Tables("RVOTHER").Rows(0).Item("ExtbName")
                        If datatextL = "" Then datatextL = extbname0 & "." & datatextd
                        ddlconditions = "Select " & datatextL & " From " & TableName & " " & ddlconditions
                        dtSet.Dispose()
                        ' The dialog size is applied only when the values are numeric; otherwise
                        ' the control keeps its own size.
                        If IsNumeric(tWidth) Then SelForm.DialogWidth = tWidth
                        If IsNumeric(tHeight) Then SelForm.DialogHeight = tHeight
                    End If
                    SelForm.DataValueField = datavalued
                    SelForm.DataTextField = datatextd
                    SelForm.Parameters = Parameters
                    ' The shown text is resolved apart from the value, through
                    ' GetFormLeftJoinText, using the built query, this table's schema and the
                    ' posted values.
                    SelForm.Text = GetFormLeftJoinText(ddlconditions, TableName, ortTableSchema, FieldsAndValue, NewLoad)
                    ' Errors while setting the value or attaching the handler are ignored, so the
                    ' control is still added to the cell.
                    Try
                        If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                            SelForm.iValue = "~!@#%$^^(&*)"
                            AddHandler SelForm.iValueChanged, AddressOf Me.HandlePostBack
                        Else
                            SelForm.iValue = FieldValue
                        End If
                    Catch ex As Exception

                    End Try
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, SelForm, ""))
                    If Not hasfocus Then
                        SelForm.FocusOnPageLoad(False) = True
                        hasfocus = True
                    End If
                Case "12"  'DataDlg查询
                    Dim SelForm As New iWebControls.iDropDownInput
                    If codedf = "dh" Then SelForm.ReadOnly = True
                    SelForm.ID = fid
                    SelForm.Title = fname
                    SelForm.EnableViewState = False
                    If dataClassName <> "" Then SelForm.CssClass = dataClassName
                    If dataStyles <> "" Then
                        SelForm.cssStyle = dataStyles
                    End If
                    ' Width follows colspan: 1, 3 and 5 give 100, 300 and 500 pixels, and any
                    ' other span gets 100.
                    If colspan = 1 Then
                        SelForm.Width = Unit.Pixel(100)
                    ElseIf colspan = 3 Then
                        SelForm.Width = Unit.Pixel(300)
                    ElseIf colspan = 5 Then
                        SelForm.Width = Unit.Pixel(500)
                    Else
                        SelForm.Width = Unit.Pixel(100)
                    End If
                    If PgMode = PageMode.Add Then
                        SelForm.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        SelForm.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If SelForm.ReadOnly Then SelForm.TabIndex = -1
                    If AllowNull = "0" Then
                        SelForm.AllowNull = False
                    End If
                    If isautopb Then
                        SelForm.AutoPostBack = True
                    End If
                    If displayType = "textandvalue" Then
                        SelForm.DisplayType = iDisplayType.TextAndValue
                    ElseIf displayType = "onlyvalue" Then
                        SelForm.DisplayType = iDisplayType.OnlyValue
                    Else
                        SelForm.DisplayType = iDisplayType.OnlyText
                    End If
                    SelForm.Gid = Gid
                    SelForm.DataValueField = datavalued
                    SelForm.DataTextField = datatextd
                    SelForm.URL = "../common/QueryHandle.aspx"
                    ' FieldID carries the field id followed by the changeby values, in the same
                    ' &id=value form as the select form's Parameters; for example field f with
                    ' changeby a gives f&a=….
                    Dim fieldid As String
                    Dim changeByList As String = rsdr("changeby")
                    fieldid = fid
                    For Each cgby0 As String In Split(changeByList, ",")
                        If cgby0 <> "" Then
                            fieldid &= "&" & cgby0 & "=" & System.Web.HttpContext.Current.Server.UrlEncode(GetValueFromTable(cgby0))
                        End If
                    Next
                    SelForm.FieldID = fieldid
                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    SelForm.RegisterStartupScript(SelForm.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    SelForm.RegisterClientScriptBlock(SelForm.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If
                    ' The shown text comes from getControlText, which receives the datasource, the
                    ' external table, the value and text fields, and FieldValue.
                    SelForm.Text = getControlText(ddlconditions, extbname, datavalued, datatextd, FieldValue, FieldsAndValue, NewLoad)
                    Try
                        If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                            SelForm.iValue = "~!@#%$^^(&*)"
                            AddHandler SelForm.OnSelectedChange, AddressOf Me.HandlePostBack
                        Else
                            SelForm.iValue = FieldValue
                        End If
                    Catch ex As Exception
                    End Try
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, SelForm, ""))
                    If Not hasfocus Then
                        SelForm.FocusOnPageLoad(False) = True
                        hasfocus = True
                    End If
                ' 13 is a server button whose Click always goes to HandlePostBack, not only for
                ' the event target. It is added without GetUpdatePanel.
                Case "13"  '点击事件
                    Dim imageControl As New iWebControls.iButton
                    imageControl.ID = fid
                    imageControl.Text = fname
                    imageControl.EnableViewState = False
                    If colspan = 1 Then
                        imageControl.Width = Unit.Pixel(100)
                    ElseIf colspan = 3 Then
                        imageControl.Width = Unit.Pixel(300)
                    ElseIf colspan = 5 Then
                        imageControl.Width = Unit.Pixel(500)
                    Else
                        imageControl.Width = Unit.Pixel(100)
                    End If
                    If dataClassName <> "" Then imageControl.CssClass = dataClassName
                    If dataStyles <> "" Then
                        imageControl.Attributes("style") = dataStyles
                    End If
                    If PgMode = PageMode.Add Then
                        imageControl.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        imageControl.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If imageControl.ReadOnly Then imageControl.TabIndex = -1
                    AddHandler imageControl.Click, AddressOf Me.HandlePostBack
                    tmpCell.Controls.Add(imageControl)
                    ' hasfocus is set without focusing the button, so a button placed before any
                    ' input stops every later field from taking initial focus.
                    If Not hasfocus Then
                        hasfocus = True
                    End If
                Case "14" '仅用于图片
                    ' 14 pairs a hidden text box holding the value with a select button. The box
                    ' has zero width and display none, and the button opens the image preview.
                    Dim textBox As New iWebControls.iTextBox
                    textBox.ID = fid
                    textBox.Title = fname
                    textBox.EnableViewState = False
                    textBox.Attributes("style") = "display:none"
                    textBox.Width = Unit.Pixel(0)
                    textBox.AllowNull = (AllowNull = "1")
                    If LengthOfTableField <> -1 Then textBox.MaxLength = LengthOfTableField
                    Dim image As New iHtmlControls.iHtmlInputButton
                    image.Value = Utility.iMessage.GetString("imageSelect")
                    image.Attributes("style") = "Width:100px"
                    If dataClassName <> "" Then
                        image.Attributes("class") = dataClassName
                    End If
                    If dataStyles <> "" Then
                        ' A configured style replaces the default 100-pixel width rule rather than
                        ' adding to it.
                        image.Attributes("style") = dataStyles
                    End If
                    If PgMode = PageMode.Add Then
                        image.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        image.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If image.ReadOnly Then image.TabIndex = -1
                    ' MsgVal is overwritten with the button's onclick script. It calls the preview
                    ' function with the hidden box's ClientID and a QueryHandle.aspx URL carrying
                    ' gid, fid, the column length and an empty imagefilename, so a configured
                    ' MsgVal is not used for this type.
                    MsgVal = "BelnerenScript_WebControls_iImagePreView_Show('" & textBox.ClientID & "','../common/QueryHandle.aspx?gid=" & Gid & "&fid=" & fid & "&fieldlength=" & LengthOfTableField
                    MsgVal &= "&imagefilename=" & "');"
                    image.Attributes("onclick") = MsgVal
                    textBox.iValue = FieldValue
                    ' Wrap False keeps the hidden box and the button on one line.
                    tmpCell.Wrap = False
                    tmpCell.Controls.Add(textBox)
                    tmpCell.Controls.Add(image)
                    If Not hasfocus Then
                        textBox.FocusOnPageLoad(False) = True
                        hasfocus = True
                    End If
                Case "15"
                    Dim selDate As New iWebControls.iSelectDate
                    selDate.ID = fid
                    selDate.Title = fname
                    selDate.EnableViewState = False
                    If dataClassName <> "" Then selDate.CssClass = dataClassName
                    If dataStyles <> "" Then selDate.cssStyle = dataStyles
                    If PgMode = PageMode.Add Then
                        selDate.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        selDate.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If selDate.ReadOnly Then selDate.TabIndex = -1
                    selDate.AllowNull = (AllowNull = "1")
                    If isautopb Then
                        selDate.AutoPostBack = True
                    End If
                    ' Same postback rule as the other inputs, with its own fixed literal. Here the
                    ' value is set before MsgVal is registered.
                    If CStr(FieldsAndValue("__EVENTTARGET")) = fid Then
                        selDate.iValue = "9999/12/31"
                        AddHandler selDate.DateChanged, AddressOf Me.HandlePostBack
                    Else
                        selDate.iValue = FieldValue
                    End If
                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    selDate.RegisterStartupScript(selDate.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    selDate.RegisterClientScriptBlock(selDate.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, selDate, ""))
                    If Not hasfocus Then
                        selDate.FocusOnPageLoad(False) = True
                        hasfocus = True
                    End If
                Case "16"
                    ' 16 is an import button that takes MsgVal as its XmlSettings rather than as
                    ' script. Like the other button types it has no title and spans one extra
                    ' column.
                    Dim im As New iHtmlControls.iHtmlImportButton
                    im.DataSchema = Gid
                    im.FieldID = fid
                    im.ID = fid
                    im.Value = fname
                    im.Attributes("style") = "Width:100px"
                    If dataClassName <> "" Then
                        im.Attributes("class") = dataClassName
                    End If
                    If dataStyles <> "" Then
                        im.Attributes("style") = dataStyles
                    End If
                    If PgMode = PageMode.Add Then
                        im.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        im.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    If im.ReadOnly Then im.TabIndex = -1
                    If MsgVal <> "" Then im.XmlSettings = MsgVal
                    tmpCell.Wrap = False
                    tmpCell.Controls.Add(im)
                Case "17"
                    ' 17 is an HTML editor filling the full cell height. Class and style go on the
                    ' cell rather than the editor, while dataStyles is also passed as the editor's
                    ' cssStyle even when empty. It takes no initial focus.
                    Dim html As New iWebControls.iHtmlEditor
                    html.ID = fid
                    html.Title = fname
                    html.EnableViewState = False
                    html.BasePath = "~/common/iHtmlEditor/"
                    html.Height = Unit.Percentage(100)
                    html.cssStyle = dataStyles
                    If dataClassName <> "" Then
                        tmpCell.Attributes("class") = dataClassName
                    End If
                    If dataStyles <> "" Then
                        tmpCell.Attributes("style") = dataStyles
                    End If
                    If PgMode = PageMode.Add Then
                        html.ReadOnly = isdisable = "1"
                    ElseIf PgMode = PageMode.Edit Then
                        html.ReadOnly = isgroup = "1" Or ReadOnlyAdd = "1"
                    End If
                    html.iValue = FieldValue
                    If MsgVal <> "" Then
                        Dim sRead As New System.IO.StringReader(MsgVal)
                        Dim IsScript As Boolean = True
                        If Not sRead.ReadLine Is Nothing Then
                            Dim tmpValue As String = sRead.ReadLine
                            If Not tmpValue Is Nothing Then
                                If tmpValue.IndexOf("StartupScript") > (-1) Then
                                    html.RegisterStartupScript(html.ClientID & "_HDB_" & ForProperty, MsgVal)
                                Else
                                    html.RegisterClientScriptBlock(html.ClientID & "_HDB_" & ForProperty, MsgVal)
                                End If
                            End If
                        End If
                        sRead.Dispose()
                    End If
                    tmpCell.Controls.Add(GetUpdatePanel(fid, changeby, html, ""))
            End Select

            ' Fields flagged checkkey get a red asterisk in Add mode. They also get a startup
            ' script that, when the element with the field id changes, calls the key-check
            ' function for this gid. The script key joins the field id with _Check_Key, so a
            ' repeated registration for the same field is ignored.
            If checkkey = "1" And isDisplay = True And PgMode = PageMode.Add Then
                Dim tmpCellliteral As New System.Web.UI.WebControls.Literal
                tmpCellliteral.Text = "<font color='red'>*</font>"
                tmpCell.Controls.Add(tmpCellliteral)
                _Page.ClientScript.RegisterStartupScript(GetType(String), fid & "_Check_Key", "jsbase.addEvent(document.getElementById('" & fid & "'),""onchange"", function() { BelnerenScript_Web_WebControls_CheckKey('" & Gid & "') });", True)
            End If
        Next

        PrimaryKeyList = Nothing
        rsdr = Nothing

        ' The schema table is disposed only here because the select-form branch reads it inside
        ' the loop.
        ortTableSchema.Dispose()

        Dim headTdLength As Integer
        Dim FootTdLength As Integer


        ' After all fields, the last row is widened when its summed ColumnSpan falls short of the
        ' first row's. The shortfall is doubled, one is added, and the result replaces the span of
        ' the last cell. Example: a first row of 3 and a last row of 1 give the last cell a span
        ' of (3 - 1) * 2 + 1 = 5. With a single row nothing changes.
        If AreaTable.Rows.Count > 1 Then
            headTdLength = 0
            FootTdLength = 0
            For Each hc As TableCell In AreaTable.Rows(0).Cells
                headTdLength += hc.ColumnSpan
            Next

            Dim lastTr As TableRow = AreaTable.Rows(AreaTable.Rows.Count - 1)
            For Each hc As TableCell In lastTr.Cells
                FootTdLength += hc.ColumnSpan
            Next
            If headTdLength > FootTdLength Then
                With lastTr
                    .Cells(.Cells.Count - 1).ColumnSpan = (headTdLength - FootTdLength) * 2 + 1
                End With
            End If
        End If
        ' The returned string is always empty; the results are the rows added to AreaTable and the
        ' text appended to FormJason.
        Return ""
    End Function
End Class
