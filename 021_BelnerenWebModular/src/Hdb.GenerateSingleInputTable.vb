' Builds the query-input area of a page from configuration rows and returns the value resolved for
' each query field. Rows from "apfieldquery" matching the current Gid with isquery='1' are read in
' "porderg" order. Each row's value is first taken from its configured source, then replaced by
' the posted form value when the field is displayed. Displayed fields get a title cell and an
' input control laid into FormTable rows of at most eight columns. Shared class state (FormTable,
' RequestValue, Gid, Pgid, NewLoad, UserProfile) links this method to its helpers, and the control
' named by "__EVENTTARGET" gets HandlePostBackQuery attached instead of its stored value.
Imports System.Collections.Specialized
Imports System.Web
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls.iTextBox
Imports Belneren.Web.UI.WebControls.iDropDownInput
Imports Belneren.Web.UI.WebControls.iCheckBox
Imports Belneren.Web.UI.WebControls.iCheckBoxList
Imports Belneren.Web.UI.WebControls.iSelectDate
Imports Belneren.Web.UI.WebControls.iRadioButtonList
Imports Belneren.Web.UI.WebControls.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports Belneren.Web.UI.WebControls.iHtmlEditor
Imports Belneren.Web.UI.WebControls.iLabel
Imports Belneren.Web.Business

