Imports Belneren.Web.UI.WebControls
Imports System.Data
Imports System.Text
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Security.Cryptography
Imports System.Drawing
Imports System.Web.Mail
Imports System.Collections.Specialized


Partial Public Class Hdb
    Implements IDisposable


#Region "public method"

    ''' <summary>
    ''' 查询生成临时查询的函数
    ''' </summary>
    Public Function GenerateInputTable() As Collections.Specialized.NameValueCollection

        ' oRow is declared outside the loop so that, in the two-fields-per-row layout, the second
        ' field of a pair adds its cells to the row the first field created. It is only reassigned
        ' when a displayed field starts a new row.
        Dim oRow As iTableRow
        Dim dtField As DataRow()
        ' Set once per field from the autopb column and read by every control branch below. It is
        ' recomputed on each iteration, so one field's setting never leaks into the next.
        Dim isOwnValue As Boolean
        ' Every one of these strings is overwritten from the current apfield row at the top of
        ' each iteration. Nothing read for one field survives into the next.
        Dim lvInputType, lvtitelString, lvDataSql, lvDefDataType, lvDefValue, _
        lvDefTable, lvDefTvText, lvDefTvValue, lvDDLconditions, lvIsDisplayQR, lvCodeQR, _
        lvisBlank, lvFieldtype, lvChangeByFields, _
        lvtitleClassNameg, lvtitleStylesg, lvdataClassNameg, lvdataStylesg, lvDisplayType As String
        Dim lvPrecision As String
        Dim lvAllowNull As String
        ' The page type for Pgid is used only to choose how many fields share a table row.
        Dim lvSearchType = ModularService.GetPageType(Pgid)
        Dim lvRequestForm As NameValueCollection
        ' On the first GET nothing is posted: the values handed in (headgrid: the address, as a drill-down
        ' link gives them) fill the fields that have no default. Once posted, the form.
        lvRequestForm = If(HttpContext.Current.Request.Form.Count = 0 AndAlso objRequestValue IsNot Nothing, objRequestValue, HttpContext.Current.Request.Form)
        Dim lvTableName As String
        Dim lvSeparator As String
        Dim lvMainTableName As String

        '定义两列查询
        Dim iRowCount As Integer = 0

        '定义每行查询数        
        Dim i As Integer
        ' The page type sets how many fields go in each row: two for the listed types, one
        ' otherwise.
        Select Case lvSearchType
            ' Worked example: page type "05" gives i = 2, so displayed fields pair up. A type not
            ' listed here or in the next case, such as "07", gives i = 1.
            Case "01", "02", "09", "15", "13", "16", "19", "05"
                i = 2
            ' Type "03" gets the same two-per-row layout as the list above. It is only kept as a
            ' separate case.
            Case "03"
                i = 2
            Case Else
                ' Any unlisted page type, including an empty one, falls here and gets one field
                ' per row.
                i = 1
        End Select
        ' A QU query window always uses one field per row, whatever the page type.
        If QueryWindowType = "QU" Then
            i = 1 '多选查询一行一个查询
        End If

        ' Holds __EVENTTARGET for the radio-list check. It is reset to an empty string for each
        ' radio field before the form is read.
        Dim lvChangeQueryIDHidden As String
        ' These control and cell variables are shared by all branches and all fields. Each branch
        ' assigns a fresh instance before using one, so no control object is reused between
        ' fields.
        Dim lvlabel As iLabel
        Dim lvTextBox_td As iTableCell
        Dim lvTextBoxleft_td As iTableCell
        Dim lvTextBoxright_td As iTableCell
        Dim lvTextBox As iTextBox
        Dim lvTextBoxEnd As iTextBox
        Dim lvCheckBox_td As iTableCell
        Dim lvCheckBox As iCheckBox
        Dim lvDropDownList_td As iTableCell
        Dim lvDropDownList As iDropDownList
        Dim lvDropDownInput As iDropDownInput
        Dim lvRadioButtonList As iRadioButtonList
        Dim lvSelectDate As iSelectDate
        Dim lvSelectDate_td As iTableCell
        Dim lvDropDownInput_td As iTableCell
        ' Cell that holds the "~" between the start and end text boxes of a range text field.
        Dim value_Between As iTableCell

        ' changeBy, changeByField and changeByWhere are used only to build the lookup query string
        ' of autocomplete inputs.
        Dim changeBy() As String
        Dim changeByField As String
        Dim changeByWhere As String

        ' lvRequestForm was captured before objRequestValue is replaced below. On a first GET it
        ' therefore still points at the values that were handed in, and those can still be read
        ' through it after the reset.
        lvMainTableName = ModularService.GetTableName(Gid)
        ' A new collection is created on each call.
        objRequestValue = New NameValueCollection

        ' Only fields flagged isquery='1' for this Gid are built. porder sets both the layout
        ' order and the order in which defaults are resolved.
        dtField = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "' and isquery='1'", "porder asc")

        ' Each field row goes through the same steps in order. Its settings are read, a default or
        ' posted value is resolved into RequestValue, the "end" key is dropped for non-range
        ' fields, and only then, if the field is displayed, its cells and controls are built.
        ' Hidden fields stop after the value steps but still contribute an entry to the returned
        ' collection.
        For Each drField As DataRow In dtField
            ' fid serves three purposes. It is the key in RequestValue, the key looked up in the
            ' posted form, and the ID given to the field's control. That is what lets a posted
            ' value come back under the same name on the next request.
            lvTableName = drField("fid")
            '定义取值方式
            lvInputType = drField("codeft")
            ' The resolved title is used for the label text, each control's Title and the
            ' TitleName attribute of the data cell.
            lvtitelString = iMessage.GetTitle(drField("titlekey1"), drField("fname"))
            ' How definedf is read depends on codedf. For "01", "02" and "06" it is an alternative
            ' lookup key, for "dc" it is a literal value, and for "ds" it is SQL. The autocomplete
            ' inputs additionally use it as a switch for whether to pre-fill.
            lvDefDataType = drField("definedf")
            lvDefTable = drField("EXTbName")
            ' codedf chooses the branch of the default Select Case below.
            lvDefValue = drField("codedf")
            lvDefTvText = drField("datatextd")
            lvDefTvValue = drField("datavalued")
            ' Only "1" shows the field. With any other value the field still gets its value
            ' resolved and returned, but no row, cells or row count.
            lvIsDisplayQR = drField("isdisplayqr")
            ' In the text and autocomplete branches, "02" builds a start/end range and "01", "08",
            ' "03" and "04" build a single input. The date picker branch treats everything other
            ' than "02" as a single picker.
            lvCodeQR = drField("CodeQR")
            ' DDLconditions is the input to GetRealSQL for drop-down and radio items, and to
            ' getControlText for autocomplete display text.
            lvDDLconditions = drField("DDLconditions")
            ' Passed only to the drop-down binding. The radio list is bound with an empty string
            ' instead.
            lvisBlank = drField("isblankD")
            ' GetFieldType turns this string into the item type that drives numeric/text rules and
            ' the date or month range script.
            lvFieldtype = drField("Fieldtype")
            ' autopb "1" makes the field's control post back as soon as it changes.
            If drField("autopb") = "1" Then
                isOwnValue = True
            Else
                isOwnValue = False
            End If
            ' A comma-separated list of other field IDs. It is passed to GetUpdatePanel for every
            ' wrapped control and, for autocomplete inputs, is split to build the lookup query
            ' string.
            lvChangeByFields = drField("changeby")
            ' The title and data class/style values are each applied only when non-empty, so an
            ' empty setting leaves the control's own default styling.
            lvtitleClassNameg = drField("titleClassNameg")
            lvtitleStylesg = drField("titleStylesg")
            lvdataClassNameg = drField("dataClassNameg")
            lvdataStylesg = drField("dataStylesg")
            ' DisplayType is upper-cased where it is used. It picks the checkbox value pair and
            ' the autocomplete display mode, and an unrecognised or empty value falls to each
            ' Select's Else.
            lvDisplayType = drField("DisplayType")

            ' The raw allownull value is kept as a string. Branches compare it to "0" for the blue
            ' label and to "0" or "1" for AllowNull, and the same string goes into the AllowEmpty
            ' attribute.
            lvAllowNull = drField("allownull")
            ' An empty allownull is treated as "1", so the field may be left blank.
            If lvAllowNull = "" Then lvAllowNull = "1"
            ' Precision and separator are used only when the text box item type is money or
            ' numeric.
            lvPrecision = drField("precision")
            lvSeparator = drField("separator")

            ' The source of the default depends on codedf. "01" reads the user profile, "02" and
            ' "06" read the posted form, and the date and time codes use the current date or time.
            ' "dc" uses definedf as a literal, and "ds" runs definedf as SQL. For the profile and
            ' form sources, a non-empty definedf names the key to read instead of the field ID.
            ' Start and end get the same default, except when read from the form.
            Select Case lvDefValue
                ' Example: with definedf empty and fid "abc", both "abc" and "endabc" get
                ' UserProfile.Items("abc"). With definedf "xyz", both get
                ' UserProfile.Items("xyz").
                Case "01"
                    If lvDefDataType = "" Then
                        RequestValue(lvTableName) = UserProfile.Items(lvTableName)
                        RequestValue("end" & lvTableName) = UserProfile.Items(lvTableName)
                    Else
                        RequestValue(lvTableName) = UserProfile.Items(lvDefDataType)
                        RequestValue("end" & lvTableName) = UserProfile.Items(lvDefDataType)
                    End If
                ' Unlike the profile case, the end value is read under its own key. With definedf
                ' "xyz", the start comes from form key "xyz" and the end from "endxyz". On a first
                ' GET the form here is the handed-in collection.
                Case "02", "06"
                    If lvDefDataType = "" Then
                        RequestValue(lvTableName) = lvRequestForm.Item(lvTableName)
                        RequestValue("end" & lvTableName) = lvRequestForm.Item("end" & lvTableName)
                    Else
                        RequestValue(lvTableName) = lvRequestForm.Item(lvDefDataType)
                        RequestValue("end" & lvTableName) = lvRequestForm.Item("end" & lvDefDataType)
                    End If
                ' Both bounds get today's value, so a date range initially spans a single day.
                Case "03" '系统日期
                    RequestValue(lvTableName) = Belneren.Web.Utility.iDateFunctions.Today()
                    RequestValue("end" & lvTableName) = Belneren.Web.Utility.iDateFunctions.Today()
                Case "07" '系统时间
                    RequestValue(lvTableName) = Belneren.Web.Utility.iDateFunctions.thisTime()
                    RequestValue("end" & lvTableName) = Belneren.Web.Utility.iDateFunctions.thisTime()
                ' Start and end both receive the same thisMonth value. The same pattern applies to
                ' the year case that follows.
                Case "04" '每月1号
                    RequestValue(lvTableName) = Belneren.Web.Utility.iDateFunctions.thisMonth()
                    RequestValue("end" & lvTableName) = Belneren.Web.Utility.iDateFunctions.thisMonth()
                Case "05" '每年第一天
                    RequestValue(lvTableName) = Belneren.Web.Utility.iDateFunctions.thisYear()
                    RequestValue("end" & lvTableName) = Belneren.Web.Utility.iDateFunctions.thisYear()
                ' Example: definedf "10" gives both the field and its end key the string "10".
                Case "dc" '常数
                    RequestValue(lvTableName) = lvDefDataType
                    RequestValue("end" & lvTableName) = lvDefDataType
                Case "ds" 'SQL语句具体到元素
                    ' The SQL default is evaluated against the values gathered so far. A field can
                    ' only use fields that come earlier in porder.
                    RequestValue(lvTableName) = GetSqlResult(lvDefDataType, RequestValue)
                    ' The end value is computed after the start has been stored. The SQL can
                    ' therefore see this field's own start value in RequestValue when it resolves
                    ' the end.
                    RequestValue("end" & lvTableName) = GetSqlResult(lvDefDataType, RequestValue)
                ' Any other codedf, including an empty one, reads the form under fid and "end" +
                ' fid, just as "02" does with an empty definedf.
                Case Else
                    RequestValue(lvTableName) = lvRequestForm.Item(lvTableName)
                    RequestValue("end" & lvTableName) = lvRequestForm.Item("end" & lvTableName)
            End Select

            ' Once anything has been posted, every displayed field takes its value from the form,
            ' replacing the default chosen above. Defaults therefore show only on the first load,
            ' while hidden fields keep them on every request. A displayed field missing from the
            ' post ends up as Nothing, not as its default.
            If HttpContext.Current.Request.Form.Count > 0 And lvIsDisplayQR = "1" Then
                RequestValue(lvTableName) = lvRequestForm.Item(lvTableName)
                RequestValue("end" & lvTableName) = lvRequestForm.Item("end" & lvTableName)
            End If

            If lvCodeQR <> "02" Then
                ' Only range fields (CodeQR "02") keep an "end" + field key. Every other field
                ' returns a single value under its field ID.
                RequestValue.Remove("end" & lvTableName)
            End If

            ' Hidden fields skip everything below. They add no row, do not advance iRowCount and
            ' register no handler.
            If lvIsDisplayQR = "1" Then
                If i = 2 Then  '如果是一行两列
                    ' Two fields share a row. A new row starts when the count of displayed fields
                    ' is even, so counts 0 and 1 share one row and counts 2 and 3 share the next.
                    ' oRow carries over from the previous iteration for the second field, so a row
                    ' must exist before the count goes odd.
                    If iRowCount Mod i = 0 Or iRowCount = 0 Then
                        oRow = New iTableRow
                        FormTable.Rows.Add(oRow)
                    End If
                    iRowCount += 1
                Else
                    ' In the one-per-row layout every displayed field gets its own row, even if
                    ' the branch below ends up adding no cells to it.
                    oRow = New iTableRow
                    FormTable.Rows.Add(oRow)
                End If

                ' label_td and label are used by the single text and single autocomplete branches.
                ' The other branches build their titles with lvlabel.
                Dim label_td As iTableCell
                Dim label As iLabel
                ' codeft chooses the control type: "01" text box, "02" checkbox, "03" drop-down,
                ' "04" radio list, "12" autocomplete input and "15" date picker. Any other code
                ' adds no cells, although a row may already have been created or counted for the
                ' field.
                Select Case lvInputType
                    Case "01" '输入方式：文本框   固话、邮编、email、手机、日期
                        ' For any other CodeQR no cells are added for the field, but it was still
                        ' counted for row pairing above.
                        If lvCodeQR = "01" Or lvCodeQR = "08" Or lvCodeQR = "03" Or lvCodeQR = "04" Then

                            ' Title cell. Its fore colour, not the label's, carries the
                            ' required-field colour.
                            label_td = New iTableCell
                            label = New iLabel
                            ' A blue label marks a required field.
                            If lvAllowNull = "0" Then
                                label_td.ForeColor = Color.Blue
                            End If
                            If lvtitleClassNameg <> "" Then
                                label.CssClass = lvtitleClassNameg
                            End If
                            If lvtitleStylesg <> "" Then
                                label.Attributes("style") = lvtitleStylesg
                            End If
                            ' The label shows the resolved title followed by a colon.
                            label.Text = lvtitelString & ":"

                            label_td.Controls.Add(label)
                            oRow.Cells.Add(label_td)

                            lvTextBox_td = New iTableCell
                            lvTextBox = New iTextBox
                            ' Each field takes four columns: a label cell plus this data cell
                            ' spanning three. A range field takes the same four, as label, start,
                            ' "~" and end. This keeps two fields per row aligned across eight
                            ' columns.
                            lvTextBox_td.ColumnSpan = 3
                            ' With autopb "1", a change to the text box posts the page back at
                            ' once.
                            If isOwnValue = True Then
                                lvTextBox.AutoPostBack = True
                            End If
                            ' The handler is attached only to the control named in __EVENTTARGET.
                            ' HandlePostBack then runs just for the field that caused the
                            ' postback.
                            If lvRequestForm("__EVENTTARGET") = lvTableName Then
                                AddHandler lvTextBox.TextChanged, AddressOf HandlePostBack
                            End If
                            ' Only "1" allows blank input. Any other value makes the field
                            ' required, but only "0" turns the label blue.
                            lvTextBox.AllowNull = (lvAllowNull = "1")
                            ' Title carries the same text as the label, without the colon.
                            lvTextBox.Title = lvtitelString
                            ' The item type must be set before the Select below, which reads it
                            ' back from the text box to decide which rules apply.
                            lvTextBox.ItemType = GetFieldType(lvFieldtype)
                            ' Numeric types take the configured precision and thousands separator.
                            ' Plain text blocks quote, percent, ampersand, hash, backslash and
                            ' double-quote characters.
                            Select Case lvTextBox.ItemType
                                ' Money and numeric types receive the configured precision string
                                ' as is. The separator is on only when the separator setting is
                                ' exactly "1".
                                Case iItemType.ItemIsMoney, iItemType.ItemIsNumeric, iItemType.ItemIsNumeric, iItemType.ItemIsNumeric
                                    lvTextBox.Precision = lvPrecision
                                    lvTextBox.HasSeparator = (lvSeparator = "1")
                                Case iItemType.ItemIsString
                                    ' ExcludeCharList makes the text box use the character list on
                                    ' the next line.
                                    lvTextBox.ExcludeCharType = ExcludeType.ExcludeCharList
                                    lvTextBox.ExcludeChars = "'%&#\"""
                            End Select
                            ' The ID equals fid, which is also what the __EVENTTARGET test above
                            ' compares against.
                            lvTextBox.ID = lvTableName
                            lvTextBox.Width = Unit.Pixel(100)
                            ' The value comes from the resolved RequestValue entry, so it shows
                            ' the default on the first load and the posted value once the form is
                            ' posted.
                            lvTextBox.iValue = RequestValue(lvTableName)
                            If lvdataClassNameg <> "" Then
                                lvTextBox.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                lvTextBox.Attributes("style") = lvdataStylesg
                            End If
                            ' The cell carries the control ID, input type, required flag and title
                            ' as attributes. Keep ControlID equal to the ID of the control inside
                            ' the cell.
                            lvTextBox_td.Attributes("ControlID") = lvTableName
                            ' ControlType records the input-type code (codeft), for example "01"
                            ' for this text box.
                            lvTextBox_td.Attributes("ControlType") = lvInputType
                            ' Query inputs always mark isPrimaryKey as "0".
                            lvTextBox_td.Attributes("isPrimaryKey") = "0"
                            ' AllowEmpty holds the normalised allownull, so an unset setting
                            ' appears here as "1".
                            lvTextBox_td.Attributes("AllowEmpty") = lvAllowNull
                            lvTextBox_td.Attributes("TitleName") = lvtitelString
                            ' The text box is not added to the cell directly. What is added is
                            ' whatever GetUpdatePanel returns for this field ID, its changeby list
                            ' and the text box.
                            lvTextBox_td.Controls.Add(GetUpdatePanel(lvTableName, lvChangeByFields, lvTextBox, ""))
                            oRow.Cells.Add(lvTextBox_td)

                        ElseIf lvCodeQR = "02" Then '范围日期
                            ' Title cell of a range text field. It gets the required-field colour,
                            ' and the "_tc_title" ID for date and month types.
                            lvTextBoxleft_td = New iTableCell
                            If lvAllowNull = "0" Then
                                lvTextBoxleft_td.ForeColor = Color.Blue
                            End If
                            ' lvlabel holds the range title, which is built with the localised
                            ' prefix below.
                            lvlabel = New iLabel
                            If lvtitleClassNameg <> "" Then
                                lvlabel.CssClass = lvtitleClassNameg
                            End If
                            If lvtitleStylesg <> "" Then
                                lvlabel.Attributes("style") = lvtitleStylesg
                            End If

                            ' A range label is prefixed with the localised "Titile_Between" text.
                            lvlabel.Text = iMessage.GetString("Titile_Between") & lvtitelString & ":"
                            ' GetFieldType is evaluated again here from the same Fieldtype string,
                            ' so it agrees with the item types set on the boxes below.
                            If GetFieldType(lvFieldtype) = iItemType.ItemIsDate Then
                                lvTextBoxleft_td.ID = lvTableName & "_tc_title"
                                ' The title cell gets a fixed "_tc_title" ID so the startup script
                                ' can find it. The script also receives the start and end control
                                ' IDs. Only date and month fields get the ID and the script.
                                oRow.Page.ClientScript.RegisterStartupScript(GetType(String), "x_" & lvTableName, "iDateBehavior(""" & lvTableName & "_tc_title"",""" & lvTableName & """,""end" & lvTableName & """).initial();" & vbCrLf, True)
                            ElseIf GetFieldType(lvFieldtype) = iItemType.ItemIsMonth Then
                                lvTextBoxleft_td.ID = lvTableName & "_tc_title"
                                ' Registration uses type String and key "x_" + fid.
                                ' ClientScriptManager keeps only the first script registered under
                                ' a given type and key.
                                oRow.Page.ClientScript.RegisterStartupScript(GetType(String), "x_" & lvTableName, "iMonthBehavior(""" & lvTableName & "_tc_title"",""" & lvTableName & """,""end" & lvTableName & """).initial();" & vbCrLf, True)
                            End If
                            lvTextBoxleft_td.Controls.Add(lvlabel)
                            oRow.Cells.Add(lvTextBoxleft_td)

                            lvTextBoxleft_td = New iTableCell
                            lvTextBoxright_td = New iTableCell
                            lvTextBox = New iTextBox
                            ' AutoPostBack is copied straight from isOwnValue. This has the same
                            ' effect as the If-blocks used by the other branches.
                            lvTextBox.AutoPostBack = isOwnValue
                            ' The start box gets the handler only when the posting control's name
                            ' is exactly fid. The end box is checked against "end" + fid further
                            ' down.
                            If lvRequestForm("__EVENTTARGET") = lvTableName Then
                                AddHandler lvTextBox.TextChanged, AddressOf HandlePostBack
                            End If
                            lvTextBox.AllowNull = (lvAllowNull = "1")
                            lvTextBox.Title = lvtitelString
                            ' The start box posts under fid and the end box under "end" + fid.
                            ' These are the two keys the default and form-override steps read.
                            lvTextBox.ID = lvTableName
                            lvTextBox.ItemType = GetFieldType(lvFieldtype)
                            lvTextBox.Width = Unit.Pixel(100)
                            ' The start box takes RequestValue(fid), the single-value key shared
                            ' with non-range fields.
                            lvTextBox.iValue = RequestValue(lvTableName)
                            If lvdataClassNameg <> "" Then
                                lvTextBox.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                lvTextBox.Attributes("style") = lvdataStylesg
                            End If
                            ' The range text boxes are added to their cells directly, not through
                            ' GetUpdatePanel.
                            lvTextBoxright_td.Controls.Add(lvTextBox)

                            ' The start box's cell carries ControlID fid, so each half of the
                            ' range can be identified separately.
                            lvTextBoxright_td.Attributes("ControlID") = lvTableName
                            lvTextBoxright_td.Attributes("ControlType") = lvInputType
                            lvTextBoxright_td.Attributes("isPrimaryKey") = "0"
                            lvTextBoxright_td.Attributes("AllowEmpty") = lvAllowNull
                            lvTextBoxright_td.Attributes("TitleName") = lvtitelString
                            oRow.Cells.Add(lvTextBoxright_td)

                            ' The "~" sits in its own cell. A range therefore uses four cells
                            ' (title, start, "~", end), as a single field does with its
                            ' three-column data cell.
                            value_Between = New iTableCell
                            value_Between.Text = "~"
                            oRow.Cells.Add(value_Between)

                            lvTextBoxright_td = New iTableCell
                            ' End box of the range. It is configured like the start box but under
                            ' the "end" + fid ID.
                            lvTextBoxEnd = New iTextBox
                            lvTextBoxEnd.AutoPostBack = isOwnValue
                            ' The handler is added only when the end box itself caused the
                            ' postback.
                            If lvRequestForm("__EVENTTARGET") = "end" & lvTableName Then
                                AddHandler lvTextBoxEnd.TextChanged, AddressOf HandlePostBack
                            End If
                            lvTextBoxEnd.AllowNull = (lvAllowNull = "1")
                            lvTextBoxEnd.Title = lvtitelString
                            lvTextBoxEnd.ItemType = GetFieldType(lvFieldtype)


                            ' Control IDs must equal the keys read from Request.Form: the field
                            ' ID, or "end" + field ID for the upper bound. The posted value is
                            ' found under that key on the next request.
                            lvTextBoxEnd.ID = "end" & lvTableName
                            lvTextBoxEnd.Width = Unit.Pixel(100)
                            If lvdataClassNameg <> "" Then
                                lvTextBoxEnd.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                lvTextBoxEnd.Attributes("style") = lvdataStylesg
                            End If
                            ' The "end" + fid entry still exists because this is a CodeQR "02"
                            ' field, so the Remove step above was skipped for it.
                            lvTextBoxEnd.iValue = RequestValue("end" & lvTableName)
                            ' The end box's cell carries its own ControlID, "end" + fid.
                            lvTextBoxright_td.Attributes("ControlID") = "end" & lvTableName
                            lvTextBoxright_td.Attributes("ControlType") = lvInputType
                            lvTextBoxright_td.Attributes("isPrimaryKey") = "0"
                            lvTextBoxright_td.Attributes("AllowEmpty") = lvAllowNull
                            lvTextBoxright_td.Attributes("TitleName") = lvtitelString

                            lvTextBoxright_td.Controls.Add(lvTextBoxEnd)
                            oRow.Cells.Add(lvTextBoxright_td)

                        End If
                    ' Checkbox branch. It builds a title cell and a three-column data cell,
                    ' whatever the CodeQR.
                    Case "02" '输入方式：复选框   布尔型查询
                        ' Title cell of the checkbox, coloured when allownull is "0".
                        lvCheckBox_td = New iTableCell

                        If lvAllowNull = "0" Then
                            lvCheckBox_td.ForeColor = Color.Blue
                        End If

                        lvlabel = New iLabel
                        If lvtitleClassNameg <> "" Then
                            lvlabel.CssClass = lvtitleClassNameg
                        End If
                        If lvtitleStylesg <> "" Then
                            lvlabel.Attributes("style") = lvtitleStylesg
                        End If
                        lvlabel.Text = lvtitelString & ":"
                        lvCheckBox_td.Controls.Add(lvlabel)
                        oRow.Cells.Add(lvCheckBox_td)

                        ' The data cell spans three columns to match the text box layout.
                        lvCheckBox_td = New iTableCell
                        lvCheckBox = New iCheckBox
                        lvCheckBox.ID = lvTableName
                        lvCheckBox_td.ColumnSpan = 3
                        If isOwnValue = True Then
                            lvCheckBox.AutoPostBack = True
                        End If
                        ' The CheckedChanged handler is added only when the checkbox posted the
                        ' page.
                        If lvRequestForm("__EVENTTARGET") = lvTableName Then
                            AddHandler lvCheckBox.CheckedChanged, AddressOf HandlePostBack
                        End If
                        ' The checkbox value is normalised to the pair the display type expects
                        ' before the box is checked from it. A posted "on" for a YESNO field
                        ' becomes "YES" and checks the box. An unchecked box posts nothing, so the
                        ' value becomes "NO". Types not listed store "1" or "0".
                        Select Case lvDisplayType.ToUpper
                            ' Example: a posted "on", "true", "1" or "y" (case ignored for the
                            ' words) becomes "Y". A value such as "yes" is not in this list, so it
                            ' becomes "N".
                            Case "YN"
                                lvCheckBox.ValueType = iValueType.YN
                                If LCase(RequestValue(lvTableName)) = "on" Or LCase(RequestValue(lvTableName)) = "true" _
                                Or RequestValue(lvTableName) = "1" Or LCase(RequestValue(lvTableName)) = "y" Then
                                    RequestValue(lvTableName) = "Y"
                                Else
                                    RequestValue(lvTableName) = "N"
                                End If
                            ' Under YESNO, "yes", "on", "true" and "1" give "YES". A bare "y" is
                            ' not accepted and gives "NO".
                            Case "YESNO"
                                lvCheckBox.ValueType = iValueType.YesNo
                                If LCase(RequestValue(lvTableName)) = "on" Or LCase(RequestValue(lvTableName)) = "true" _
                                Or RequestValue(lvTableName) = "1" Or LCase(RequestValue(lvTableName)) = "yes" Then
                                    RequestValue(lvTableName) = "YES"
                                Else
                                    RequestValue(lvTableName) = "NO"
                                End If
                            ' Under TRUEFALSE, "on", "true" or "1" give "TRUE". Anything else,
                            ' including Nothing, gives "FALSE".
                            Case "TRUEFALSE"
                                lvCheckBox.ValueType = iValueType.TrueFalse
                                If LCase(RequestValue(lvTableName)) = "on" Or LCase(RequestValue(lvTableName)) = "true" _
                                Or RequestValue(lvTableName) = "1" Or LCase(RequestValue(lvTableName)) = "true" Then
                                    RequestValue(lvTableName) = "TRUE"
                                Else
                                    RequestValue(lvTableName) = "FALSE"
                                End If
                            ' OPENCLOSE also accepts "open" as a checked value. Every other value
                            ' stores "CLOSE".
                            Case "OPENCLOSE"
                                lvCheckBox.ValueType = iValueType.OpenClose
                                If LCase(RequestValue(lvTableName)) = "on" Or LCase(RequestValue(lvTableName)) = "true" _
                                Or RequestValue(lvTableName) = "1" Or LCase(RequestValue(lvTableName)) = "open" Then
                                    RequestValue(lvTableName) = "OPEN"
                                Else
                                    RequestValue(lvTableName) = "CLOSE"
                                End If
                            ' ONOFF accepts "yes" besides "on", "true" and "1". Any other value
                            ' stores "OFF".
                            Case "ONOFF"
                                lvCheckBox.ValueType = iValueType.OnOff
                                If LCase(RequestValue(lvTableName)) = "on" Or LCase(RequestValue(lvTableName)) = "true" _
                                Or RequestValue(lvTableName) = "1" Or LCase(RequestValue(lvTableName)) = "yes" Then
                                    RequestValue(lvTableName) = "ON"
                                Else
                                    RequestValue(lvTableName) = "OFF"
                                End If
                            ' Any other DisplayType, including empty, stores "1" or "0". Only
                            ' "on", "true" and "1" count as checked.
                            Case Else
                                lvCheckBox.ValueType = iValueType.l0
                                If LCase(RequestValue(lvTableName)) = "on" Or LCase(RequestValue(lvTableName)) = "true" _
                                Or RequestValue(lvTableName) = "1" Then
                                    RequestValue(lvTableName) = "1"
                                Else
                                    RequestValue(lvTableName) = "0"
                                End If
                        End Select

                        ' Checked is true only for the "true" word of each pair, or "1". Anything
                        ' else leaves the box unchecked.
                        If Not RequestValue(lvTableName) Is Nothing Then
                            ' The stored word is upper-cased before matching. For example, a
                            ' stored "Yes" would still check the box.
                            Select Case RequestValue(lvTableName).ToUpper
                                Case "ON", "Y", "YES", "TRUE", "OPEN", "1"
                                    lvCheckBox.Checked = True
                                Case "OFF", "N", "NO", "FALSE", "CLOSE", "0"
                                    lvCheckBox.Checked = False
                                Case Else
                                    lvCheckBox.Checked = False
                            End Select
                        Else
                            lvCheckBox.Checked = False
                        End If

                        ' Like the text box, the checkbox is added through GetUpdatePanel, keyed
                        ' by fid and its changeby list.
                        lvCheckBox_td.Controls.Add(GetUpdatePanel(lvTableName, lvChangeByFields, lvCheckBox, ""))
                        lvCheckBox_td.Attributes("ControlID") = lvTableName
                        lvCheckBox_td.Attributes("ControlType") = lvInputType
                        lvCheckBox_td.Attributes("isPrimaryKey") = "0"
                        lvCheckBox_td.Attributes("AllowEmpty") = lvAllowNull
                        lvCheckBox_td.Attributes("TitleName") = lvtitelString
                        oRow.Cells.Add(lvCheckBox_td)
                    ' Drop-down branch. Its items come from SQL that is rebuilt on every request.
                    Case "03" '输入方式：下拉列表     枚举

                        ' Title cell of the drop-down, coloured when allownull is "0".
                        lvDropDownList_td = New iTableCell
                        lvlabel = New iLabel
                        If lvAllowNull = "0" Then
                            lvDropDownList_td.ForeColor = Color.Blue
                        End If
                        If lvtitleClassNameg <> "" Then
                            lvlabel.CssClass = lvtitleClassNameg
                        End If
                        If lvtitleStylesg <> "" Then
                            lvlabel.Attributes("style") = lvtitleStylesg
                        End If
                        lvlabel.Text = lvtitelString & ":"

                        lvDropDownList_td.Controls.Add(lvlabel)
                        oRow.Cells.Add(lvDropDownList_td)

                        lvDropDownList_td = New iTableCell
                        lvDropDownList = New iDropDownList
                        lvDropDownList_td.ColumnSpan = 3
                        If isOwnValue = True Then
                            lvDropDownList.AutoPostBack = True
                        End If
                        ' SelectedIndexChanged is wired only when the drop-down is the event
                        ' target.
                        If lvRequestForm("__EVENTTARGET") = lvTableName Then
                            AddHandler lvDropDownList.SelectedIndexChanged, AddressOf HandlePostBack
                        End If

                        ' The ID is set before binding and before the value is assigned, so the
                        ' posted value can be matched under fid.
                        lvDropDownList.ID = lvTableName
                        ' The item text and value columns come from datatextd and datavalued. They
                        ' must name columns returned by the built SQL.
                        lvDropDownList.DataTextField = lvDefTvText
                        lvDropDownList.DataValueField = lvDefTvValue
                        ' The item query is built from DDLconditions and the current form, so a
                        ' list can depend on other fields' posted values. isblankD is passed to
                        ' the binding.
                        lvDataSql = GetRealSQL(lvDDLconditions, NewLoad, FormTable, lvRequestForm)
                        lvDropDownList.DataBind(lvDataSql, lvisBlank)
                        ' The value is assigned after DataBind, so it is applied to the item list
                        ' just loaded.
                        lvDropDownList.iValue = RequestValue(lvTableName)
                        If lvdataClassNameg <> "" Then
                            lvDropDownList.CssClass = lvdataClassNameg
                        End If
                        If lvdataStylesg <> "" Then
                            lvDropDownList.Attributes("style") = lvdataStylesg
                        End If
                        lvDropDownList_td.Controls.Add(GetUpdatePanel(lvTableName, lvChangeByFields, lvDropDownList, ""))
                        lvDropDownList_td.Attributes("ControlID") = lvTableName
                        lvDropDownList_td.Attributes("ControlType") = lvInputType
                        lvDropDownList_td.Attributes("isPrimaryKey") = "0"
                        lvDropDownList_td.Attributes("AllowEmpty") = lvAllowNull
                        lvDropDownList_td.Attributes("TitleName") = lvtitelString
                        oRow.Cells.Add(lvDropDownList_td)

                    ' Radio-list branch. It reuses the drop-down cell variable and follows the
                    ' same title, bind and then set-value order.
                    Case "04" '输入方式：单选按钮

                        lvDropDownList_td = New iTableCell
                        lvlabel = New iLabel
                        If lvAllowNull = "0" Then
                            lvDropDownList_td.ForeColor = Color.Blue
                        End If
                        If lvtitleClassNameg <> "" Then
                            lvlabel.CssClass = lvtitleClassNameg
                        End If
                        If lvtitleStylesg <> "" Then
                            lvlabel.Attributes("style") = lvtitleStylesg
                        End If
                        lvlabel.Text = lvtitelString & ":"

                        lvDropDownList_td.Controls.Add(lvlabel)
                        oRow.Cells.Add(lvDropDownList_td)

                        lvDropDownList_td = New iTableCell
                        lvRadioButtonList = New iRadioButtonList
                        lvDropDownList_td.ColumnSpan = 3
                        If isOwnValue = True Then
                            lvRadioButtonList.AutoPostBack = True
                        End If
                        ' __EVENTTARGET may be missing. Its value is copied only when present, so
                        ' StartsWith below always runs on a string.
                        lvChangeQueryIDHidden = ""
                        If Not lvRequestForm("__EVENTTARGET") Is Nothing Then
                            lvChangeQueryIDHidden = lvRequestForm("__EVENTTARGET")
                        End If
                        ' A radio list posts back under its item names. These add "$" and the item
                        ' index to the list's ID, so this check matches on that prefix rather than
                        ' on equality.
                        If lvChangeQueryIDHidden.StartsWith(lvTableName & "$") Then
                            AddHandler lvRadioButtonList.SelectedIndexChanged, AddressOf HandlePostBack
                        End If

                        ' The radio list gets a fixed 10-point font before any configured class or
                        ' style is applied.
                        lvRadioButtonList.Font.Size = FontUnit.Point(10)
                        lvRadioButtonList.ID = lvTableName

                        ' Items are laid out horizontally.
                        lvRadioButtonList.RepeatDirection = RepeatDirection.Horizontal
                        lvRadioButtonList.DataTextField = lvDefTvText
                        lvRadioButtonList.DataValueField = lvDefTvValue
                        ' Items are built the same way as the drop-down's, through GetRealSQL on
                        ' DDLconditions and the current form.
                        lvDataSql = GetRealSQL(lvDDLconditions, NewLoad, FormTable, lvRequestForm)
                        ' The radio list is bound with an empty blank-item argument instead of
                        ' isblankD.
                        lvRadioButtonList.DataBind(lvDataSql, "")
                        ' The value is set after DataBind, so it selects among the items just
                        ' loaded.
                        lvRadioButtonList.iValue = RequestValue(lvTableName)
                        If lvdataClassNameg <> "" Then
                            lvRadioButtonList.CssClass = lvdataClassNameg
                        End If
                        If lvdataStylesg <> "" Then
                            lvRadioButtonList.Attributes("style") = lvdataStylesg
                        End If
                        lvDropDownList_td.Controls.Add(GetUpdatePanel(lvTableName, lvChangeByFields, lvRadioButtonList, ""))
                        lvDropDownList_td.Attributes("ControlID") = lvTableName
                        lvDropDownList_td.Attributes("ControlType") = lvInputType
                        lvDropDownList_td.Attributes("isPrimaryKey") = "0"
                        lvDropDownList_td.Attributes("AllowEmpty") = lvAllowNull
                        lvDropDownList_td.Attributes("TitleName") = lvtitelString
                        oRow.Cells.Add(lvDropDownList_td)

                    ' Autocomplete branch. It uses the same CodeQR split as the text box branch,
                    ' and any other CodeQR adds no cells.
                    Case "12" '输入方式：文本补全   做自动完成的文本框   固话、邮编、email、手机
                        If lvCodeQR = "01" Or lvCodeQR = "08" Or lvCodeQR = "03" Or lvCodeQR = "04" Then

                            ' Title cell of the single autocomplete input.
                            label_td = New iTableCell
                            label = New iLabel
                            If lvAllowNull = "0" Then
                                label_td.ForeColor = Color.Blue
                            End If
                            If lvtitleClassNameg <> "" Then
                                label.CssClass = lvtitleClassNameg
                            End If
                            If lvtitleStylesg <> "" Then
                                label.Attributes("style") = lvtitleStylesg
                            End If
                            label.Text = lvtitelString & ":"
                            label_td.Controls.Add(label)
                            oRow.Cells.Add(label_td)

                            ' The data cell spans three columns, as for the other single inputs.
                            lvDropDownInput_td = New iTableCell
                            lvDropDownInput = New iDropDownInput
                            lvDropDownInput_td.ColumnSpan = 3
                            If isOwnValue = True Then
                                lvDropDownInput.AutoPostBack = True
                            End If
                            If lvRequestForm("__EVENTTARGET") = lvTableName Then
                                AddHandler lvDropDownInput.OnSelectedChange, AddressOf HandlePostBack
                            End If
                            lvDropDownInput.ID = lvTableName
                            ' Only allownull "0" makes the autocomplete input required. By
                            ' contrast, a text box is required unless the value is exactly "1", so
                            ' a value such as "2" is optional here but required in a text box.
                            If lvAllowNull = "0" Then
                                lvDropDownInput.AllowNull = False
                            Else
                                lvDropDownInput.AllowNull = True
                            End If

                            lvDropDownInput.Title = lvtitelString
                            ' The autocomplete input is pre-filled only when definedf is set.
                            ' Otherwise its value and text start empty, even if a value was posted
                            ' for the field.
                            If lvDefDataType <> "" Then

                                lvDropDownInput.iValue = RequestValue(lvTableName)
                                ' getControlText looks up the display text for the stored value,
                                ' so the input can show a label rather than the raw value.
                                lvDropDownInput.Text = getControlText(lvDDLconditions, lvDefTable, lvDefTvValue, lvDefTvText, RequestValue(lvTableName), lvRequestForm, NewLoad)
                            Else

                                lvDropDownInput.iValue = ""
                                lvDropDownInput.Text = ""
                            End If
                            ' The display mode is chosen from the upper-cased DisplayType. Any
                            ' value other than ONLYVALUE or TEXTANDVALUE, including empty, shows
                            ' text only.
                            Select Case lvDisplayType.ToUpper
                                Case "ONLYVALUE"
                                    lvDropDownInput.DisplayType = iDisplayType.OnlyValue
                                Case "TEXTANDVALUE"
                                    lvDropDownInput.DisplayType = iDisplayType.TextAndValue
                                Case Else
                                    lvDropDownInput.DisplayType = iDisplayType.OnlyText
                            End Select
                            ' The input carries Gid as well as the lookup address, text/value
                            ' columns and FieldID set below.
                            lvDropDownInput.Gid = Gid
                            lvDropDownInput.DataTextField = lvDefTvText
                            lvDropDownInput.DataValueField = lvDefTvValue
                            ' All autocomplete inputs send their lookups to the same relative
                            ' handler page.
                            lvDropDownInput.URL = "../common/QueryHandle.aspx"

                            ' The changeby setting is read again from the row, so it holds the
                            ' same list as lvChangeByFields.
                            changeByWhere = CType(drField("changeby"), String)
                            changeByField = lvTableName
                            ' With an empty changeby, Split returns a single empty element, which
                            ' the loop skips. FieldID then becomes "fid&IsQueryInput=1".
                            changeBy = Split(changeByWhere, ",")
                            For Each field As String In changeBy
                                If field <> "" Then
                                    ' The lookup query string starts with this field's ID and
                                    ' appends each "changeby" field's current value, URL-encoded.
                                    ' For changeby "a,b" it becomes "fid&a=<a>&b=<b>", then
                                    ' "&IsQueryInput=1" is added. Empty entries, such as from a
                                    ' trailing comma, are skipped.
                                    changeByField = changeByField & "&" & field & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(field))
                                End If
                            Next
                            ' "IsQueryInput=1" is appended after the changeby pairs.
                            lvDropDownInput.FieldID = changeByField & "&IsQueryInput=1"

                            If lvdataClassNameg <> "" Then
                                lvDropDownInput.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                ' The autocomplete input takes its inline style through cssStyle
                                ' rather than through the style attribute.
                                lvDropDownInput.cssStyle = lvdataStylesg
                            End If
                            ' The single autocomplete input is wrapped by GetUpdatePanel under
                            ' fid, as the other single controls are.
                            lvDropDownInput_td.Controls.Add(GetUpdatePanel(lvTableName, lvChangeByFields, lvDropDownInput, ""))
                            lvDropDownInput_td.Attributes("ControlID") = lvTableName
                            lvDropDownInput_td.Attributes("ControlType") = lvInputType
                            lvDropDownInput_td.Attributes("isPrimaryKey") = "0"
                            lvDropDownInput_td.Attributes("AllowEmpty") = lvAllowNull
                            lvDropDownInput_td.Attributes("TitleName") = lvtitelString
                            oRow.Cells.Add(lvDropDownInput_td)

                        ElseIf lvCodeQR = "02" Then
                            ' Title cell of a range autocomplete field. Unlike range text and date
                            ' fields, it gets no "_tc_title" ID and registers no behaviour script.
                            lvDropDownInput_td = New iTableCell
                            lvlabel = New iLabel
                            If lvAllowNull = "0" Then
                                lvDropDownInput_td.ForeColor = Color.Blue
                            End If
                            If lvtitleClassNameg <> "" Then
                                lvlabel.CssClass = lvtitleClassNameg
                            End If
                            If lvtitleStylesg <> "" Then
                                lvlabel.Attributes("style") = lvtitleStylesg
                            End If
                            lvlabel.Text = iMessage.GetString("Titile_Between") & lvtitelString & ":"
                            lvDropDownInput_td.Controls.Add(lvlabel)
                            oRow.Cells.Add(lvDropDownInput_td)

                            ' The outer data cell spans three columns and holds the nested table
                            ' built below.
                            lvDropDownInput_td = New iTableCell
                            lvDropDownInput_td.ColumnSpan = 3
                            ' The start input, "~" and end input sit in a borderless nested table
                            ' with no padding or spacing, so together they fill the single
                            ' three-column data cell.
                            Dim tb_qujian As New Table
                            tb_qujian.BorderWidth = Unit.Pixel(0)
                            tb_qujian.CellPadding = 0
                            tb_qujian.CellSpacing = 0
                            ' The nested row is added to the nested table before its cells are
                            ' filled.
                            Dim tr_qujian As New TableRow
                            tb_qujian.Rows.Add(tr_qujian)
                            ' The first nested cell is a plain TableCell. The later ones are
                            ' iTableCells.
                            Dim td_qujian As New TableCell

                            ' Start input of the range. It takes ID fid, so its value and postback
                            ' use the same key as a single field.
                            lvDropDownInput = New iDropDownInput
                            If isOwnValue = True Then
                                lvDropDownInput.AutoPostBack = True
                            End If
                            lvDropDownInput.ID = lvTableName
                            ' This compares against the ID assigned on the line above, so the ID
                            ' must be set before this check for it to equal fid.
                            If lvRequestForm("__EVENTTARGET") = lvDropDownInput.ID Then
                                AddHandler lvDropDownInput.OnSelectedChange, AddressOf HandlePostBack
                            End If

                            If lvAllowNull = "0" Then
                                lvDropDownInput.AllowNull = False
                            Else
                                lvDropDownInput.AllowNull = True
                            End If

                            lvDropDownInput.Title = lvtitelString
                            ' The start input is pre-filled only when definedf is set. Otherwise
                            ' it starts empty.
                            If lvDefDataType <> "" Then

                                lvDropDownInput.iValue = RequestValue(lvTableName)
                                lvDropDownInput.Text = getControlText(lvDDLconditions, lvDefTable, lvDefTvValue, lvDefTvText, RequestValue(lvTableName), lvRequestForm, NewLoad)
                            Else

                                lvDropDownInput.iValue = ""
                                lvDropDownInput.Text = ""
                            End If
                            Select Case lvDisplayType.ToUpper
                                Case "ONLYVALUE"
                                    lvDropDownInput.DisplayType = iDisplayType.OnlyValue
                                Case "TEXTANDVALUE"
                                    lvDropDownInput.DisplayType = iDisplayType.TextAndValue
                                Case Else
                                    lvDropDownInput.DisplayType = iDisplayType.OnlyText
                            End Select
                            lvDropDownInput.Gid = Gid
                            lvDropDownInput.DataTextField = lvDefTvText
                            lvDropDownInput.DataValueField = lvDefTvValue
                            lvDropDownInput.URL = "../common/QueryHandle.aspx"

                            ' The start input's lookup query string is built exactly as for a
                            ' single autocomplete input.
                            changeByWhere = CType(drField("changeby"), String)
                            changeByField = lvTableName
                            changeBy = Split(changeByWhere, ",")
                            For Each field As String In changeBy
                                If field <> "" Then
                                    changeByField = changeByField & "&" & field & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(field))
                                End If
                            Next
                            lvDropDownInput.FieldID = changeByField & "&IsQueryInput=1"

                            If lvdataClassNameg <> "" Then
                                lvDropDownInput.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                lvDropDownInput.cssStyle = lvdataStylesg
                            End If

                            ' The start input's panel is keyed by fid, and its nested cell carries
                            ' the control ID as ControlID.
                            td_qujian.Controls.Add(GetUpdatePanel(lvTableName, lvChangeByFields, lvDropDownInput, ""))
                            td_qujian.Attributes("ControlID") = lvDropDownInput.ID
                            td_qujian.Attributes("ControlType") = lvInputType
                            td_qujian.Attributes("isPrimaryKey") = "0"
                            td_qujian.Attributes("AllowEmpty") = lvAllowNull
                            td_qujian.Attributes("TitleName") = lvtitelString
                            tr_qujian.Cells.Add(td_qujian)


                            ' The "~" separator is its own nested cell and holds a Literal.
                            td_qujian = New iTableCell
                            Dim lvLiteral1 As New System.Web.UI.WebControls.Literal
                            lvLiteral1.Text = "~"
                            td_qujian.Controls.Add(lvLiteral1)
                            tr_qujian.Cells.Add(td_qujian)


                            ' End input of the range. It is built into the third nested cell under
                            ' ID "end" + fid.
                            td_qujian = New iTableCell
                            lvDropDownInput = New iDropDownInput

                            ' The end cell spans one column within the nested row.
                            td_qujian.ColumnSpan = 1
                            If isOwnValue = True Then
                                lvDropDownInput.AutoPostBack = True
                            End If
                            ' The handler is wired only when the end input posted the page.
                            If lvRequestForm("__EVENTTARGET") = "end" & lvTableName Then
                                AddHandler lvDropDownInput.OnSelectedChange, AddressOf HandlePostBack
                            End If
                            lvDropDownInput.ID = "end" & lvTableName

                            If lvAllowNull = "0" Then
                                lvDropDownInput.AllowNull = False
                            Else
                                lvDropDownInput.AllowNull = True
                            End If

                            lvDropDownInput.Title = lvtitelString
                            If lvDefDataType <> "" Then

                                ' The end input reads the "end" + fid entry kept for range fields,
                                ' and only when definedf is set.
                                lvDropDownInput.iValue = RequestValue("end" & lvTableName)

                                ' The end input's display text is looked up from its own value,
                                ' not from the start value.
                                lvDropDownInput.Text = getControlText(lvDDLconditions, lvDefTable, lvDefTvValue, lvDefTvText, RequestValue("end" & lvTableName), lvRequestForm, NewLoad)
                            Else

                                lvDropDownInput.iValue = ""
                                lvDropDownInput.Text = ""
                            End If
                            Select Case lvDisplayType.ToUpper
                                Case "ONLYVALUE"
                                    lvDropDownInput.DisplayType = iDisplayType.OnlyValue
                                Case "TEXTANDVALUE"
                                    lvDropDownInput.DisplayType = iDisplayType.TextAndValue
                                Case Else
                                    lvDropDownInput.DisplayType = iDisplayType.OnlyText
                            End Select
                            lvDropDownInput.Gid = Gid
                            lvDropDownInput.DataTextField = lvDefTvText
                            lvDropDownInput.DataValueField = lvDefTvValue
                            lvDropDownInput.URL = "../common/QueryHandle.aspx"

                            ' The end input's FieldID still starts with fid, not "end" + fid, so
                            ' both halves send the same lookup query string.
                            changeByWhere = CType(drField("changeby"), String)
                            changeByField = lvTableName
                            changeBy = Split(changeByWhere, ",")
                            For Each field As String In changeBy
                                If field <> "" Then
                                    changeByField = changeByField & "&" & field & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(field))
                                End If
                            Next
                            lvDropDownInput.FieldID = changeByField & "&IsQueryInput=1"

                            If lvdataClassNameg <> "" Then
                                lvDropDownInput.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                lvDropDownInput.cssStyle = lvdataStylesg
                            End If
                            ' The end input's panel and cell are keyed by "end" + field ID,
                            ' matching its control ID.
                            td_qujian.Controls.Add(GetUpdatePanel("end" & lvTableName, lvChangeByFields, lvDropDownInput, ""))
                            td_qujian.Attributes("ControlID") = "end" & lvTableName
                            td_qujian.Attributes("ControlType") = lvInputType
                            td_qujian.Attributes("isPrimaryKey") = "0"
                            td_qujian.Attributes("AllowEmpty") = lvAllowNull
                            td_qujian.Attributes("TitleName") = lvtitelString
                            tr_qujian.Cells.Add(td_qujian)

                            ' The nested table is placed in the data cell, which is added as the
                            ' field's last cell.
                            lvDropDownInput_td.Controls.Add(tb_qujian)
                            oRow.Cells.Add(lvDropDownInput_td)

                        End If
                    ' Date picker branch. Range ("02") builds start and end pickers, and any other
                    ' CodeQR builds a single picker.
                    Case "15" '输入方式：日期控件（有图标）  日期 
                        If lvCodeQR = "02" Then
                            ' Title cell of a range date picker. It carries the "_tc_title" ID
                            ' that the registered script receives.
                            lvSelectDate_td = New iTableCell
                            lvlabel = New iLabel
                            If lvAllowNull = "0" Then
                                lvSelectDate_td.ForeColor = Color.Blue
                            End If
                            If lvtitleClassNameg <> "" Then
                                lvlabel.CssClass = lvtitleClassNameg
                            End If
                            If lvtitleStylesg <> "" Then
                                lvlabel.Attributes("style") = lvtitleStylesg
                            End If
                            lvlabel.Text = iMessage.GetString("Titile_Between") & lvtitelString & ":"
                            lvSelectDate_td.ID = lvTableName & "_tc_title"
                            ' The range date picker registers the same date behaviour script as a
                            ' range date text box, under the same "x_" + field key.
                            oRow.Page.ClientScript.RegisterStartupScript(GetType(String), "x_" & lvTableName, "iDateBehavior(""" & lvTableName & "_tc_title"",""" & lvTableName & """,""end" & lvTableName & """).initial();" & vbCrLf, True)
                            lvSelectDate_td.Controls.Add(lvlabel)
                            oRow.Cells.Add(lvSelectDate_td)

                            ' The data cell spans three columns and holds a borderless nested
                            ' table with the two pickers.
                            lvSelectDate_td = New iTableCell
                            lvSelectDate_td.ColumnSpan = 3
                            Dim tb_qujian As New Table
                            tb_qujian.BorderWidth = Unit.Pixel(0)
                            tb_qujian.CellPadding = 0
                            tb_qujian.CellSpacing = 0
                            ' In this branch the nested row is added to the nested table only
                            ' after all three of its cells are filled.
                            Dim tr_qujian As New TableRow

                            Dim td_qujian As New iTableCell


                            ' Start picker under ID fid, holding the start value.
                            lvSelectDate = New iSelectDate
                            If isOwnValue = True Then
                                lvSelectDate.AutoPostBack = True
                            End If
                            If lvRequestForm("__EVENTTARGET") = lvTableName Then
                                ' DateChanged is wired only when the start picker posted the page.
                                AddHandler lvSelectDate.DateChanged, AddressOf HandlePostBack
                            End If
                            lvSelectDate.Font.Size = FontUnit.Point(10)
                            lvSelectDate.ID = lvTableName
                            ' For the start picker, only allownull "0" makes it required. The end
                            ' picker below allows blanks only for "1", so with a value such as "2"
                            ' the start is optional and the end is required.
                            If lvAllowNull = "0" Then
                                lvSelectDate.AllowNull = False
                            Else
                                lvSelectDate.AllowNull = True
                            End If
                            lvSelectDate.Title = lvtitelString
                            ' The start picker shows RequestValue(fid), which is either the
                            ' default or the posted value.
                            lvSelectDate.iValue = RequestValue(lvTableName)
                            If lvdataClassNameg <> "" Then
                                lvSelectDate.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                lvSelectDate.cssStyle = lvdataStylesg
                            End If
                            ' The start picker is wrapped by GetUpdatePanel under fid, and its
                            ' cell records ControlID fid.
                            td_qujian.Controls.Add(GetUpdatePanel(lvTableName, lvChangeByFields, lvSelectDate, ""))
                            td_qujian.Attributes("ControlID") = lvTableName
                            td_qujian.Attributes("ControlType") = lvInputType
                            td_qujian.Attributes("isPrimaryKey") = "0"
                            td_qujian.Attributes("AllowEmpty") = lvAllowNull
                            td_qujian.Attributes("TitleName") = lvtitelString
                            tr_qujian.Cells.Add(td_qujian)

                            ' The "~" separator is set as the cell's Text rather than through a
                            ' Literal.
                            td_qujian = New iTableCell
                            td_qujian.Text = "~"
                            tr_qujian.Cells.Add(td_qujian)

                            td_qujian = New iTableCell
                            ' End picker. Its ID, value key, handler check and panel key all use
                            ' "end" + fid.
                            lvSelectDate = New iSelectDate
                            If isOwnValue = True Then
                                lvSelectDate.AutoPostBack = True
                            End If
                            If lvRequestForm("__EVENTTARGET") = "end" & lvTableName Then
                                AddHandler lvSelectDate.DateChanged, AddressOf HandlePostBack
                            End If
                            lvSelectDate.Font.Size = FontUnit.Point(10)
                            ' The ID "end" + fid is the form key from which the end value is read
                            ' back on the next request.
                            lvSelectDate.ID = "end" & lvTableName
                            lvSelectDate.AllowNull = (lvAllowNull = "1")
                            lvSelectDate.Title = lvtitelString
                            ' The end picker shows the "end" + fid entry kept for range fields.
                            lvSelectDate.iValue = RequestValue("end" & lvTableName)
                            If lvdataClassNameg <> "" Then
                                lvSelectDate.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                lvSelectDate.cssStyle = lvdataStylesg
                            End If
                            ' The end date picker's panel and cell use "end" + field ID, matching
                            ' its control ID.
                            td_qujian.Controls.Add(GetUpdatePanel("end" & lvTableName, lvChangeByFields, lvSelectDate, ""))
                            td_qujian.Attributes("ControlID") = "end" & lvTableName
                            td_qujian.Attributes("ControlType") = lvInputType
                            td_qujian.Attributes("isPrimaryKey") = "0"
                            td_qujian.Attributes("AllowEmpty") = lvAllowNull
                            td_qujian.Attributes("TitleName") = lvtitelString
                            tr_qujian.Cells.Add(td_qujian)

                            ' The filled nested row is added to the nested table, and the table is
                            ' then placed into the three-column data cell.
                            tb_qujian.Rows.Add(tr_qujian)
                            lvSelectDate_td.Controls.Add(tb_qujian)
                            oRow.Cells.Add(lvSelectDate_td)

                        Else
                            '日期控件
                            lvSelectDate_td = New iTableCell
                            ' Single date picker title. It has no "_tc_title" ID and no script.
                            lvlabel = New iLabel
                            If lvAllowNull = "0" Then
                                lvSelectDate_td.ForeColor = Color.Blue
                            End If
                            If lvtitleClassNameg <> "" Then
                                lvlabel.CssClass = lvtitleClassNameg
                            End If
                            If lvtitleStylesg <> "" Then
                                lvlabel.Attributes("style") = lvtitleStylesg
                            End If
                            lvlabel.Text = lvtitelString & ":"
                            lvSelectDate_td.Controls.Add(lvlabel)
                            oRow.Cells.Add(lvSelectDate_td)

                            ' The single picker's data cell spans three columns, like the other
                            ' single inputs.
                            lvSelectDate_td = New iTableCell
                            lvSelectDate = New iSelectDate
                            lvSelectDate_td.ColumnSpan = 3
                            If isOwnValue = True Then
                                lvSelectDate.AutoPostBack = True
                            End If
                            If lvRequestForm("__EVENTTARGET") = lvTableName Then
                                AddHandler lvSelectDate.DateChanged, AddressOf HandlePostBack
                            End If
                            ' The single picker uses the same 10-point font as the range pickers.
                            lvSelectDate.Font.Size = FontUnit.Point(10)
                            lvSelectDate.ID = lvTableName
                            If lvAllowNull = "0" Then
                                lvSelectDate.AllowNull = False
                            Else
                                lvSelectDate.AllowNull = True
                            End If
                            lvSelectDate.Title = lvtitelString
                            ' The picker shows the resolved value for fid.
                            lvSelectDate.iValue = RequestValue(lvTableName)
                            If lvdataClassNameg <> "" Then
                                lvSelectDate.CssClass = lvdataClassNameg
                            End If
                            If lvdataStylesg <> "" Then
                                lvSelectDate.cssStyle = lvdataStylesg
                            End If
                            ' The single picker is wrapped by GetUpdatePanel under fid before its
                            ' cell attributes are set.
                            lvSelectDate_td.Controls.Add(GetUpdatePanel(lvTableName, lvChangeByFields, lvSelectDate, ""))
                            lvSelectDate_td.Attributes("ControlID") = lvTableName
                            lvSelectDate_td.Attributes("ControlType") = lvInputType
                            lvSelectDate_td.Attributes("isPrimaryKey") = "0"
                            lvSelectDate_td.Attributes("AllowEmpty") = lvAllowNull
                            lvSelectDate_td.Attributes("TitleName") = lvtitelString
                            ' Adding this cell completes the field. The loop then moves on to the
                            ' next field in porder, and the collection is returned after the last
                            ' one.
                            oRow.Cells.Add(lvSelectDate_td)

                        End If
                End Select
            End If
        Next
        ' The returned collection holds one entry per field under its field ID, plus "end" + field
        ' ID for range fields. The checkbox entries hold their normalised words.
        Return RequestValue
    End Function
#End Region
End Class