Partial Public Class Hdb
    Implements IDisposable
    ''' <summary>
    ''' Returns RequestValue after it has been filled for every configured query field, including
    ''' fields that are not displayed. Rows are handled in "porderg" order, so a field whose value
    ''' comes from SQL ("ds") can use values already resolved for earlier rows.
    ''' </summary>
    Public Function GenerateSingleInputTable() As NameValueCollection
        '普通查询页面生成GenerateInputTable
        Dim RequestForm As NameValueCollection = HttpContext.Current.Request.Form

        Dim objrow As Belneren.Web.UI.WebControls.iTableRow = Nothing
        ' Column budget per table row. Each displayed field uses one title cell plus a data cell
        ' spanning "colspan" columns, so it takes colspan + 1 columns.
        Dim sMaxColumns As Integer = 8
        ' Running count of columns used in the current row. It is reset when a new row is started.
        Dim iColumnNum As Integer = 0
        Dim blnAutoPostBack As Boolean
        Dim sType As String
        Dim sControlID As String
        Dim changeValue As String
        Dim sdfs() As DataRow
        Dim drrow As DataRow
        Dim titlename As String
        Dim sdatatextd As String
        Dim sdatavalued As String
        Dim sDefinedF As String
        Dim sDataLinkField As String
        Dim sCodeDF As String
        Dim sisdisplayqr As String
        Dim sCodeQR As String
        Dim sDDLconditions As String
        Dim sisblankD As String
        Dim sFieldtype As String
        Dim sErrmsg As String
        Dim sForProperty As String
        Dim sSeparator As String
        Dim intColspan As String
        Dim intAllowEmpty As String
        Dim sTitleClassName As String
        Dim sTitleStyles As String
        Dim sDataClassName As String
        Dim sDataStyles As String
        Dim sDisplayType As String
        Dim sMsgVal As String
        Dim sPrecision As String

        ' objRequestValue starts as an empty collection on every call, so nothing carries over
        ' from an earlier build.
        objRequestValue = New NameValueCollection
        ''取出查询字段数据
        sdfs = Belneren.Web.DataAccess.iXmlProvider.SelectRecordsRunTime("apfieldquery", Pgid, "gid='" & Gid & "' and isquery='1'", "porderg asc")
        ' Each row is one query field. "fid" becomes both the key in RequestValue and the control
        ' ID, so two rows with the same fid share one value slot.
        For Each drrow In sdfs '数据字段循环
            sControlID = drrow("fid")
            sType = drrow("codeft")
            titlename = iMessage.GetTitle(drrow("titlekey1"), drrow("fname"))
            sDefinedF = drrow("definedf")
            sDataLinkField = drrow("EXTbName")
            sCodeDF = drrow("codedf")
            sdatatextd = drrow("datatextd")
            sdatavalued = drrow("datavalued")
            sisdisplayqr = drrow("isdisplayqr")
            sCodeQR = drrow("CodeQR")
            sDDLconditions = drrow("DDLconditions")
            sisblankD = drrow("isblankD")
            sFieldtype = drrow("Fieldtype")
            ' Only the exact text "1" turns on auto-postback. Any other value leaves it off.
            If drrow("autopb") = "1" Then
                blnAutoPostBack = True
            Else
                blnAutoPostBack = False
            End If
            changeValue = drrow("changeby")
            sTitleClassName = drrow("titleClassName")
            sTitleStyles = drrow("titleStyles")
            sDataClassName = drrow("dataClassName")
            sDataStyles = drrow("dataStyles")
            sDisplayType = drrow("DisplayType")
            intColspan = drrow("colspan")
            intAllowEmpty = drrow("allownull")
            ' An empty "allownull" is read as "1", so fields are optional unless a row sets "0". A
            ' value of "0" later colours the title blue and sets AllowNull to False on controls
            ' that support it.
            If intAllowEmpty = "" Then
                intAllowEmpty = "1"
            End If
            sPrecision = drrow("precision")
            sSeparator = drrow("separator")
            ' Only "msgtext" is guarded against DBNull. An empty result later skips the client
            ' date and month behaviour scripts.
            sMsgVal = If(IsDBNull(drrow("msgtext")), "", drrow("msgtext"))
            sForProperty = drrow("forproperty")
            sErrmsg = drrow("msgval")

            ' Chooses where the field's initial value comes from. "definedf", when not empty,
            ' names the source key to use instead of the field's own "fid".
            Select Case sCodeDF
                Case "01" '来自当前用户
                    If sDefinedF = "" Then
                        ' With codedf "01" and no definedf, the user profile is read under the
                        ' same name as the field. For example, fid "dept" reads
                        ' UserProfile.Items("dept").
                        RequestValue(sControlID) = UserProfile.Items(sControlID)
                    Else
                        RequestValue(sControlID) = UserProfile.Items(sDefinedF)
                    End If
                ' Codes "02" and "06" both read the posted form, so on a request with no posted
                ' form the value is whatever the collection returns for a missing key.
                Case "02", "06" '来自URL， 来自参数
                    If sDefinedF = "" Then
                        RequestValue(sControlID) = RequestForm(sControlID)
                    Else
                        RequestValue(sControlID) = RequestForm(sDefinedF)
                    End If
                Case "03" '当前日期
                    RequestValue(sControlID) = iDateFunctions.Today()
                Case "07" '当前时间
                    RequestValue(sControlID) = iDateFunctions.thisTime()
                Case "04" '本月 
                    RequestValue(sControlID) = iDateFunctions.thisMonth()
                Case "05" '本年 
                    RequestValue(sControlID) = iDateFunctions.thisYear()
                ' With "dc", the text in definedf itself becomes the value.
                Case "dc" '源对象数据库
                    RequestValue(sControlID) = sDefinedF
                ' With "ds", definedf is passed to GetSqlResult together with the collection being
                ' built, so values of rows already processed are available to it.
                Case "ds" '源对象SQL
                    RequestValue(sControlID) = GetSqlResult(sDefinedF, RequestValue)
                ' Any other code, including an empty one, reads the posted form under the field's
                ' own ID.
                Case Else '直接来自参数或表单
                    RequestValue(sControlID) = RequestForm(sControlID)
            End Select

            ' When a form was posted and the field is shown, the user's entry replaces the
            ' configured value. Hidden fields (isdisplayqr not "1") keep their configured value on
            ' every request.
            If RequestForm.Count > 0 And sisdisplayqr = "1" Then
                ' Type "16" (check-box list) posts its selection under "<fid>_Value" rather than
                ' under the field ID.
                If sType = "16" Then
                    RequestValue(sControlID) = RequestForm(sControlID & "_Value")
                Else
                    RequestValue(sControlID) = RequestForm(sControlID)
                End If
            End If

            ' Only displayed fields take table space and get controls. Hidden ones contribute a
            ' value to RequestValue and nothing else.
            If sisdisplayqr = "1" Then
                ' intColspan is text from the row and is converted to a number by the addition.
                ' For example, colspan "1" adds 2 columns: one title cell and a one-column data
                ' cell.
                iColumnNum += intColspan + 1
                ' Overflow means the field does not fit in the current row, so the row is closed
                ' and the field starts a new one.
                If iColumnNum > sMaxColumns Or iColumnNum = 0 Then
                    If iColumnNum > sMaxColumns Then
                        ' Pads the closed row with empty cells up to eight columns. For example,
                        ' with colspan "2" each field takes 3 columns, and the third field brings
                        ' the count to 9. The loop then runs 8 - (9 - 2 - 1) = 2 times, filling
                        ' columns 7 and 8. With colspan "1", the fifth field gives 10 and 8 - 8 =
                        ' 0, so no padding is added.
                        For i = 1 To sMaxColumns - (iColumnNum - intColspan - 1)
                            Dim cell As New Belneren.Web.UI.WebControls.iTableCell
                            objrow.Cells.Add(cell)
                        Next
                    End If
                    ' The new row restarts the count with only the current field's columns.
                    ' Padding happens only when a row overflows, so the last row is left as it is.
                    objrow = New Belneren.Web.UI.WebControls.iTableRow
                    FormTable.Rows.Add(objrow)
                    iColumnNum = 0
                    iColumnNum += intColspan + 1
                End If
                ' Creates the first row on the first displayed field, when no overflow has
                ' happened yet.
                If objrow Is Nothing Then
                    objrow = New Belneren.Web.UI.WebControls.iTableRow
                    FormTable.Rows.Add(objrow)
                End If

                ' "codeft" picks the control kind. Every handled kind adds a title cell followed
                ' by a data cell spanning colspan, and a code not listed here adds no cells even
                ' though its columns were counted.
                Select Case sType
                    Case "01" 'textbox
                        Dim cl As New Belneren.Web.UI.WebControls.iTableCell
                        Dim lbl As New Belneren.Web.UI.WebControls.iLabel
                        ' Required fields (allownull "0") get a blue title cell.
                        If intAllowEmpty = "0" Then
                            cl.ForeColor = System.Drawing.Color.Blue
                        End If

                        If Not sTitleClassName = "" Then lbl.CssClass = sTitleClassName
                        If Not sTitleStyles = "" Then lbl.Attributes("style") = sTitleStyles
                        lbl.Text = titlename

                        ' A fixed ID on the title cell lets the date and month behaviour scripts
                        ' below find it as "<fid>_tc_title".
                        cl.ID = sControlID & "_tc_title"

                        ' A behaviour script is registered only when the row has message text. It
                        ' is keyed on String and "<fid>_tc_tx", so ClientScriptManager registers
                        ' it once per field ID per page.
                        If Not String.IsNullOrEmpty(sMsgVal) Then
                            ' Only date and month field types get a behaviour script. Other
                            ' text-box types ignore msgtext.
                            If GetFieldType(sFieldtype) = iItemType.ItemIsDate Then
                                Me.FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), sControlID & "_tc_tx", "iDateBehavior(""" & sControlID & "_tc_title"",""" & sControlID & """,""" & sMsgVal & """).initial();", True)
                            ElseIf GetFieldType(sFieldtype) = iItemType.ItemIsMonth Then
                                Me.FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), sControlID & "_tc_tx", "iMonthBehavior(""" & sControlID & "_tc_title"",""" & sControlID & """,""" & sMsgVal & """).initial();", True)
                            End If
                        End If


                        cl.Controls.Add(lbl)
                        objrow.Cells.Add(cl)

                        Dim c2 As New Belneren.Web.UI.WebControls.iTableCell
                        Dim tb As New Belneren.Web.UI.WebControls.iTextBox
                        ' The data cell spans the configured number of columns, which matches the
                        ' colspan + 1 counted in the layout step.
                        c2.ColumnSpan = intColspan
                        If blnAutoPostBack = True Then
                            tb.AutoPostBack = True
                        End If
                        ' "__EVENTTARGET" names the control that caused the postback. For that
                        ' control, the box gets a fixed marker value instead of the request value,
                        ' and TextChanged is routed to HandlePostBackQuery.
                        If RequestForm("__EVENTTARGET") = sControlID Then
                            tb.iValue = "~!@#%$^^(&*)"
                            AddHandler tb.TextChanged, AddressOf HandlePostBackQuery
                        Else
                            tb.iValue = RequestValue(sControlID)
                        End If
                        ' Every query text box has a fixed width of 100 pixels, whatever its type.
                        tb.Width = Unit.Pixel(100)
                        If intAllowEmpty = "0" Then
                            tb.AllowNull = False
                        Else
                            tb.AllowNull = True
                        End If

                        tb.Title = titlename
                        ' GetFieldType turns the row's "Fieldtype" into the item type that drives
                        ' the box's input handling.
                        tb.ItemType = GetFieldType(sFieldtype)
                        ' Precision and the thousands-separator flag apply only to integer,
                        ' numeric and money boxes. The separator is on only when "separator" is
                        ' exactly "1".
                        Select Case tb.ItemType
                            Case iItemType.ItemIsInt, iItemType.ItemIsNumeric, iItemType.ItemIsMoney, iItemType.ItemIsNumeric
                                tb.Precision = sPrecision
                                tb.HasSeparator = (sSeparator = "1")
                        End Select

                        tb.ID = sControlID
                        If Not sDataClassName = "" Then
                            tb.CssClass = sDataClassName
                        End If
                        If Not sDataStyles = "" Then
                            tb.Attributes("style") = sDataStyles
                        End If

                        ' "msgval" holds script text that is registered on the control. Its first
                        ' line is read and discarded, and its second line decides how the whole
                        ' text is registered.
                        If Not sErrmsg = "" Then
                            Dim sr As New StringReader(sErrmsg)
                            Dim firstScript As Boolean = True
                            Dim sresp As String
                            ' Text with fewer than two lines registers nothing, because the second
                            ' ReadLine returns Nothing.
                            If sr.ReadLine() IsNot Nothing Then
                                sresp = sr.ReadLine()
                                If Not sresp Is Nothing Then
                                    ' If the second line mentions "StartupScript", the whole text
                                    ' becomes a startup script. Otherwise it becomes a client
                                    ' script block. Both are keyed on
                                    ' "<clientID>_HDB_<forproperty>".
                                    If sresp.IndexOf("StartupScript") > -1 Then
                                        tb.RegisterStartupScript(tb.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    Else
                                        tb.RegisterClientScriptBlock(tb.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    End If
                                End If
                            End If
                        End If

                        ' These attributes are written onto the data cell, so each cell carries
                        ' the field's ID, type code, required flag and title. Query fields are
                        ' always marked as not being primary keys.
                        c2.Attributes("ControlID") = sControlID
                        c2.Attributes("ControlType") = sType
                        c2.Attributes("isPrimaryKey") = "0"
                        c2.Attributes("AllowEmpty") = intAllowEmpty
                        c2.Attributes("TitleName") = titlename
                        ' The control is not added directly. It is wrapped by GetUpdatePanel along
                        ' with the row's "changeby" list.
                        c2.Controls.Add(GetUpdatePanel(sControlID, changeValue, tb, ""))
                        objrow.Cells.Add(c2)


                    Case "02" 'boolean
                        Dim cl As New Belneren.Web.UI.WebControls.iTableCell
                        Dim lbl As New Belneren.Web.UI.WebControls.iLabel
                        If intAllowEmpty = "0" Then
                            cl.ForeColor = System.Drawing.Color.Blue
                        End If

                        If Not sTitleClassName = "" Then lbl.CssClass = sTitleClassName
                        If Not sTitleStyles = "" Then lbl.Attributes("style") = sTitleStyles
                        lbl.Text = titlename
                        cl.Controls.Add(lbl)
                        objrow.Cells.Add(cl)

                        Dim c2 As New Belneren.Web.UI.WebControls.iTableCell
                        Dim cb As New Belneren.Web.UI.WebControls.iCheckBox
                        cb.ID = sControlID
                        c2.ColumnSpan = intColspan
                        If blnAutoPostBack = True Then
                            cb.AutoPostBack = True
                        End If
                        ' Converts whatever value was resolved into the token set of the
                        ' configured display type before the check state is set. "on", "true" and
                        ' "1" count as checked for every type, and each type also accepts its own
                        ' word.
                        Select Case sDisplayType.ToUpper
                            Case "YN"
                                cb.ValueType = iValueType.YN

                                ' VB string equality treats a missing value as empty, so a value
                                ' that is absent or not recognised becomes the negative token ("N"
                                ' here).
                                If LCase(RequestValue(sControlID)) = "on" Or LCase(RequestValue(sControlID)) = "true" Or RequestValue(sControlID) = "1" Or LCase(RequestValue(sControlID)) = "y" Then
                                    RequestValue(sControlID) = "Y"
                                Else
                                    RequestValue(sControlID) = "N"
                                End If
                            Case "YESNO"
                                cb.ValueType = iValueType.YesNo
                                If LCase(RequestValue(sControlID)) = "on" Or LCase(RequestValue(sControlID)) = "true" Or RequestValue(sControlID) = "1" Or LCase(RequestValue(sControlID)) = "yes" Then
                                    RequestValue(sControlID) = "YES"
                                Else
                                    RequestValue(sControlID) = "NO"
                                End If
                            Case "TRUEFALSE"
                                cb.ValueType = iValueType.TrueFalse
                                If LCase(RequestValue(sControlID)) = "on" Or LCase(RequestValue(sControlID)) = "true" Or RequestValue(sControlID) = "1" Or LCase(RequestValue(sControlID)) = "true" Then
                                    RequestValue(sControlID) = "TRUE"
                                Else
                                    RequestValue(sControlID) = "FALSE"
                                End If
                            Case "OPENCLOSE"
                                cb.ValueType = iValueType.OpenClose
                                If LCase(RequestValue(sControlID)) = "on" Or LCase(RequestValue(sControlID)) = "true" Or RequestValue(sControlID) = "1" Or LCase(RequestValue(sControlID)) = "open" Then
                                    RequestValue(sControlID) = "OPEN"
                                Else
                                    RequestValue(sControlID) = "CLOSE"
                                End If
                            Case "ONOFF"
                                cb.ValueType = iValueType.OnOff
                                If LCase(RequestValue(sControlID)) = "on" Or LCase(RequestValue(sControlID)) = "true" Or RequestValue(sControlID) = "1" Or LCase(RequestValue(sControlID)) = "yes" Then
                                    RequestValue(sControlID) = "ON"
                                Else
                                    RequestValue(sControlID) = "OFF"
                                End If

                            ' With an empty or unknown display type, the value is stored as "1" or
                            ' "0", and only "on", "true" and "1" count as checked.
                            Case Else
                                cb.ValueType = iValueType.OnOff
                                If LCase(RequestValue(sControlID)) = "on" Or LCase(RequestValue(sControlID)) = "true" Or RequestValue(sControlID) = "1" Then
                                    RequestValue(sControlID) = "1"
                                Else
                                    RequestValue(sControlID) = "0"
                                End If
                        End Select

                        ' On a postback raised by this check box, its Checked state is not set
                        ' here, and CheckedChanged goes to HandlePostBackQuery.
                        If RequestForm("__EVENTTARGET") = sControlID Then
                            AddHandler cb.CheckedChanged, AddressOf HandlePostBackQuery
                        Else
                            ' After the conversion above, the value is one of the listed tokens,
                            ' so the first two branches decide the state. For example, "YES"
                            ' checks the box and "NO" clears it.
                            If Not RequestValue(sControlID) Is Nothing Then
                                Select Case RequestValue(sControlID).ToUpper()
                                    Case "ON", "Y", "YES", "TRUE", "OPEN", "1"
                                        cb.Checked = True
                                    Case "OFF", "N", "NO", "FALSE", "CLOSE", "0"
                                        cb.Checked = False
                                    Case Else
                                        cb.Checked = False
                                End Select
                            Else
                                cb.Checked = False
                            End If
                        End If

                        ' Same script registration rule as for the text box. Only text with at
                        ' least two lines is registered, and the second line chooses the startup
                        ' or block form.
                        If Not sErrmsg = "" Then
                            Dim sr As New StringReader(sErrmsg)
                            Dim firstScript As Boolean = True
                            Dim sresp As String
                            If sr.ReadLine() IsNot Nothing Then
                                sresp = sr.ReadLine()
                                If Not sresp Is Nothing Then
                                    If sresp.IndexOf("StartupScript") > -1 Then
                                        cb.RegisterStartupScript(cb.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    Else
                                        cb.RegisterClientScriptBlock(cb.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    End If
                                End If
                            End If
                        End If

                        c2.Attributes("ControlID") = sControlID
                        c2.Attributes("ControlType") = sType
                        c2.Attributes("isPrimaryKey") = "0"
                        c2.Attributes("AllowEmpty") = intAllowEmpty
                        c2.Attributes("TitleName") = titlename
                        c2.Controls.Add(GetUpdatePanel(sControlID, changeValue, cb, ""))
                        objrow.Cells.Add(c2)


                    Case "03" 'dropdownlist
                        Dim cl As New Belneren.Web.UI.WebControls.iTableCell
                        Dim lbl As New Belneren.Web.UI.WebControls.iLabel
                        If intAllowEmpty = "0" Then
                            cl.ForeColor = System.Drawing.Color.Blue
                        End If

                        If Not sTitleClassName = "" Then lbl.CssClass = sTitleClassName
                        If Not sTitleStyles = "" Then lbl.Attributes("style") = sTitleStyles
                        lbl.Text = titlename
                        cl.Controls.Add(lbl)
                        objrow.Cells.Add(cl)

                        Dim c2 As New Belneren.Web.UI.WebControls.iTableCell
                        Dim ddl As New Belneren.Web.UI.WebControls.iDropDownList

                        c2.ColumnSpan = intColspan
                        If blnAutoPostBack = True Then
                            ddl.AutoPostBack = True
                        End If

                        ddl.ID = sControlID
                        ddl.DataTextField = sdatatextd
                        ddl.DataValueField = sdatavalued
                        ' The list's SQL comes from the "DDLconditions" template. GetRealSQL also
                        ' receives NewLoad, the form table and the posted form, so a list can
                        ' depend on other fields' current input.
                        Dim crealsql As String = GetRealSQL(sDDLconditions, NewLoad, FormTable, RequestForm)
                        ' "isblankD" is passed to the binding along with the SQL, while the radio
                        ' and check-box lists below pass an empty string in that position.
                        ddl.DataBind(crealsql, sisblankD)
                        ' For the list that raised the postback, the selection is cleared instead
                        ' of restored, and the change is handled by HandlePostBackQuery.
                        If RequestForm("__EVENTTARGET") = sControlID Then
                            ddl.SelectedIndex = -1
                            AddHandler ddl.SelectedIndexChanged, AddressOf HandlePostBackQuery
                        Else
                            ddl.iValue = RequestValue(sControlID)
                        End If
                        If Not sDataClassName = "" Then
                            ddl.CssClass = sDataClassName
                        End If
                        If Not sDataStyles = "" Then
                            ddl.Attributes("style") = sDataStyles
                        End If

                        ' Same two-line script rule as the other controls. The radio-button list
                        ' and the check-box list do not take part in this registration.
                        If Not sErrmsg = "" Then
                            Dim sr As New StringReader(sErrmsg)
                            Dim firstScript As Boolean = True
                            Dim sresp As String
                            If sr.ReadLine() IsNot Nothing Then
                                sresp = sr.ReadLine()
                                If Not sresp Is Nothing Then
                                    If sresp.IndexOf("StartupScript") > -1 Then
                                        ddl.RegisterStartupScript(ddl.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    Else
                                        ddl.RegisterClientScriptBlock(ddl.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    End If
                                End If
                            End If
                        End If

                        c2.Attributes("ControlID") = sControlID
                        c2.Attributes("ControlType") = sType
                        c2.Attributes("isPrimaryKey") = "0"
                        c2.Attributes("AllowEmpty") = intAllowEmpty
                        c2.Attributes("TitleName") = titlename
                        c2.Controls.Add(GetUpdatePanel(sControlID, changeValue, ddl, ""))
                        objrow.Cells.Add(c2)


                    Case "04" 'TableRadioButton
                        Dim cl As New Belneren.Web.UI.WebControls.iTableCell
                        Dim lbl As New Belneren.Web.UI.WebControls.iLabel
                        If intAllowEmpty = "0" Then
                            cl.ForeColor = System.Drawing.Color.Blue
                        End If

                        If Not sTitleClassName = "" Then lbl.CssClass = sTitleClassName
                        If Not sTitleStyles = "" Then lbl.Attributes("style") = sTitleStyles
                        lbl.Text = titlename
                        cl.Controls.Add(lbl)
                        objrow.Cells.Add(cl)

                        Dim c2 As New Belneren.Web.UI.WebControls.iTableCell
                        Dim rbl As New Belneren.Web.UI.WebControls.iRadioButtonList
                        c2.ColumnSpan = intColspan
                        If blnAutoPostBack = True Then
                            rbl.AutoPostBack = True
                        End If
                        rbl.Font.Size = FontUnit.Point(10)
                        rbl.ID = sControlID
                        rbl.RepeatDirection = System.Web.UI.WebControls.RepeatDirection.Horizontal
                        rbl.DataTextField = sdatatextd
                        rbl.DataValueField = sdatavalued
                        ' Bound from the same condition template through GetRealSQL. No blank-item
                        ' setting is passed.
                        rbl.DataBind(GetRealSQL(sDDLconditions, NewLoad, FormTable, RequestForm), "")

                        ' Starting from an empty string keeps the StartsWith call below from
                        ' running on Nothing when no "__EVENTTARGET" was posted.
                        Dim target As String = ""
                        If Not RequestForm("__EVENTTARGET") Is Nothing Then
                            target = RequestForm("__EVENTTARGET")
                        End If
                        ' A radio item raises its postback under its own UniqueID, which is
                        ' "<listID>$<index>", so a prefix match is needed. An exact comparison as
                        ' used for the other controls would never match.
                        If target.StartsWith(sControlID & "$") Then
                            rbl.SelectedIndex = -1
                            AddHandler rbl.SelectedIndexChanged, AddressOf HandlePostBackQuery
                        Else
                            rbl.iValue = RequestValue(sControlID)
                        End If
                        If Not sDataClassName = "" Then
                            rbl.CssClass = sDataClassName
                        End If
                        If Not sDataStyles = "" Then
                            rbl.Attributes("style") = sDataStyles
                        End If


                        c2.Attributes("ControlID") = sControlID
                        c2.Attributes("ControlType") = sType
                        c2.Attributes("isPrimaryKey") = "0"
                        c2.Attributes("AllowEmpty") = intAllowEmpty
                        c2.Attributes("TitleName") = titlename
                        c2.Controls.Add(GetUpdatePanel(sControlID, changeValue, rbl, ""))
                        objrow.Cells.Add(c2)

                    Case "12" 'befocusddl
                        Dim cl As New Belneren.Web.UI.WebControls.iTableCell
                        Dim lbl As New Belneren.Web.UI.WebControls.iLabel
                        If intAllowEmpty = "0" Then
                            cl.ForeColor = System.Drawing.Color.Blue
                        End If

                        If Not sTitleClassName = "" Then lbl.CssClass = sTitleClassName
                        If Not sTitleStyles = "" Then lbl.Attributes("style") = sTitleStyles
                        lbl.Text = titlename
                        cl.Controls.Add(lbl)
                        objrow.Cells.Add(cl)

                        Dim c2 As New Belneren.Web.UI.WebControls.iTableCell
                        Dim bddl As New Belneren.Web.UI.WebControls.iDropDownInput
                        c2.ColumnSpan = intColspan
                        If blnAutoPostBack = True Then
                            bddl.AutoPostBack = True
                        End If
                        bddl.Font.Size = FontUnit.Point(10)
                        bddl.ID = sControlID
                        bddl.AllowNull = (intAllowEmpty = "1")
                        bddl.Title = titlename
                        ' The control that raised the postback gets the same fixed marker value as
                        ' the text box, and its OnSelectedChange event is wired to
                        ' HandlePostBackQuery.
                        If RequestForm("__EVENTTARGET") = sControlID Then
                            bddl.iValue = "~!@#%$^^(&*)"
                            AddHandler bddl.OnSelectedChange, AddressOf HandlePostBackQuery
                        Else
                            ' A value and its display text are restored only when "definedf" is
                            ' set. The text is looked up by getControlText from the link table,
                            ' value field and text field for the current value. Without definedf,
                            ' both are cleared on every request.
                            If Not sDefinedF = "" Then
                                bddl.iValue = RequestValue(sControlID)
                                bddl.Text = getControlText(sDDLconditions, sDataLinkField, sdatavalued, sdatatextd, RequestValue(sControlID), RequestForm, NewLoad)
                            Else
                                bddl.iValue = ""
                                bddl.Text = ""
                            End If
                        End If

                        If Not sDataClassName = "" Then
                            bddl.CssClass = sDataClassName
                        End If
                        If Not sDataStyles = "" Then
                            bddl.cssStyle = sDataStyles
                        End If
                        ' "ONLYVALUE" and "TEXTANDVALUE" are matched without regard to case, and
                        ' anything else shows text only.
                        Select Case sDisplayType.ToUpper
                            Case "ONLYVALUE"
                                bddl.DisplayType = iDisplayType.OnlyValue
                            Case "TEXTANDVALUE"
                                bddl.DisplayType = iDisplayType.TextAndValue
                            Case Else
                                bddl.DisplayType = iDisplayType.OnlyText
                        End Select

                        bddl.Gid = Gid
                        bddl.DataTextField = sdatatextd
                        bddl.DataValueField = sdatavalued
                        ' The drop-down input requests its data from this relative page.
                        bddl.URL = "../common/QueryHandle.aspx"

                        ' This reads the same column that was already stored in changeValue.
                        Dim strChanges As String = drrow("changeby")
                        Dim strLinks As String = sControlID

                        ' Builds the query string for the data request. Each non-empty name in
                        ' "changeby" is appended as "&name=value", using the URL-encoded current
                        ' value from GetValueFromTable. For example, fid "dept" and changeby
                        ' "corp,,site" give "dept&corp=<v1>&site=<v2>", and the empty entry is
                        ' skipped.
                        For Each strField As String In Split(strChanges, ",")
                            If Not strField = "" Then


                                ' Encoding keeps '&', '=' and spaces inside a field value from
                                ' breaking the parameter list.
                                strLinks += "&" + strField + "=" + HttpContext.Current.Server.UrlEncode(GetValueFromTable(strField))
                            End If
                        Next


                        If Not sErrmsg = "" Then
                            Dim sr As New StringReader(sErrmsg)
                            Dim firstScript As Boolean = True
                            Dim sresp As String
                            If sr.ReadLine() IsNot Nothing Then
                                sresp = sr.ReadLine()
                                If Not sresp Is Nothing Then
                                    If sresp.IndexOf("StartupScript") > -1 Then
                                        bddl.RegisterStartupScript(bddl.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    Else
                                        bddl.RegisterClientScriptBlock(bddl.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    End If
                                End If
                            End If
                        End If

                        ' The table name is appended last, so FieldID always ends with
                        ' "&apfieldtablename=apfieldquery" after the field ID and its linked
                        ' values.
                        bddl.FieldID = strLinks + "&apfieldtablename=apfieldquery"

                        c2.Attributes("ControlID") = sControlID
                        c2.Attributes("ControlType") = sType
                        c2.Attributes("isPrimaryKey") = "0"
                        c2.Attributes("AllowEmpty") = intAllowEmpty
                        c2.Attributes("TitleName") = titlename
                        c2.Controls.Add(GetUpdatePanel(sControlID, changeValue, bddl, ""))
                        objrow.Cells.Add(c2)

                    ' The date picker always uses the date behaviour script when msgtext is set,
                    ' with no field-type check.
                    Case "15" 'iselectdate
                        Dim cl As New Belneren.Web.UI.WebControls.iTableCell
                        Dim lbl As New Belneren.Web.UI.WebControls.iLabel
                        If intAllowEmpty = "0" Then
                            cl.ForeColor = System.Drawing.Color.Blue
                        End If

                        If Not sTitleClassName = "" Then lbl.CssClass = sTitleClassName
                        If Not sTitleStyles = "" Then lbl.Attributes("style") = sTitleStyles
                        lbl.Text = titlename

                        cl.ID = sControlID & "_tc_title"

                        If Not String.IsNullOrEmpty(sMsgVal) Then


                            Me.FormTable.Page.ClientScript.RegisterStartupScript(GetType(String), sControlID & "_tc_tx", "iDateBehavior(""" & sControlID & "_tc_title"",""" & sControlID & """,""" & sMsgVal & """).initial();", True)


                        End If
                        cl.Controls.Add(lbl)
                        objrow.Cells.Add(cl)
                        Dim c2 As New Belneren.Web.UI.WebControls.iTableCell
                        Dim sd As New Belneren.Web.UI.WebControls.iSelectDate

                        c2.ColumnSpan = intColspan
                        If blnAutoPostBack = True Then
                            sd.AutoPostBack = True
                        End If
                        sd.Font.Size = FontUnit.Point(10)
                        sd.ID = sControlID
                        sd.AllowNull = (intAllowEmpty = "1")
                        sd.Title = titlename
                        ' The date picker takes its resolved value on every request. It has no
                        ' postback branch and no HandlePostBackQuery handler.
                        sd.iValue = RequestValue(sControlID)

                        If Not sDataClassName = "" Then
                            sd.CssClass = sDataClassName
                        End If
                        If Not sDataStyles = "" Then
                            sd.cssStyle = sDataStyles
                        End If

                        If Not sErrmsg = "" Then
                            Dim sr As New StringReader(sErrmsg)
                            Dim firstScript As Boolean = True
                            Dim sresp As String
                            If sr.ReadLine() IsNot Nothing Then
                                sresp = sr.ReadLine()
                                If Not sresp Is Nothing Then
                                    If sresp.IndexOf("StartupScript") > -1 Then
                                        sd.RegisterStartupScript(sd.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    Else
                                        sd.RegisterClientScriptBlock(sd.ClientID & "_HDB_" & sForProperty, sErrmsg)
                                    End If
                                End If
                            End If
                        End If

                        ' Here the wrapper is added before the cell attributes are set, which is
                        ' the reverse of the other kinds. The attributes end up on the same cell
                        ' either way.
                        c2.Controls.Add(GetUpdatePanel(sControlID, changeValue, sd, ""))

                        c2.Attributes("ControlID") = sControlID
                        c2.Attributes("ControlType") = sType
                        c2.Attributes("isPrimaryKey") = "0"
                        c2.Attributes("AllowEmpty") = intAllowEmpty
                        c2.Attributes("TitleName") = titlename
                        objrow.Cells.Add(c2)

                    Case "16"
                        Dim cl As New Belneren.Web.UI.WebControls.iTableCell
                        Dim lbl As New Belneren.Web.UI.WebControls.iLabel
                        If intAllowEmpty = "0" Then
                            cl.ForeColor = System.Drawing.Color.Blue
                        End If

                        If Not sTitleClassName = "" Then lbl.CssClass = sTitleClassName
                        If Not sTitleStyles = "" Then lbl.Attributes("style") = sTitleStyles
                        lbl.Text = titlename
                        cl.Controls.Add(lbl)
                        objrow.Cells.Add(cl)

                        Dim c2 As New Belneren.Web.UI.WebControls.iTableCell
                        Dim cbl As New Belneren.Web.UI.WebControls.iCheckBoxList

                        c2.ColumnSpan = intColspan
                        ' Only "TABLE" and "DROPDOWN" set a layout mode. Any other display type
                        ' leaves the list's own default.
                        Select Case sDisplayType.ToUpper
                            Case "TABLE"
                                cbl.LayOutMode = iCheckBoxList.iLayOutMode.Table
                            Case "DROPDOWN"
                                cbl.LayOutMode = iCheckBoxList.iLayOutMode.DropDown
                        End Select
                        cbl.ID = sControlID
                        cbl.DataTextField = sdatatextd
                        cbl.DataValueField = sdatavalued
                        cbl.AllowNull = (intAllowEmpty = "1")
                        cbl.Title = titlename
                        ' The items are bound before the value is assigned, so the assigned
                        ' selection can refer to items that already exist.
                        cbl.DataBind(GetRealSQL(sDDLconditions, NewLoad, FormTable, RequestForm), "")
                        ' The value here is the one read from "<fid>_Value" on postback. This
                        ' control gets no auto-postback, no event handler and no script
                        ' registration.
                        cbl.iValue = RequestValue(sControlID)
                        If Not sDataClassName = "" Then
                            cbl.CssClass = sDataClassName
                        End If
                        If Not sDataStyles = "" Then
                            cbl.cssStyle = sDataStyles
                        End If

                        c2.Attributes("ControlID") = sControlID
                        c2.Attributes("ControlType") = sType
                        c2.Attributes("isPrimaryKey") = "0"
                        c2.Attributes("AllowEmpty") = intAllowEmpty
                        c2.Attributes("TitleName") = titlename
                        c2.Controls.Add(GetUpdatePanel(sControlID, changeValue, cbl, ""))
                        objrow.Cells.Add(c2)

                End Select
            End If
        Next

        ' Releases the loop's references to the row array and the last row before returning.
        drrow = Nothing
        sdfs = Nothing

        ' The returned collection maps each query field ID to its resolved value, such as a user
        ' profile entry, a posted entry, a date or a SQL result.
        Return RequestValue

    End Function


End Class
