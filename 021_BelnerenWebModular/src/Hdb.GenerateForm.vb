Option Strict Off
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.HtmlControls
Imports System.Data
Imports System.Drawing
Imports System.EventArgs
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports Belneren.Web.Utility.iDateFunctions
Imports Belneren.Web.Utility

Partial Public Class Hdb
    Implements System.IDisposable

#Region " Function GenerateForm "
    ''' <summary>
    ''' 创建单据
    ''' </summary>
    ''' <param name="_FieldsAndValue">值</param>
    ''' <param name="_PgMode">1:Add;2:Edit;3:ReadOnly</param>
    ''' <param name="_NewLoad">是否新加载</param>
    Public Function GenerateForm(ByVal _FieldsAndValue As Collections.Specialized.NameValueCollection, _
                                 ByVal _PgMode As PageMode, ByVal _NewLoad As Boolean, ByVal _btnid As ButtionID) As String

        ' Builds the form into FormTable and appends field descriptions to FormJason, one field
        ' per apfield row in porder order. The return value is always "". _PgMode is 1 for Add, 2
        ' for Edit and 3 for ReadOnly. _NewLoad is true for a first load and false for a postback.
        Me.PgMode = _PgMode
        ' The mode, load flag and button are copied onto the instance because the field loop reads
        ' Me.PgMode, Me.NewLoad and Me.BtnID rather than the parameters. NewLoad is also what
        ' GetRealSQL and GetFormLeftJoinText receive for each list or select control.
        Me.NewLoad = _NewLoad
        ' Only ButtionID.Save is ever tested. On a first load it lets updatedf "1" apply a default
        ' in Edit mode. On a postback it is the condition for committing a "dh" number or
        ' recomputing an updatedf "1" default.
        Me.BtnID = _btnid

        ' The stored collection is what the property FieldsAndValue hands to GetRealSQL and
        ' GetFormLeftJoinText, and what the radio list reads for its event target. The rest of the
        ' loop indexes the parameter _FieldsAndValue directly.
        Me.FieldsAndValue = _FieldsAndValue
        ' _Page is needed for the script registrations after the loop, so FormTable must already
        ' sit on a page when no page was given.
        If _Page Is Nothing Then _Page = Me.FormTable.Page

        ' The apmodelg row is found by Pgid and Gid through iXmlProvider, and its only use here is
        ' the numonpage value that sets the grid width.
        Dim apmodelgRow As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Me.Pgid, Me.Gid)
        ' The form cannot be built without its apmodelg row.
        If apmodelgRow Is Nothing Then Throw New Exception("Unable to find " & Me.Gid & " in apmodelg table")

        ' numonpage sets the number of grid columns per row, and an empty value means 6.
        Dim onepagecount As Integer = IIf(IsDBNull(apmodelgRow("numonpage")), 6, apmodelgRow("numonpage"))
        'FID 编号 ;CODEFT 控件类型 ;DEFINEDF 默认(代码) ;ISDISABLE 只读 ;ISDISABLEDD 下拉数据绑定只读 ;( 所有必须项 带有红星* )
        'CODEDF 默认值类型 ; NVL(MSGTEXT,'')  Message ;NULLABLE 是否允许为空 ;FNAME  标题;CHECKKEY  是否有验证 ;EXTBNAME  附表 ;
        'JOINCONDITIONS 虚拟字段的JSON (外链接 Join Conditions) ;DATAFORMAT  DataFormat ;DATATYPED DataType Drop (下拉数据类型)
        'DATATEXTD DataType Drop (下拉数据值) ;DATAVALUED DataType Drop (下拉数据值) ;FIELDTYPE 控件数据类型 ;
        'WEBVALIDTION Checking (Server) ; NVL(FROMPID,'')  XmlSettings ;DEFINEDF 默认 ;ORDERBY 排序 (根据PORDER排序,有可能会不止一个字段,所以这样设置)
        Dim apFieldRows() As DataRow = iXmlProvider.SelectRecordsRunTime("apfield", Me.Pgid, "gid='" & Me.Gid & "'", "porder asc")

        ' The provider is created only to read the table schema, and it is disposed straight after
        ' the key columns are collected.
        Dim oDbManager As DataAccess.BaseDataProvider = DbSelector.GetDbClass()

        ' The physical table name comes from ModularService for this Gid. It is written into the
        ' client script and the table attributes, and type 11 uses it as the From table of its
        ' text query.
        Dim tableName As String = ModularService.GetTableName(Me.Gid)
        ' GetDataTableSchemaOnly yields a table with columns but no rows. The loop reads
        ' MaxLength, ReadOnly and AllowDBNull from it, and PrimaryKey gives the key list. It is
        ' disposed only after the loop because type 11 passes it to GetFormLeftJoinText.
        Dim ColumnSchema As System.Data.DataTable = oDbManager.GetDataTableSchemaOnly(tableName)

        ''主键
        Dim Pkey As New List(Of String)

        ' strAllkey collects the key fields in porder order as the loop meets them, not in the
        ' order of the table's primary key.
        Dim strAllkey As String = ""
        ' A composite key yields one entry per column. Each key column is also written to the log
        ' through iMessage.ErrMsgLog, prefixed with Gid.
        For Each r As System.Data.DataColumn In ColumnSchema.PrimaryKey
            Pkey.Add(r.ColumnName.ToLower())
            iMessage.ErrMsgLog(Me.Gid & ":" & r.ColumnName.ToLower)
        Next
        ' Only the key list is taken from the provider. ColumnSchema stays in use until the end of
        ' the method.
        oDbManager.Dispose()

        ' isFirstCellUsed stays False until the first displayed field, and hidden fields do not
        ' change it. While it is False, the title goes into DefaultTd instead of a new cell.
        Dim isFirstCellUsed As Boolean = False
        ' alreadSetfocus lets at most one control per form be told to take focus on page load.
        ' Once it is set, no later field is offered focus.
        Dim alreadSetfocus As Boolean = False

        ' The count starts at 1 because DefaultTd already occupies the first column of the first
        ' row.
        Dim curt_cell_cnt As Integer = 1
        ' DefaultTd is the first cell of the first row. It receives every hidden input and, if
        ' shown, the first displayed field's title label, so hidden fields never add cells of
        ' their own.
        Dim DefaultTd As New iTableCell
        ' RowTR always points at the row that receives the next cells. It is replaced each time
        ' the grid wraps or a field is pushed to a new row.
        Dim RowTR As New iTableRow
        RowTR.Cells.Add(DefaultTd)
        _FormTable.Rows.Add(RowTR)
        ' FormJason is a script string built up across the whole call. This first part sets the
        ' table name and Gid on the client page object before any field adds itself to its
        ' Controls collection.
        Me.FormJason &= "BelnerenScript_PageJason.TableName='" & tableName & "';BelnerenScript_PageJason.DataSchema='" & Me.Gid & "';"
        '自定义属性
        _FormTable.Attributes("bordercolor") = "#666666"
        '自定义属性TableName,
        _FormTable.Attributes("TableName") = tableName
        ' The table carries the same table name and Gid as attributes, so the markup and the
        ' script describe the same schema.
        _FormTable.Attributes("DataSchema") = Me.Gid

        ' These variables are declared once and reused for every field. Each is reassigned from
        ' the current row on every pass, except jsonstring, which only the dropdown, radio and
        ' list box branches assign before they read it.
        Dim tempValue As String
        Dim drs As DataRow

        Dim fid, titlekey1, codeft, fieldtype, fieldtip, extbname, jsonstring As String

        Dim alwaysdf, updatedf, insertdf, pkey1, ForProperty As String
        Dim codedf As String
        Dim definedf As String, isdisable As String, isgroup As String, extbkey As String, extbvalue As String, gidforlink As String
        Dim maxlen As Integer
        Dim alowtbname, readonlycol, notnullcol, alowMsg, alowMsgText, alowisblankD As String
        Dim autopb, isdisplay As Boolean
        Dim changeby As String
        Dim ddlconditions As String, allownull As String
        Dim titleClassName As String, titleStyles As String
        Dim dataClassName As String, dataStyles As String
        Dim precision As String, separator As String, colspan As Integer, displaytype As String
        Dim isdisplaytitle As String
        ' Fields are processed in porder order. That order decides both their grid position and
        ' which earlier controls a "dh" default can reference.
        For Each drs In apFieldRows
            ' fid is the control ID and also the key into the posted values and the schema, so
            ' schema data applies only when it matches a column name.
            fid = CStr(drs("fid"))
            ' Option Strict is off, so these assignments convert from Object implicitly. A DBNull
            ' in any such apfield column raises an InvalidCastException, so the rows are expected
            ' to hold strings, possibly empty ones.
            codeft = drs("codeft")
            ' iMessage.GetTitle receives the row's titlekey1 and fname. The result is used in
            ' titles, error messages and the script entries, and it is translated again before a
            ' displayed field is drawn.
            titlekey1 = iMessage.GetTitle(drs("titlekey1"), CStr(drs("fname")))
            fieldtype = drs("fieldtype")
            ' The three schema flags are reset to "0" on every pass, so a virtual field never
            ' inherits the key, read-only or not-null state of the field before it.
            alowtbname = "0"
            readonlycol = "0"
            notnullcol = "0"

            updatedf = drs("updatedf")
            insertdf = drs("insertdf")
            alwaysdf = drs("alwaysdf")
            ' checkkey is kept apart from the schema key flag. It only decides the red star and
            ' the key-check hook added after the control, while alowtbname decides colours,
            ' Edit-mode read-only and strAllkey.
            pkey1 = drs("checkkey")
            gidforlink = drs("gidforlink")

            ' Empty flags are treated as "0" so the comparisons below only ever see "0" or "1".
            If alwaysdf = "" Then alwaysdf = "0"
            If insertdf = "" Then insertdf = "0"
            If updatedf = "" Then updatedf = "0"

            ' Columns(fid) returns Nothing for fields that are not in the table. Such fields get a
            ' default length of 30 and are never keys.
            If Not ColumnSchema.Columns(fid) Is Nothing Then
                ' DataColumn.MaxLength is -1 for columns without a length limit, and the string
                ' text box, the image box and the label treat that value specially below.
                maxlen = ColumnSchema.Columns(fid).MaxLength
                ' Key names were lower-cased when collected, so fid is lower-cased too before the
                ' check.
                If Pkey.Contains(fid.ToLower) Then
                    alowtbname = "1"
                End If
                If ColumnSchema.Columns(fid).ReadOnly Then
                    readonlycol = "1"
                End If
                If Not ColumnSchema.Columns(fid).AllowDBNull Then
                    notnullcol = "1"
                End If
            Else
                ' A virtual field is sized as a 30-character field.
                maxlen = 30
            End If

            ' Example: key columns id and code, met in that porder, leave strAllkey as "id;code;".
            If alowtbname = "1" Then
                strAllkey &= fid & ";"
            End If
            ' datatextd and datavalued become the text and value fields of the list controls. For
            ' type 11, both may be replaced by values from the XML in MsgVal.
            extbkey = drs("datatextd")
            extbvalue = drs("datavalued")

            ' extbname names the XML source for "xml::" lists and is also handed to getControlText
            ' for type 12.
            extbname = drs("extbname")
            fieldtip = iMessage.GetTitle(drs("titlekey3"), CStr(drs("fieldtip")))

            ' Any value other than "0", including an empty one, turns auto postback on.
            If drs("autopb") = "0" Then
                autopb = False
            Else
                autopb = True
            End If

            ' changeby is passed to GetUpdatePanel with every wrapped control. Types 11 and 12
            ' also read it again from the row as a comma-separated list of names to send as query
            ' parameters.
            changeby = drs("changeby")

            ' Any value other than "0", including an empty one, shows the field.
            If drs("isdisplay") = "0" Then
                isdisplay = False
            Else
                isdisplay = True
            End If

            ' codedf picks the source of the default value in the Select Case blocks below. An
            ' unknown code yields an empty string rather than an error.
            codedf = drs("codedf")
            Dim propertyTablename As String = tableName
            definedf = drs("definedf")
            ' isdisable drives read-only in Add mode and isgroup drives it in Edit mode. Both are
            ' also written to the client script as ReadOnlyAdd and ReadOnlyEdit.
            isdisable = drs("isdisable")
            isgroup = drs("isgroup")
            ForProperty = drs("ForProperty")
            ' MsgVal feeds alowMsgText, which holds script text for most control types and XML
            ' settings for types 11 and 16. It is not read for types 06, 13 and 14 or for hidden
            ' fields.
            alowMsgText = drs("MsgVal")
            alowMsg = drs("MsgText")
            ' isblankD is read with opposite meanings: for the dropdown "1" offers a blank entry,
            ' while for the list box "1" suppresses it.
            alowisblankD = drs("isblankD")

            ' ddlconditions is either "xml::" followed by a filter for iXmlProvider, or a source
            ' string resolved by GetRealSQL. Type 11 discards it and builds its own query.
            ddlconditions = drs("ddlconditions")
            ' allownull is compared as text. "1" lets a control accept empty input, "0" marks the
            ' title blue and disables empty input, and the raw value is also sent to the script as
            ' AllowEmpty.
            allownull = drs("allownull")
            titleClassName = drs("titleClassName")
            titleStyles = drs("titleStyles")

            dataClassName = drs("dataClassName")
            dataStyles = drs("dataStyles")

            ' colspan is converted to Integer implicitly, so the column must hold a number. It
            ' sets the data cell span and feeds the grid count.
            colspan = drs("colspan")
            ' displaytype chooses the stored value pair of a checkbox and the display mode of
            ' types 11 and 12. The checkbox compares it upper-cased, while the other two compare
            ' it as written.
            displaytype = drs("displaytype")
            isdisplaytitle = drs("isdisplaytitle")
            ' An empty isdisplaytitle means the title is shown.
            If isdisplaytitle = "" Then isdisplaytitle = "1"
            ' precision must convert to an integer for numeric text boxes, and separator "1" sets
            ' HasSeparator. Both are read only for the numeric field types.
            precision = drs("precision")
            separator = drs("separator")

            ' On a fresh load, a default is applied in Add mode only when nothing was posted for
            ' the field. This happens when updatedf is "0", or when insertdf is "1". It also
            ' happens in Edit mode on Save when updatedf is "1". alwaysdf "1" forces a default in
            ' every case.
            If Me.NewLoad Then

                ' applyDefault starts False for each field. The rules below can only turn it on,
                ' and alwaysdf "1" turns it on regardless of the others.
                Dim applyDefault As Boolean = False

                ' Posted values are compared with "", so a missing key counts as empty.
                If Me.PgMode = PageMode.Add And _FieldsAndValue(fid) = "" Then
                    ' Example: Add mode with nothing posted, updatedf "1", insertdf "0" and
                    ' alwaysdf "0" fires none of the rules, so the field keeps the posted value,
                    ' which here is empty.
                    If updatedf = "0" Then
                        applyDefault = True
                    ElseIf insertdf = "1" Then
                        applyDefault = True
                    Else
                        applyDefault = False
                    End If

                ElseIf updatedf = "1" And Me.PgMode = PageMode.Edit And Me.BtnID = ButtionID.Save Then
                    applyDefault = True
                End If
                If alwaysdf = "1" Then
                    applyDefault = True
                End If


                If applyDefault Then

                    ' The codes handled are "01" user profile, "02" table value, "03" today, "07"
                    ' now, "04" month, "05" year, "dc" the literal definedf, "ds" and "dq" a SQL
                    ' result, and "dh" an auto-number. The postback block below repeats the same
                    ' cases, so the two must stay in step.
                    Select Case codedf
                        Case "01" ''User Profile
                            If Not definedf = "" Then '自定义重新赋值
                                ' With definedf set, the profile item named by definedf is used,
                                ' so one profile value can fill a field with a different name.
                                ' Without it, the item named after fid is used.
                                tempValue = UserProfile.Items(definedf)
                            Else
                                tempValue = UserProfile.Items(fid)
                            End If

                        Case "02" ''从数据表中取值
                            If definedf = "" Then
                                ' A "02" default with no definedf keeps whatever was posted for
                                ' the field. With definedf, GetValueFromTable resolves it.
                                tempValue = _FieldsAndValue(fid)
                            Else
                                tempValue = GetValueFromTable(definedf)
                            End If
                        Case "03" '' today
                            ' Today is converted to a string using the current culture.
                            tempValue = Today
                        Case "07" '' now
                            ' thisTime, thisMonth and thisYear come from the imported
                            ' iDateFunctions module, and their string format is whatever those
                            ' functions return.
                            tempValue = thisTime()
                        Case "04" ''current month 
                            tempValue = thisMonth()

                        Case "05" '' current year
                            tempValue = thisYear()

                        Case "dc"
                            ' A literal default is taken as written. If it is wrapped in single
                            ' quotes, the quote stripping after this block removes them, so 'abc'
                            ' and abc give the same value.
                            tempValue = definedf
                        Case "ds"
                            Try
                                ' GetSqlResult receives FormTable, which at this moment holds only
                                ' the controls of fields earlier in porder.
                                tempValue = GetSqlResult(definedf, Me._FormTable)
                            Catch ex As Exception
                                ' The wrapper names the field and the SQL text and keeps the
                                ' original exception as InnerException.
                                Throw New Exception("[" & titlekey1 & "]'s defaultValue has a error Of sql:" & definedf, ex)
                            End Try

                        Case "dq"

                            Try
                                tempValue = GetSqlResult(definedf, Me._FormTable)
                            Catch ex As Exception
                                Throw New Exception("[" & titlekey1 & "]'s AutoID(SQL) has a error Of sql:" & definedf, ex)
                            End Try

                        Case "dh"
                            ' An iAutoID request is built from the page id, the company id and the
                            ' two comma-separated parts of definedf.
                            Dim tmpiAutoID As New iAutoID
                            tmpiAutoID.Pgid = Me.Pgid
                            tmpiAutoID.CompID = Business.Business.Compid

                            ' A "dh" setting must be "hid,controlid". Without a comma,
                            ' Split(...)(1) throws an IndexOutOfRangeException.
                            tmpiAutoID.Hid = Split(definedf, ",")(0)
                            Dim tmpiControlid As String = Split(definedf, ",")(1)
                            ' FindControl only sees controls already added to FormTable. The date
                            ' control named in the setting must therefore come earlier in porder
                            ' than this field, or the exception below is raised.
                            Dim tmpControl As iWebControl = FormTable.FindControl(tmpiControlid)

                            If tmpControl Is Nothing Then
                                Throw New Exception(titlekey1 & " setting:" & vbCrLf & tmpiControlid & " hasn't found, or position of " & tmpiControlid & " isn't correct!")
                            End If

                            ' The auto-number is built from the date held in the referenced
                            ' control.
                            tmpiAutoID.inDate = tmpControl.iValue
                            ' Only GetAutoID runs here. UpddateHid is not called, so a fresh load
                            ' commits nothing.
                            tempValue = iAutoID.GetAutoID(tmpiAutoID).AutoID

                        Case Else
                            tempValue = ""
                    End Select
                Else

                    ' When the key was not posted, tempValue is Nothing. VB's Left, Right and Len
                    ' used below treat Nothing as an empty string.
                    tempValue = _FieldsAndValue(fid)
                End If
            Else
                ' On a postback, an auto-number ("dh") is generated and committed with UpddateHid
                ' only on Save in Add mode. On a first load the number is only previewed, so the
                ' saved number can differ from the one first shown.
                If ((codedf = "dh" Or codedf = "dq")) And Me.PgMode = PageMode.Add And Me.BtnID = ButtionID.Save Then

                    ' This branch is entered only for "dh" or "dq" in Add mode on Save. Other
                    ' codes, modes or buttons go on to the updatedf and alwaysdf test below.
                    If codedf = "dh" Then
                        Dim tmpiAutoID2 As New iAutoID

                        tmpiAutoID2.CompID = Business.Business.Compid
                        tmpiAutoID2.Pgid = Me.Pgid
                        tmpiAutoID2.Hid = Split(definedf, ",")(0)
                        Dim tmpiControlid2 As String = Split(definedf, ",")(1)
                        Dim tmpControl2 As iWebControl = FormTable.FindControl(tmpiControlid2)

                        If tmpControl2 Is Nothing Then
                            Throw New Exception("[" & titlekey1 & "] setting:" & vbCrLf & tmpiControlid2 & " hasn't found, or position of " & tmpiControlid2 & " isn't correct!")
                        End If

                        tmpiAutoID2.inDate = tmpControl2.iValue
                        ' The number is read before UpddateHid is called, so the value saved is
                        ' the one GetAutoID returned for the date in the referenced control.
                        Dim newAutoID As String = iAutoID.GetAutoID(tmpiAutoID2).AutoID

                        ' Me.BtnID was set from _btnid at the top, so this test matches the
                        ' enclosing one, and the commit runs whenever a number is generated here.
                        If _btnid = ButtionID.Save And Me.PgMode = PageMode.Add Then
                            ' UpddateHid receives the same request object, with Hid, CompID, Pgid
                            ' and inDate, that produced newAutoID.
                            iAutoID.UpddateHid(tmpiAutoID2)

                            ' _ValueChanged is indexed here, so this entry replaces any earlier
                            ' one for the same fid.
                            _ValueChanged(fid) = newAutoID
                            tempValue = newAutoID
                        End If
                    ElseIf codedf = "dq" Then
                        ' In this branch a "dq" value is recomputed without the error wrapping
                        ' used elsewhere, and it is not recorded in _ValueChanged.
                        tempValue = GetSqlResult(definedf, Me._FormTable)
                    End If
                ElseIf updatedf = "1" And Me.BtnID = ButtionID.Save Or alwaysdf = "1" Then

                    ' The enclosing condition groups as (updatedf "1" And Save) Or alwaysdf "1",
                    ' because And binds tighter than Or. alwaysdf "1" therefore recomputes the
                    ' default on every postback, in any mode and for any button.
                    Select Case codedf
                        Case "01" ''User Profile
                            If Not definedf = "" Then '自定义重新赋值
                                tempValue = UserProfile.Items(definedf)
                            Else
                                tempValue = UserProfile.Items(fid)
                            End If

                        Case "02" ''从数据表中取值
                            If definedf = "" Then
                                tempValue = _FieldsAndValue(fid)
                            Else
                                tempValue = GetValueFromTable(definedf)
                            End If
                        Case "03" '' today
                            tempValue = Today
                        Case "07" '' now
                            tempValue = thisTime()
                        Case "04" ''current month 
                            tempValue = thisMonth()

                        Case "05" '' current year
                            tempValue = thisYear()

                        Case "dc"
                            tempValue = definedf
                        Case "ds"
                            Try
                                tempValue = GetSqlResult(definedf, Me._FormTable)
                            Catch ex As Exception
                                Throw New Exception("[" & titlekey1 & "]'s defaultValue has a error Of sql:" & definedf, ex)
                            End Try

                        Case "dq"

                            Try
                                tempValue = GetSqlResult(definedf, Me._FormTable)
                            Catch ex As Exception
                                Throw New Exception("[" & titlekey1 & "]'s AutoID(SQL) has a error Of sql:" & definedf, ex)
                            End Try

                        ' This case is reached on a postback when "dh" is not committed by the
                        ' branch above, for example in Edit mode on Save with updatedf "1". The
                        ' number is generated without UpddateHid.
                        Case "dh"
                            Dim tmpiAutoID As New iAutoID
                            tmpiAutoID.Pgid = Me.Pgid
                            tmpiAutoID.CompID = Business.Business.Compid

                            tmpiAutoID.Hid = Split(definedf, ",")(0)

                            Dim tmpiControlid As String = Split(definedf, ",")(1)
                            Dim tmpControl As iWebControl = FormTable.FindControl(tmpiControlid)

                            If tmpControl Is Nothing Then
                                Throw New Exception("[" & titlekey1 & "] setting:" & vbCrLf & tmpiControlid & " hasn't found, or position of " & tmpiControlid & " isn't correct!")
                            End If

                            tmpiAutoID.inDate = tmpControl.iValue
                            tempValue = iAutoID.GetAutoID(tmpiAutoID).AutoID

                        Case Else
                            tempValue = ""
                    End Select
                    ' Add throws if fid is already in _ValueChanged, so each fid can be recorded
                    ' only once per call.
                    _ValueChanged.Add(fid, tempValue)
                Else
                    ' Without a rule, a postback keeps the posted value, so a field the browser
                    ' did not post comes back empty.
                    tempValue = _FieldsAndValue(fid)
                End If
            End If


            ' One pair of surrounding single quotes is stripped only when something lies between
            ' them. Example: 'abc' becomes abc, while '' stays as it is.
            If Left(tempValue, 1) = "'" And Right(tempValue, 1) = "'" And Len(tempValue) > 2 Then
                tempValue = Mid(tempValue, 2, Len(tempValue) - 2)
            End If
            ' Hidden fields take no grid column. They go into DefaultTd as hidden inputs and are
            ' still described to client script as TextBox.
            If Not isdisplay Then
                ' A hidden field becomes an input whose ID is fid, and its isPrimaryKey attribute
                ' carries the schema key flag to the client.
                Dim hide As New iHtmlInputHidden
                hide.Attributes("isPrimaryKey") = alowtbname

                hide.Value = tempValue


                hide.ID = fid

                DefaultTd.Controls.Add(hide)


                ' Each field adds one entry keyed by fid to the client page object, with its title
                ' and flags inserted into single-quoted script strings.
                Me.FormJason &= vbCrLf & "BelnerenScript_Control={ControlID:'" & fid & "',ControlType:'TextBox',isPrimaryKey:'" & alowtbname & "',"
                Me.FormJason &= "AllowEmpty:'" & allownull & "',TitleName:'" & titlekey1 & "',ReadOnlyEdit:'" & isgroup & "',ReadOnlyAdd:'" & isdisable & "'};"

                Me.FormJason &= vbCrLf & "BelnerenScript_PageJason.Controls.Add('" & fid & "',BelnerenScript_Control);" & vbCrLf
            Else

                ' Grid layout: curt_cell_cnt counts grid columns used in the current row, and a
                ' row holds onepagecount columns. When the count lands exactly on a multiple of
                ' onepagecount, a new row is opened and the count restarts at 0 before this field
                ' is placed.
                If curt_cell_cnt Mod onepagecount = 0 Then
                    ' Example with onepagecount 6: if the previous field left the count at 6, this
                    ' field opens a new row with the count at 0 before its own columns are added.
                    curt_cell_cnt = 0
                    RowTR = New iTableRow
                    _FormTable.Rows.Add(RowTR)
                End If

                ' spanCell is the column count the row would reach once this field's title and
                ' data cells are added.
                Dim spanCell As Integer

                ' After the first field, a field needs one title column plus colspan data columns.
                ' The first field's title sits in DefaultTd, which the starting count of 1 already
                ' covers, so only colspan is added.
                If isFirstCellUsed Then
                    ' Example with onepagecount 6: a count of 2 and colspan 1 give spanCell 4, so
                    ' the field fits and the count becomes 4.
                    spanCell = curt_cell_cnt + 1 + colspan
                Else
                    spanCell = curt_cell_cnt + colspan
                End If

                If isdisplaytitle = "0" Then
                    ' A field without a title uses one column fewer. Example: a count of 2 and
                    ' colspan 3 give 6, which drops to 5.
                    spanCell -= 1
                End If
                ' If the field does not fit, the rest of the row is padded with empty cells and
                ' the field moves to a new row. Example with onepagecount 6, count 5 and colspan
                ' 3: spanCell is 9, one padding cell is added, and the new row starts with count
                ' 4.
                If spanCell > onepagecount Then
                    spanCell = onepagecount - curt_cell_cnt
                    For xx As Integer = 1 To spanCell
                        RowTR.Cells.Add(New TableCell)
                    Next
                    ' The new row's count is always 1 + colspan, counting a title column whether
                    ' or not isdisplaytitle is "1".
                    curt_cell_cnt = 1 + colspan
                    RowTR = New iTableRow
                    _FormTable.Rows.Add(RowTR)

                Else
                    ' When the field fits, the row count simply advances to spanCell.
                    curt_cell_cnt = spanCell
                End If

                ' The title is translated before the script entry below is written. Hidden fields
                ' are written to the script with the untranslated title.
                titlekey1 = iMessage.LangTranslation(titlekey1)

                ' The first displayed field's title goes into the pre-created DefaultTd as a label
                ' rather than a new cell. This happens even for button types when isdisplaytitle
                ' is "1".
                If Not isFirstCellUsed Then
                    ' A first field with isdisplaytitle "0" leaves DefaultTd without a label, but
                    ' it still marks the first cell as used.
                    If isdisplaytitle = "1" Then
                        Dim DefaultLabel As New iLabel
                        DefaultLabel.Text = titlekey1

                        DefaultLabel.ToolTip = fieldtip
                        ' Red marks a primary-key field and blue marks a field that is not
                        ' nullable. The key check comes first.
                        If alowtbname = "1" Then
                            DefaultLabel.ForeColor = Drawing.Color.Red
                        ElseIf allownull = "0" Then
                            DefaultLabel.ForeColor = Drawing.Color.Blue
                        End If
                        ' A custom class and style are applied only when set, so an empty value
                        ' keeps the label's own look.
                        If titleClassName <> "" Then DefaultLabel.CssClass = titleClassName
                        If titleStyles <> "" Then DefaultLabel.Attributes("style") = titleStyles
                        DefaultTd.Controls.Add(DefaultLabel)
                    End If
                    isFirstCellUsed = True
                Else
                    ' Button-like types 10, 13 and 16 get no title cell. Their data cell spans one
                    ' extra column instead, so the grid count still matches.
                    If codeft <> "10" And codeft <> "13" And codeft <> "16" And isdisplaytitle = "1" Then
                        ' Titles after the first get their own cell in the current row, with the
                        ' same colour rule, class, style and tooltip as the first label.
                        Dim DefaultTitle As New iTableCell
                        DefaultTitle.Text = titlekey1

                        If alowtbname = "1" Then
                            DefaultTitle.ForeColor = Drawing.Color.Red
                        ElseIf allownull = "0" Then
                            DefaultTitle.ForeColor = Drawing.Color.Blue
                        End If

                        If titleClassName <> "" Then DefaultTitle.CssClass = titleClassName
                        If titleStyles <> "" Then DefaultTitle.Attributes("style") = titleStyles
                        DefaultTitle.ToolTip = fieldtip

                        RowTR.Cells.Add(DefaultTitle)
                    End If
                End If


                ' td2 is the data cell. It is created and added to the row for every displayed
                ' field, so types that add no control still take up their columns.
                Dim td2 As New iTableCell

                ' Displayed fields are registered with codeft as ControlType and with the
                ' translated title.
                Me.FormJason &= vbCrLf & "BelnerenScript_Control={ControlID:'" & fid & "',ControlType:'" & codeft & "',isPrimaryKey:'" & alowtbname & "',"


                Me.FormJason &= "AllowEmpty:'" & allownull & "',TitleName:'" & titlekey1 & "',ReadOnlyEdit:'" & isgroup & "',ReadOnlyAdd:'" & isdisable & "'};"

                Me.FormJason &= vbCrLf & "BelnerenScript_PageJason.Controls.Add('" & fid & "',BelnerenScript_Control);" & vbCrLf

                If codeft = "10" Or codeft = "13" Or codeft = "16" Then
                    td2.ColumnSpan = colspan + 1
                Else
                    td2.ColumnSpan = colspan
                End If


                RowTR.Cells.Add(td2)

                ' codeft selects the control: "01" text boxes by fieldtype, "02" checkbox, "03"
                ' dropdown, "04" radio list, "05" multi-line text, "06" nothing, "08" label, "09"
                ' list box, "10" input button, "11" iSelectForm, "12" iDropDownInput, "13" button,
                ' "14" image box, "15" iSelectDate, "16" import button and "17" HTML editor. Any
                ' other code also leaves the cell empty.
                Select Case codeft
                    Case "01"  ''Textbox

                        ' Only date, month, the numeric family and string are handled. A type "01"
                        ' field with any other fieldtype gets an empty data cell.
                        Select Case fieldtype
                            Case "date", "month" 'Date
                                Dim iTBDate As New iTextBoxDate
                                With iTBDate

                                    .ID = fid
                                    .Title = titlekey1
                                    .EnableViewState = False
                                    .Width = 100
                                    ' A month field allows 7 characters and uses ItemIsMonth,
                                    ' while a date field allows 10 and uses ItemIsDate.
                                    If fieldtype = "month" Then
                                        .MaxLength = 7
                                        .iItemType = iDateType.ItemIsMonth
                                    Else
                                        .MaxLength = 10
                                        .iItemType = iDateType.ItemIsDate
                                    End If
                                    If Not dataClassName = "" Then .CssClass = dataClassName
                                    If Not dataStyles = "" Then .Attributes("style") = dataStyles
                                    ' Read-only rule: in Add mode isdisable decides. In Edit mode
                                    ' isgroup "1" or a primary-key field decides. Other modes
                                    ' leave the control's own setting.
                                    If Me.PgMode = PageMode.Add Then
                                        ' In this statement the first = assigns and the second
                                        ' compares, so ReadOnly becomes True exactly when
                                        ' isdisable is "1". The same pattern recurs for every
                                        ' control type.
                                        .ReadOnly = isdisable = "1"
                                    ElseIf Me.PgMode = PageMode.Edit Then
                                        ' In Edit mode a primary-key field is always read-only, so
                                        ' key values cannot be edited through these controls.
                                        .ReadOnly = isgroup = "1" Or alowtbname = "1"
                                    End If
                                    ' Read-only controls are taken out of the tab order.
                                    If .ReadOnly = True Then
                                        .TabIndex = -1
                                    End If

                                    ' AllowNull is only switched off here. When allownull is "1",
                                    ' the control keeps its own default.
                                    If allownull = "0" Then .AllowNull = False
                                    If Not alowMsgText = "" Then
                                        ' The StringReader only inspects the first two lines, and
                                        ' the full alowMsgText is registered unchanged.
                                        Dim sReader As New IO.StringReader(alowMsgText)
                                        Dim bAdd As Boolean = True
                                        ' The first line of the script text is read and dropped,
                                        ' and the second line decides how it is registered. If the
                                        ' second line contains "StartupScript", the whole text is
                                        ' registered as a startup script. Otherwise it is
                                        ' registered as a client script block. Text with fewer
                                        ' than two lines registers nothing.
                                        If Not (sReader.ReadLine Is Nothing) Then
                                            ' Example: a text whose second line contains
                                            ' StartupScript goes to RegisterStartupScript, while a
                                            ' two-line text without that word goes through
                                            ' RegisterClientScriptBlock.
                                            Dim li As String = sReader.ReadLine
                                            If Not li Is Nothing Then
                                                If li.IndexOf("StartupScript") > -1 Then
                                                    ' The script key joins the control's ClientID,
                                                    ' "_HDB_" and ForProperty, so two fields with the
                                                    ' same ClientID and ForProperty would share one key.
                                                    .RegisterStartupScript(.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                                Else
                                                    .RegisterClientScriptBlock(.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                                End If
                                            End If
                                        End If


                                        sReader.Dispose()
                                    End If
                                    ' AutoPostBack is only switched on, never off, so a control
                                    ' keeps its own default when autopb is "0".
                                    If autopb = True Then
                                        .AutoPostBack = True
                                    End If
                                    ' Only the field named in __EVENTTARGET gets a fixed value in
                                    ' place of tempValue and the HandlePostBack wiring. Every
                                    ' other field shows tempValue.
                                    If _FieldsAndValue.Item("__EVENTTARGET") = fid Then
                                        .iValue = "0001/01/01"
                                        ' The cast to TextBox shows that the date box derives from
                                        ' TextBox, whose TextChanged event is used here.
                                        AddHandler CType(iTBDate, TextBox).TextChanged, AddressOf HandlePostBack
                                    Else

                                        .iValue = tempValue
                                    End If
                                    ' GetUpdatePanel receives fid and changeby with the control,
                                    ' and the control is added through what it returns rather than
                                    ' straight into the cell.
                                    td2.Controls.Add(GetUpdatePanel(fid, changeby, iTBDate, ""))


                                    ' Only the first focusable control generated gets focus on
                                    ' page load.
                                    If Not alreadSetfocus Then
                                        ' FocusOnPageLoad is an indexed property set with the
                                        ' argument False, and only the first such assignment in
                                        ' the form happens.
                                        .FocusOnPageLoad(False) = True
                                        alreadSetfocus = True
                                    End If

                                End With
                            Case "numeric", "int", "money", "intmoney", "idy"
                                ' Numeric fields get an iTextBoxNumeric with a fixed width of 100,
                                ' whatever the column length.
                                Dim iTB As New iTextBoxNumeric
                                ' precision must hold a number for numeric types, because CInt
                                ' fails on empty text.
                                iTB.Precision = CInt(precision)
                                iTB.HasSeparator = separator = "1"

                                ' "int" and "idy" share ItemIsInt, and "money" and "intmoney"
                                ' share ItemIsMoney.
                                Select Case fieldtype
                                    Case "numeric"
                                        iTB.NumericType = iItemType.ItemIsNumeric
                                    Case "int", "idy"
                                        iTB.NumericType = iItemType.ItemIsInt
                                    Case "money"
                                        iTB.NumericType = iItemType.ItemIsMoney
                                    Case "intmoney"
                                        iTB.NumericType = iItemType.ItemIsMoney
                                End Select


                                With iTB
                                    .ID = fid
                                    .Title = titlekey1
                                    .EnableViewState = False
                                    .Width = 100
                                    If Not dataClassName = "" Then .CssClass = dataClassName
                                    If Not dataStyles = "" Then .Attributes("style") = dataStyles
                                    If Me.PgMode = PageMode.Add Then
                                        .ReadOnly = isdisable = "1"
                                    ElseIf Me.PgMode = PageMode.Edit Then
                                        .ReadOnly = isgroup = "1" Or alowtbname = "1"
                                    End If
                                    If .ReadOnly = True Then
                                        .TabIndex = -1
                                    End If
                                    If allownull = "0" Then .AllowNull = False
                                    If Not alowMsgText = "" Then
                                        Dim sReader As New IO.StringReader(alowMsgText)
                                        Dim bAdd As Boolean = True
                                        If Not (sReader.ReadLine Is Nothing) Then

                                            Dim li As String = sReader.ReadLine
                                            If Not li Is Nothing Then
                                                If li.IndexOf("StartupScript") > -1 Then
                                                    .RegisterStartupScript(.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                                Else
                                                    .RegisterClientScriptBlock(.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                                End If
                                            End If
                                        End If
                                        sReader.Dispose()
                                    End If
                                    If autopb = True Then
                                        .AutoPostBack = True
                                    End If
                                    If _FieldsAndValue.Item("__EVENTTARGET") = fid Then
                                        ' As with the date box, the numeric field that raised the
                                        ' postback gets a fixed value and its TextChanged handler,
                                        ' while the others get tempValue.
                                        .iValue = "-999999"
                                        AddHandler CType(iTB, TextBox).TextChanged, AddressOf HandlePostBack
                                    Else

                                        .iValue = tempValue
                                    End If
                                    td2.Controls.Add(GetUpdatePanel(fid, changeby, iTB, ""))


                                    If Not alreadSetfocus Then
                                        .FocusOnPageLoad(False) = True
                                        alreadSetfocus = True
                                    End If
                                End With
                            Case "string"
                                ' Plain string fields get an iTextBox sized from the column
                                ' length.
                                Dim iTB As New iTextBox
                                'TextBox
                                If codedf = "dh" Then
                                    ' This ReadOnly is replaced by the mode rule set below.
                                    iTB.ReadOnly = True
                                End If
                                With iTB
                                    .ID = fid
                                    .Title = titlekey1
                                    .EnableViewState = False
                                    ' Width follows the column length: up to 30 gives 100, 31 to
                                    ' 60 gives 300, and over 60 gives 500. A length of -1 means
                                    ' unlimited; it gets width 300 and no MaxLength.
                                    If maxlen <= 30 Then
                                        .Width = 100
                                    ElseIf maxlen > 30 And maxlen <= 60 Then
                                        .Width = 300
                                    ElseIf maxlen > 60 Then
                                        .Width = 500
                                    End If
                                    ' Example: a column of length 50 gets width 300 and MaxLength
                                    ' 50, while a virtual field, sized 30, gets width 100 and
                                    ' MaxLength 30.
                                    If maxlen <> -1 Then
                                        .MaxLength = maxlen
                                    Else
                                        .Width = 300
                                    End If
                                    If Not dataClassName = "" Then .CssClass = dataClassName
                                    If Not dataStyles = "" Then .Attributes("style") = dataStyles
                                    If Me.PgMode = PageMode.Add Then
                                        .ReadOnly = isdisable = "1"
                                    ElseIf Me.PgMode = PageMode.Edit Then
                                        .ReadOnly = isgroup = "1" Or alowtbname = "1"
                                    End If
                                    If .ReadOnly = True Then
                                        .TabIndex = -1
                                    End If
                                    ' AllowNull is set both ways here. The date and numeric boxes
                                    ' only ever switch it off.
                                    .AllowNull = allownull = "1"

                                    If Not alowMsgText = "" Then
                                        Dim sReader As New IO.StringReader(alowMsgText)
                                        Dim bAdd As Boolean = True
                                        If Not (sReader.ReadLine Is Nothing) Then
                                            Dim li As String = sReader.ReadLine
                                            If Not li Is Nothing Then
                                                If li.IndexOf("StartupScript") > -1 Then
                                                    .RegisterStartupScript(.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                                Else
                                                    .RegisterClientScriptBlock(.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                                End If
                                            End If
                                        End If

                                        sReader.Dispose()
                                    End If
                                    If autopb = True Then
                                        .AutoPostBack = True
                                    End If
                                    ' The same event-target rule applies as for the other text
                                    ' boxes, with a different fixed value.
                                    If _FieldsAndValue.Item("__EVENTTARGET") = fid Then
                                        .iValue = "~!@#%$^^(&*)"
                                        AddHandler CType(iTB, TextBox).TextChanged, AddressOf HandlePostBack
                                    Else
                                        .iValue = tempValue
                                    End If

                                    td2.Controls.Add(GetUpdatePanel(fid, changeby, iTB, ""))

                                    If Not alreadSetfocus Then
                                        .FocusOnPageLoad(False) = True
                                        alreadSetfocus = True
                                    End If
                                End With

                        End Select


                    Case "02"  ''Checkboxlist
                        Dim iCheckboxlist As New iCheckBox
                        ' The upper-cased displaytype is also written on the cell as ValueType, so
                        ' the client sees which value pair the checkbox uses.
                        td2.Attributes("ValueType") = displaytype.ToUpper

                        ' Checkbox values are normalised to the pair named by displaytype, and
                        ' anything unrecognised falls back to "1"/"0". On a postback only "on"
                        ' counts as checked, because an unchecked box posts nothing. On a fresh
                        ' load the comparison is case-sensitive, so a stored "y" becomes "N".
                        Select Case displaytype.ToUpper
                            Case "YN"
                                ' Example for YN: on a postback a ticked box posts "on", which
                                ' becomes "Y". An unticked box posts nothing, so tempValue is
                                ' Nothing and becomes "N".
                                iCheckboxlist.ValueType = iValueType.YN
                                If Not NewLoad Then
                                    If tempValue = "on" Then
                                        tempValue = "Y"
                                    Else
                                        tempValue = "N"
                                    End If
                                ElseIf Not tempValue = "Y" Then
                                    tempValue = "N"
                                End If

                            Case "YESNO"
                                iCheckboxlist.ValueType = iValueType.YesNo
                                If Not NewLoad Then
                                    If tempValue = "on" Then
                                        tempValue = "YES"
                                    Else
                                        tempValue = "NO"
                                    End If
                                ElseIf Not tempValue = "YES" Then
                                    tempValue = "NO"
                                End If

                            Case "ONOFF" ' 开关
                                iCheckboxlist.ValueType = iValueType.ONOFF
                                If Not NewLoad Then
                                    If tempValue = "on" Then
                                        tempValue = "ON"
                                    Else
                                        tempValue = "OFF"
                                    End If
                                ElseIf Not tempValue = "ON" Then
                                    tempValue = "OFF"
                                End If

                            Case "OPENCLOSE" '开关
                                iCheckboxlist.ValueType = iValueType.OpenClose
                                If Not NewLoad Then
                                    If tempValue = "on" Then
                                        tempValue = "OPEN"
                                    Else
                                        tempValue = "CLOSE"
                                    End If
                                ElseIf Not tempValue = "OPEN" Then
                                    tempValue = "CLOSE"
                                End If

                            Case "TF" 'True or False
                                iCheckboxlist.ValueType = iValueType.TrueFalse
                                If Not NewLoad Then
                                    If tempValue = "on" Then
                                        tempValue = "TRUE"
                                    Else
                                        tempValue = "FALSE"
                                    End If
                                ElseIf Not tempValue = "TRUE" Then
                                    tempValue = "FALSE"
                                End If

                            Case Else
                                ' Any displaytype not listed, including an empty one, uses
                                ' ValueType l0 with the pair "1" and "0".
                                iCheckboxlist.ValueType = iValueType.l0
                                If Not NewLoad Then
                                    If tempValue = "on" Then
                                        tempValue = "1"
                                    Else
                                        tempValue = "0"
                                    End If
                                ElseIf Not tempValue = "1" Then
                                    tempValue = "0"
                                End If

                        End Select


                        ' Unlike the text boxes, the checkbox sets AutoPostBack directly from
                        ' autopb, so "0" turns it off explicitly.
                        iCheckboxlist.AutoPostBack = autopb
                        iCheckboxlist.ID = fid
                        If Not dataClassName = "" Then iCheckboxlist.CssClass = dataClassName
                        If Not dataStyles = "" Then iCheckboxlist.Attributes("style") = dataStyles

                        If Not alowMsgText = "" Then
                            Dim sReader As New IO.StringReader(alowMsgText)
                            Dim bAdd As Boolean = True
                            If Not (sReader.ReadLine Is Nothing) Then
                                Dim li As String = sReader.ReadLine
                                If Not li Is Nothing Then
                                    If li.IndexOf("StartupScript") > -1 Then
                                        iCheckboxlist.RegisterStartupScript(iCheckboxlist.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    Else
                                        iCheckboxlist.RegisterClientScriptBlock(iCheckboxlist.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    End If
                                End If
                            End If
                            sReader.Dispose()
                        End If
                        ' The checkbox that raised the postback is only wired to HandlePostBack,
                        ' and its value is still set from tempValue below.
                        If _FieldsAndValue.Item("__EVENTTARGET") = fid Then

                            AddHandler iCheckboxlist.CheckedChanged, AddressOf HandlePostBack

                        End If
                        If Me.PgMode = PageMode.Add Then
                            iCheckboxlist.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            iCheckboxlist.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If
                        If iCheckboxlist.ReadOnly = True Then
                            iCheckboxlist.TabIndex = -1
                        End If

                        td2.Controls.Add(GetUpdatePanel(fid, changeby, iCheckboxlist, ""))
                        ' The value is applied after the checkbox is placed in its panel, which is
                        ' the reverse of the text boxes' order.
                        iCheckboxlist.iValue = tempValue
                        If Not alreadSetfocus Then
                            iCheckboxlist.FocusOnPageLoad(False) = True
                            alreadSetfocus = True
                        End If
                    Case "03"  ''Dropdownlist
                        Dim iddl As New iDropDownList

                        iddl.ID = fid
                        iddl.Title = titlekey1


                        If Not dataClassName = "" Then iddl.CssClass = dataClassName
                        If Not dataStyles = "" Then iddl.Attributes("style") = dataStyles


                        ' The text field comes from datatextd and the value field from datavalued,
                        ' for both the SQL source and the XML source.
                        iddl.DataTextField = extbkey '绑定外表Key
                        iddl.DataValueField = extbvalue  '绑定本类值

                        Dim xmlflg As Boolean = False

                        ' An "xml::" prefix means the list comes from iXmlProvider using extbname.
                        ' The prefix is stripped first, so "xml::a=1" becomes "a=1". Without the
                        ' prefix, the conditions go through GetRealSQL and the result is used as
                        ' the bind source.
                        If (Left(ddlconditions, 5).ToLower = "xml::") Then
                            xmlflg = True
                            ddlconditions = Microsoft.VisualBasic.Right(ddlconditions, Len(ddlconditions) - 5)
                            ' After stripping, the filter still goes through GetRealSQL, and the
                            ' result is passed with extbname to iXmlProvider.GetDataView.
                            ddlconditions = GetRealSQL(ddlconditions, NewLoad, FormTable, FieldsAndValue)
                        ElseIf ddlconditions = "" Then
                            ' Only the dropdown rejects empty conditions. The radio list and the
                            ' list box pass an empty string on to GetRealSQL.
                            Throw New Exception("[" & titlekey1 & "] hasn't set the datasource!")
                        Else
                            ' For a non-XML source, the resolved string is kept in jsonstring and
                            ' handed to DataBind as its source.
                            jsonstring = GetRealSQL(ddlconditions, NewLoad, Me._FormTable, FieldsAndValue)
                        End If
                        iddl.AutoPostBack = autopb
                        ' For the dropdown, a blank entry is offered only when isblankD is "1".
                        Dim AllowBlank As Boolean = alowisblankD = "1"
                        ' AllowNull follows allownull while the blank entry follows isblankD, and
                        ' the two settings are independent.
                        iddl.AllowNull = allownull = "1" ''是否允许为空
                        If Not alowMsgText = "" Then
                            Dim sReader As New IO.StringReader(alowMsgText)
                            Dim bAdd As Boolean = True
                            If Not (sReader.ReadLine Is Nothing) Then
                                Dim li As String = sReader.ReadLine
                                If Not li Is Nothing Then
                                    If li.IndexOf("StartupScript") > -1 Then
                                        iddl.RegisterStartupScript(iddl.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    Else
                                        iddl.RegisterClientScriptBlock(iddl.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    End If
                                End If
                            End If
                            sReader.Dispose()
                        End If


                        If _FieldsAndValue.Item("__EVENTTARGET") = fid Then
                            If Not xmlflg Then
                                ' GetFieldType converts fieldtype for DataBind, and the label and
                                ' list box use the same conversion.
                                iddl.DataBind(jsonstring, AllowBlank, GetFieldType(fieldtype))
                            Else
                                Dim iddlView As DataView = iXmlProvider.GetDataView(extbname, ddlconditions)
                                iddl.DataBind(iddlView, AllowBlank, GetFieldType(fieldtype))
                            End If

                            ' The control that raised the postback is rebound with no selection
                            ' and then wired to HandlePostBack. Its stored value is not applied.
                            iddl.SelectedIndex = -1 ''不选中任何项
                            AddHandler iddl.SelectedIndexChanged, AddressOf HandlePostBack
                        Else
                            If Not xmlflg Then
                                Try
                                    iddl.DataBind(jsonstring, AllowBlank, GetFieldType(fieldtype))
                                    ' Binding and selection share one Try, so a stored value that
                                    ' fails to select is reported the same way as a failing
                                    ' source.
                                    iddl.iValue = tempValue
                                Catch ex As Exception
                                    ' The rethrown message starts with the resolved bind source,
                                    ' so a failing query can be seen in the error.
                                    Throw New Exception(jsonstring & vbCrLf & ex.Message)
                                End Try

                            Else
                                Try
                                    ' In the XML path, any error from loading, binding or
                                    ' selecting is caught and discarded, leaving the dropdown as
                                    ' far as it got.
                                    Dim iddlView As DataView = iXmlProvider.GetDataView(extbname, ddlconditions)
                                    iddl.DataBind(iddlView, AllowBlank, GetFieldType(fieldtype))
                                    iddl.iValue = tempValue
                                Catch ex As Exception
                                End Try

                            End If
                        End If
                        ' The dropdown does not keep its items in view state, and this is switched
                        ' off only after binding.
                        iddl.EnableViewState = False
                        If Me.PgMode = PageMode.Add Then
                            iddl.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            iddl.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If
                        ' A read-only dropdown also leaves the tab order.
                        If iddl.ReadOnly Then
                            iddl.TabIndex = -1
                        End If
                        td2.Controls.Add(GetUpdatePanel(fid, changeby, iddl, ""))

                        If Not alreadSetfocus Then
                            iddl.FocusOnPageLoad(False) = True
                            alreadSetfocus = True
                        End If
                    Case "04"  ''Radio 单选
                        Dim irbn As New iRadioButtonList
                        If autopb = True Then
                            irbn.AutoPostBack = True
                        End If
                        If Me.PgMode = PageMode.Add Then
                            irbn.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            irbn.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If
                        If irbn.ReadOnly Then
                            irbn.TabIndex = -1
                        End If
                        irbn.ID = fid

                        ' The radio list is laid out horizontally at 10 points and binds with
                        ' datatextd as text and datavalued as value.
                        irbn.Font.Size = FontUnit.Point(10)
                        irbn.RepeatDirection = RepeatDirection.Horizontal
                        irbn.DataTextField = extbkey '绑定外表Key

                        irbn.DataValueField = extbvalue  '绑定外表值
                        If Not dataClassName = "" Then irbn.CssClass = dataClassName
                        If Not dataStyles = "" Then irbn.Attributes("style") = dataStyles
                        If Not alowMsgText = "" Then
                            Dim sReader As New IO.StringReader(alowMsgText)
                            Dim bAdd As Boolean = True
                            If Not (sReader.ReadLine Is Nothing) Then
                                Dim li As String = sReader.ReadLine
                                If Not li Is Nothing Then
                                    If li.IndexOf("StartupScript") > -1 Then
                                        irbn.RegisterStartupScript(irbn.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    Else
                                        irbn.RegisterClientScriptBlock(irbn.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    End If
                                End If
                            End If
                            sReader.Dispose()
                        End If
                        ' The radio list repeats the dropdown's source handling, without the
                        ' empty-conditions check.
                        Dim isXMl As Boolean = False
                        If (Left(ddlconditions, 5).ToLower = "xml::") Then
                            isXMl = True
                            ddlconditions = Microsoft.VisualBasic.Right(ddlconditions, Len(ddlconditions) - 5)
                            ddlconditions = GetRealSQL(ddlconditions, NewLoad, FormTable, FieldsAndValue)
                        Else
                            jsonstring = GetRealSQL(ddlconditions, NewLoad, Me._FormTable, FieldsAndValue)
                        End If
                        Dim eventTarget As String = ""

                        ' eventTarget defaults to "" so StartsWith does not fail when no event
                        ' target was posted.
                        If Not FieldsAndValue("__EVENTTARGET") Is Nothing Then
                            eventTarget = FieldsAndValue("__EVENTTARGET")
                        End If
                        ' A radio list is matched when the event target starts with fid followed
                        ' by "$". The other controls need an exact match with fid.
                        If eventTarget.StartsWith(fid & "$") Then
                            ' On its own postback the list is rebound, left with no selection and
                            ' wired to HandlePostBack. The stored value is still applied
                            ' afterwards by the Try below.
                            If Not isXMl Then
                                ' The radio list's DataBind takes the source and an empty second
                                ' argument, with no blank-entry or field-type options.
                                irbn.DataBind(jsonstring, "")
                            Else
                                Dim irbnView As DataView = iXmlProvider.GetDataView(extbname, ddlconditions)

                                irbn.DataBind(irbnView, "")
                            End If
                            irbn.SelectedIndex = -1 ''不选中任何项
                            AddHandler irbn.SelectedIndexChanged, AddressOf HandlePostBack
                        Else
                            If Not isXMl Then
                                Try

                                    irbn.DataBind(jsonstring, "")

                                Catch ex As Exception

                                    Throw New Exception(jsonstring & vbCrLf & ex.Message)
                                End Try

                            Else
                                ' Unlike the dropdown, the XML path here is not inside a Try, so a
                                ' failing view or bind propagates.
                                Dim irbnView As DataView = iXmlProvider.GetDataView(extbname, ddlconditions)

                                irbn.DataBind(irbnView, "")
                            End If
                        End If

                        td2.Controls.Add(GetUpdatePanel(fid, changeby, irbn, ""))
                        Try
                            ' Any exception from setting the value is discarded, so a failing
                            ' selection does not stop the form being built.
                            irbn.iValue = tempValue
                        Catch ex As Exception
                        End Try
                        If Not alreadSetfocus Then
                            irbn.FocusOnPageLoad(False) = True
                            alreadSetfocus = True
                        End If

                    Case "05"  'Multiline TextBox
                        Dim iTB As New iTextBox
                        With iTB
                            ' The multi-line box has a fixed 100 by 500 size and, unlike the
                            ' single-line boxes, no MaxLength, no auto postback and no
                            ' event-target handling.
                            .TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
                            .Height = 100
                            .Width = 500

                            .ID = fid
                            .Title = titlekey1
                            .AllowNull = allownull = "1"

                            If Me.PgMode = PageMode.Add Then
                                .ReadOnly = isdisable = "1"
                            ElseIf Me.PgMode = PageMode.Edit Then
                                .ReadOnly = isgroup = "1" Or alowtbname = "1"
                            End If
                            If .ReadOnly = True Then
                                .TabIndex = -1
                            End If

                            If Not dataClassName = "" Then .CssClass = dataClassName
                            If Not dataStyles = "" Then .Attributes("style") = dataStyles
                            If Not alowMsgText = "" Then
                                Dim sReader As New IO.StringReader(alowMsgText)
                                Dim bAdd As Boolean = True
                                If Not (sReader.ReadLine Is Nothing) Then
                                    Dim li As String = sReader.ReadLine
                                    If Not li Is Nothing Then
                                        If li.IndexOf("StartupScript") > -1 Then
                                            .RegisterStartupScript(.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                        Else
                                            .RegisterClientScriptBlock(.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                        End If
                                    End If
                                End If
                                sReader.Dispose()
                            End If
                            td2.Controls.Add(GetUpdatePanel(fid, changeby, iTB, ""))
                            ' The value is set after the box is placed in its panel.
                            .iValue = tempValue
                        End With
                    ' Type 06 leaves its data cell empty.
                    Case "06"

                    Case "08" ''default Value
                        ' Type 08 shows the value in a label that has no read-only rule and never
                        ' takes focus.
                        Dim iL As New iLabel

                        iL.ID = fid
                        iL.EnableViewState = False
                        If Not dataClassName = "" Then iL.CssClass = dataClassName

                        If Not dataStyles = "" Then iL.Attributes("style") = dataStyles

                        ' ItemType is set from fieldtype through GetFieldType, the same conversion
                        ' the list controls use.
                        iL.ItemType = GetFieldType(fieldtype)
                        If Not alowMsgText = "" Then
                            ' Unlike the other types, the label registers its script text as a
                            ' client block with no line check.
                            iL.RegisterClientScriptBlock(iL.ClientID & "_HDB_" & ForProperty, alowMsgText)
                        End If
                        ' Label widths use the same steps, but lengths over 100 keep the default
                        ' width.
                        If maxlen <= 30 Then
                            ' Example: length 80 gives width 500, and length 200 sets no width. An
                            ' unlimited column, -1, falls in the first step and gives 100.
                            iL.Width = 100
                        ElseIf maxlen > 30 And maxlen <= 60 Then
                            iL.Width = 300
                        ElseIf maxlen > 60 And maxlen <= 100 Then
                            iL.Width = 500
                        End If

                        td2.Controls.Add(GetUpdatePanel(fid, changeby, iL, ""))
                        ' The label's Text keeps the raw value, while the child literal carries an
                        ' HTML-encoded copy of it.
                        iL.Text = tempValue
                        ' shown as text: Text keeps the value as it is saved
                        iL.Controls.Add(New LiteralControl(System.Web.HttpUtility.HtmlEncode(tempValue)))

                    Case "09" '' Listbox
                        Dim iLB As New iListBox
                        iLB.ID = fid

                        If Not dataClassName = "" Then iLB.CssClass = dataClassName
                        If Not dataStyles = "" Then iLB.Attributes("style") = dataStyles


                        iLB.DataTextField = extbkey '绑定外表Key
                        iLB.DataValueField = extbvalue  '绑定本类值
                        ' The list box allows several selections. Its value is passed to DataBind
                        ' as the selection and is set again through iValue.
                        iLB.SelectionMode = ListSelectionMode.Multiple
                        ' The list box has no "xml::" handling, so its conditions always go
                        ' through GetRealSQL.
                        jsonstring = GetRealSQL(ddlconditions, NewLoad, Me._FormTable, FieldsAndValue)
                        If autopb = True Then
                            iLB.AutoPostBack = True
                        End If
                        Dim AllowBlank As Boolean
                        ' For the list box, AllowBlank is true when isblankD is anything other
                        ' than "1".
                        If Not alowisblankD = "1" Then
                            ' Example: isblankD "1" gives a blank entry to a dropdown but none to
                            ' a list box.
                            AllowBlank = True
                        Else
                            AllowBlank = False
                        End If

                        If Not alowMsgText = "" Then
                            Dim sReader As New IO.StringReader(alowMsgText)
                            Dim bAdd As Boolean = True
                            If Not (sReader.ReadLine Is Nothing) Then
                                Dim li As String = sReader.ReadLine
                                If Not li Is Nothing Then
                                    If li.IndexOf("StartupScript") > -1 Then
                                        iLB.RegisterStartupScript(iLB.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    Else
                                        iLB.RegisterClientScriptBlock(iLB.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    End If
                                End If
                            End If
                            sReader.Dispose()
                        End If
                        If _FieldsAndValue.Item("__EVENTTARGET") = fid Then
                            ' On its own postback the list box binds with no selection and is
                            ' wired to HandlePostBack. Otherwise tempValue goes to DataBind as the
                            ' selected value.
                            iLB.DataBind(jsonstring, AllowBlank, GetFieldType(fieldtype), "")
                            iLB.SelectedIndex = -1 ''不选中任何项
                            AddHandler iLB.SelectedIndexChanged, AddressOf HandlePostBack
                        Else
                            iLB.DataBind(jsonstring, AllowBlank, GetFieldType(fieldtype), tempValue)
                        End If

                        iLB.EnableViewState = False

                        If Me.PgMode = PageMode.Add Then
                            iLB.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            iLB.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If
                        If iLB.ReadOnly Then
                            iLB.TabIndex = -1
                        End If
                        Try
                            ' iValue is then set from tempValue in both cases, inside a Try whose
                            ' exceptions are discarded.
                            iLB.iValue = tempValue
                        Catch ex As Exception

                        End Try
                        td2.Controls.Add(GetUpdatePanel(fid, changeby, iLB, ""))
                        If Not alreadSetfocus Then
                            iLB.FocusOnPageLoad(False) = True
                            alreadSetfocus = True
                        End If

                    Case "10" ' Form
                        ' Type 10 is an HTML input button captioned with the translated title. It
                        ' has no update panel, no value and never takes focus.
                        Dim hForm As New iHtmlInputButton

                        hForm.ID = fid
                        hForm.Value = titlekey1

                        If Not dataClassName = "" Then hForm.Attributes("class") = dataClassName
                        If Not dataStyles = "" Then hForm.Attributes("style") = dataStyles
                        If Me.PgMode = PageMode.Add Then
                            hForm.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            hForm.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If
                        If hForm.ReadOnly Then
                            hForm.TabIndex = -1
                            ' A read-only input button is also greyed by an inline colour.
                            hForm.Style("color") = "gray"
                        End If
                        If Not alowMsgText = "" Then
                            Dim sReader As New IO.StringReader(alowMsgText)
                            Dim bAdd As Boolean = True
                            If Not (sReader.ReadLine Is Nothing) Then
                                Dim li As String = sReader.ReadLine
                                If Not li Is Nothing Then
                                    If li.IndexOf("StartupScript") > -1 Then
                                        hForm.RegisterStartupScript(hForm.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    Else
                                        hForm.RegisterClientScriptBlock(hForm.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    End If
                                End If
                            End If
                            sReader.Dispose()
                        End If

                        ' The button goes straight into the cell, without GetUpdatePanel.
                        td2.Controls.Add(hForm)
                    Case "11"
                        Dim iSForm As New iSelectForm

                        ' As with the string text box, this ReadOnly is replaced by the mode rule
                        ' below in Add and Edit mode and lasts only in other modes.
                        If codedf = "dh" Then
                            iSForm.ReadOnly = True
                        End If
                        iSForm.ID = fid
                        iSForm.Title = titlekey1

                        iSForm.EnableViewState = False

                        If Not dataClassName = "" Then iSForm.CssClass = dataClassName
                        If Not dataStyles = "" Then iSForm.cssStyle = dataStyles
                        If Me.PgMode = PageMode.Add Then
                            iSForm.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            iSForm.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If

                        If iSForm.ReadOnly = True Then
                            iSForm.TabIndex = -1
                        End If

                        iSForm.AllowNull = allownull = "1"
                        iSForm.EnableViewState = False
                        ' DataSchema and FieldID give the control the Gid and fid, and
                        ' AutoPostBack follows autopb both ways.
                        iSForm.DataSchema = Me.Gid
                        iSForm.FieldID = fid
                        iSForm.AutoPostBack = autopb

                        ' Only the exact lowercase values textandvalue and onlyvalue are
                        ' recognised. Anything else, including an empty value, shows text only.
                        If displaytype = "textandvalue" Then
                            iSForm.DisplayType = iDisplayType.textandvalue
                        ElseIf displaytype = "onlyvalue" Then
                            iSForm.DisplayType = iDisplayType.onlyvalue
                        Else
                            iSForm.DisplayType = iDisplayType.onlytext
                        End If
                        Dim params As String = ""
                        Dim changeBys As String = CStr(drs("changeby"))
                        ' Each name in changeby adds "&name=value" with the value URL-encoded, and
                        ' empty names are skipped. Example: for changeby "a,b" the result is
                        ' "&a=1&b=2".
                        For Each param As String In Split(changeBys, ",")
                            If Not param = "" Then
                                ' GetValueFromTable supplies the value for each name, and
                                ' UrlEncode keeps characters such as & inside one parameter.
                                params &= "&" & param & "=" & System.Web.HttpContext.Current.Server.UrlEncode(GetValueFromTable(param))
                            End If
                        Next


                        ' For type 11 the row's ddlconditions is never used. The text query is
                        ' built only from the XML in MsgVal, and stays empty when MsgVal is empty.
                        ddlconditions = ""
                        ' For type 11, MsgVal holds XML rather than script. Its first RVOTHER row
                        ' must carry tWidth, tHeight, DataValueD, DataTextD, JoinConditions,
                        ' DataTextL and ExtbName. A missing table or column throws.
                        If Not alowMsgText = "" Then
                            Dim xmlds As New DataSet
                            Dim str As New IO.StringReader(alowMsgText)
                            Dim xmlSettings As New System.Xml.XmlReaderSettings
                            ' DTDs are refused and no resolver is set, so the XML is read without
                            ' fetching external entities.
                            xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                            xmlSettings.XmlResolver = Nothing
                            ' InferSchema builds the tables from the XML itself, so RVOTHER and
                            ' its columns exist only if the XML contains them.
                            xmlds.ReadXml(System.Xml.XmlReader.Create(str, xmlSettings), XmlReadMode.InferSchema)

                            ' Only the first RVOTHER row is read, and any later rows are ignored.
                            Dim twidth As String = CStr(xmlds.Tables("RVOTHER").Rows(0).Item("tWidth"))
                            Dim tHeight As String = CStr(xmlds.Tables("RVOTHER").Rows(0).Item("tHeight"))

                            ' These values replace the row's datavalued and datatextd for this
                            ' field only, since both are reloaded on the next pass.
                            extbvalue = CStr(xmlds.Tables("RVOTHER").Rows(0).Item("DataValueD"))
                            extbkey = CStr(xmlds.Tables("RVOTHER").Rows(0).Item("DataTextD"))

                            ' JoinConditions is placed directly after the table name in the query
                            ' that is built below.
                            ddlconditions = CStr(xmlds.Tables("RVOTHER").Rows(0).Item("JoinConditions"))
                            Dim showTextFields As String = CStr(xmlds.Tables("RVOTHER").Rows(0).Item("DataTextL"))
                            Dim showExt As String = CStr(xmlds.Tables("RVOTHER").Rows(0).Item("ExtbName"))

                            ' With no DataTextL, the shown field defaults to ExtbName.DataTextD,
                            ' for example "cust.name". The query then becomes "Select cust.name
                            ' From <table> <JoinConditions>".
                            If showTextFields = "" Then showTextFields = showExt & "." & extbkey

                            ddlconditions = "Select " & showTextFields & " From " & tableName & " " & ddlconditions
                            ' The DataSet is disposed once the values have been copied out.
                            xmlds.Dispose()

                            ' Dialog sizes are applied only when the XML values are numeric.
                            ' Otherwise the control's own size is kept.
                            If IsNumeric(twidth) Then iSForm.DialogWidth = CInt(twidth)

                            If IsNumeric(tHeight) Then iSForm.DialogHeight = CInt(tHeight)
                        End If
                        iSForm.DataValueField = extbvalue
                        iSForm.DataTextField = extbkey
                        iSForm.Parameters = params
                        ' Text is whatever GetFormLeftJoinText returns for the query, table name,
                        ' schema, posted values and load flag. With an empty MsgVal, it receives
                        ' an empty query.
                        iSForm.Text = GetFormLeftJoinText(ddlconditions, tableName, ColumnSchema, FieldsAndValue, NewLoad)

                        Try

                            ' The select form follows the same event-target rule as the text
                            ' boxes, with the same fixed value as the string box, and any
                            ' exception while setting the value is discarded.
                            If _FieldsAndValue.Item("__EVENTTARGET") = fid Then
                                iSForm.iValue = "~!@#%$^^(&*)"
                                AddHandler iSForm.iValueChanged, AddressOf HandlePostBack

                            Else
                                iSForm.iValue = tempValue
                            End If

                        Catch ex As Exception
                        End Try
                        td2.Controls.Add(GetUpdatePanel(fid, changeby, iSForm, ""))

                        If Not alreadSetfocus Then
                            iSForm.FocusOnPageLoad(False) = True
                            alreadSetfocus = True
                        End If
                    Case "12"
                        ' Type 12 is an iDropDownInput that sends its lookups to QueryHandle.aspx
                        ' and shows the text returned by getControlText.
                        Dim iSForm As New iDropDownInput


                        If codedf = "dh" Then
                            iSForm.ReadOnly = True
                        End If
                        iSForm.ID = fid
                        iSForm.Title = titlekey1

                        iSForm.EnableViewState = False
                        If Not dataClassName = "" Then iSForm.CssClass = dataClassName
                        If Not dataStyles = "" Then iSForm.cssStyle = dataStyles

                        ' The width follows colspan: 1 gives 100px, 3 gives 300px, 5 gives 500px,
                        ' and any other value gives 100px.
                        If colspan = 1 Then
                            ' Example: colspan 2 or 4 falls to the last branch and gives 100px.
                            iSForm.Width = Unit.Pixel(100)
                        ElseIf colspan = 3 Then
                            iSForm.Width = Unit.Pixel(300)
                        ElseIf colspan = 5 Then
                            iSForm.Width = Unit.Pixel(500)
                        Else
                            iSForm.Width = Unit.Pixel(100)
                        End If
                        If Me.PgMode = PageMode.Add Then
                            iSForm.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            iSForm.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If
                        If iSForm.ReadOnly = True Then
                            iSForm.TabIndex = -1
                        End If
                        ' AllowNull is only switched off here, as with the date and numeric boxes.
                        If allownull = "0" Then iSForm.AllowNull = False
                        If autopb = True Then
                            iSForm.AutoPostBack = True
                        End If
                        If displaytype = "textandvalue" Then
                            iSForm.DisplayType = iDisplayType.textandvalue
                        ElseIf displaytype = "onlyvalue" Then
                            iSForm.DisplayType = iDisplayType.onlyvalue
                        Else
                            iSForm.DisplayType = iDisplayType.onlytext
                        End If
                        iSForm.Gid = Me.Gid
                        iSForm.DataValueField = extbvalue
                        iSForm.DataTextField = extbkey
                        ' The lookup URL is relative to the page and points to QueryHandle.aspx in
                        ' a common folder one level up.
                        iSForm.URL = "../common/QueryHandle.aspx"
                        Dim changeBys As String = CStr(drs("changeby"))
                        ' Here the parameter string starts with fid, so FieldID becomes, for
                        ' example, "f1&a=1&b=2".
                        Dim params As String = fid

                        For Each param As String In Split(changeBys, ",")
                            If Not param = "" Then
                                params &= "&" & param & "=" & System.Web.HttpContext.Current.Server.UrlEncode(GetValueFromTable(param))
                            End If
                        Next

                        ' FieldID carries the field id and the dependent values together in one
                        ' string.
                        iSForm.FieldID = params
                        If Not alowMsgText = "" Then

                            Dim sReader As New IO.StringReader(alowMsgText)
                            Dim bAdd As Boolean = True
                            If Not (sReader.ReadLine Is Nothing) Then
                                Dim li As String = sReader.ReadLine
                                If Not li Is Nothing Then
                                    If li.IndexOf("StartupScript") > -1 Then
                                        iSForm.RegisterStartupScript(iSForm.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    Else
                                        iSForm.RegisterClientScriptBlock(iSForm.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    End If
                                End If
                            End If


                            sReader.Dispose()
                        End If
                        ' getControlText receives the row's own ddlconditions, unlike type 11,
                        ' together with the source, value field, text field, current value, posted
                        ' values and load flag.
                        iSForm.Text = getControlText(ddlconditions, extbname, extbvalue, extbkey, tempValue, _FieldsAndValue, NewLoad)
                        Try
                            If _FieldsAndValue.Item("__EVENTTARGET") = fid Then
                                iSForm.iValue = "~!@#%$^^(&*)"
                                AddHandler iSForm.OnSelectedChange, AddressOf HandlePostBack
                            Else
                                iSForm.iValue = tempValue
                            End If
                        Catch ex As Exception
                        End Try

                        td2.Controls.Add(GetUpdatePanel(fid, changeby, iSForm, ""))
                        If Not alreadSetfocus Then
                            iSForm.FocusOnPageLoad(False) = True
                            alreadSetfocus = True
                        End If
                    Case "13"  'Button
                        ' Type 13 buttons use the translated title as their caption and share the
                        ' colspan width steps of type 12.
                        Dim iBtn As New iButton
                        iBtn.ID = fid

                        iBtn.Text = titlekey1

                        iBtn.EnableViewState = False

                        If colspan = 1 Then
                            iBtn.Width = Unit.Pixel(100)
                        ElseIf colspan = 3 Then
                            iBtn.Width = Unit.Pixel(300)
                        ElseIf colspan = 5 Then
                            iBtn.Width = Unit.Pixel(500)
                        Else
                            iBtn.Width = Unit.Pixel(100)
                        End If

                        If Not dataClassName = "" Then iBtn.CssClass = dataClassName
                        If Not dataStyles = "" Then iBtn.Attributes("style") = dataStyles
                        If Me.PgMode = PageMode.Add Then
                            iBtn.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            iBtn.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If

                        If iBtn.ReadOnly = True Then
                            iBtn.TabIndex = -1
                        End If

                        ' Every button is wired to HandlePostBack, whatever the event target.
                        AddHandler iBtn.Click, AddressOf HandlePostBack

                        ' The button is added straight to the cell without GetUpdatePanel and has
                        ' no script settings.
                        td2.Controls.Add(iBtn)
                        ' A button claims the focus slot without taking focus, so no later field
                        ' gets focus either.
                        If Not alreadSetfocus Then
                            alreadSetfocus = True
                        End If
                    Case "14" '' image
                        ' Type 14 pairs a hidden text box, which holds the value, with an input
                        ' button that opens the preview.
                        Dim imageText As New iTextBox
                        With imageText

                            .ID = fid

                            .Title = titlekey1

                            .EnableViewState = False

                            ' The image value is kept in a hidden text box, and the button only
                            ' opens the preview. The preview URL carries gid, fid and the column
                            ' length, and leaves imagefilename empty.
                            .Attributes("style") = "display:none"

                            .Width = 0

                            .AllowNull = allownull = "1"
                            ' The hidden box limits its input to the column length unless the
                            ' column is unlimited.
                            If Not maxlen = -1 Then
                                .MaxLength = maxlen
                            End If
                        End With

                        Dim hForm As New iHtmlInputButton

                        ' The button caption comes from iMessage.GetString("imageSelect").
                        hForm.Value = iMessage.GetString("imageSelect")
                        hForm.Attributes("style") = "Width:100px"
                        If Not dataClassName = "" Then hForm.Attributes("class") = dataClassName
                        ' A dataStyles value replaces the whole style attribute, including the
                        ' 100px width.
                        If Not dataStyles = "" Then hForm.Attributes("style") = dataStyles
                        If Me.PgMode = PageMode.Add Then
                            hForm.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            hForm.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If

                        If hForm.ReadOnly Then
                            hForm.TabIndex = -1
                        End If
                        ' The script call receives the hidden box's ClientID and a QueryHandle URL
                        ' built from Gid, fid and maxlen. Example: gid g1, fid photo and maxlen
                        ' 200 give "?gid=g1&fid=photo&fieldlength=200&imagefilename=".
                        Dim myOnClick As String = "BelnerenScript_WebControls_iImagePreView_Show('" & imageText.ClientID & "','../common/QueryHandle.aspx?gid=" & Me.Gid & "&fid=" & fid & "&fieldlength=" & CStr(maxlen)
                        myOnClick &= "&imagefilename=');"
                        hForm.Attributes("onclick") = myOnClick
                        imageText.iValue = tempValue
                        td2.Wrap = False
                        td2.Controls.Add(imageText)
                        td2.Controls.Add(hForm)
                        ' Focus goes to the hidden text box, not to the button.
                        If Not alreadSetfocus Then
                            imageText.FocusOnPageLoad(False) = True
                            alreadSetfocus = True
                        End If
                    Case "15"
                        ' Type 15 is an iSelectDate whose style goes through cssStyle, like types
                        ' 11 and 12.
                        Dim iTBDate As New iSelectDate

                        iTBDate.ID = fid
                        iTBDate.Title = titlekey1
                        iTBDate.EnableViewState = False
                        If Not dataClassName = "" Then iTBDate.CssClass = dataClassName
                        If Not dataStyles = "" Then iTBDate.cssStyle = dataStyles
                        If Me.PgMode = PageMode.Add Then
                            iTBDate.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            iTBDate.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If

                        If (iTBDate.ReadOnly) Then
                            iTBDate.TabIndex = -1
                        End If
                        iTBDate.AllowNull = allownull = "1"
                        If autopb = True Then
                            iTBDate.AutoPostBack = True
                        End If
                        ' The date selector that raised the postback gets a fixed date and its
                        ' DateChanged handler, while the others get tempValue. Its value is set
                        ' before the script text, the reverse of most other types.
                        If _FieldsAndValue.Item("__EVENTTARGET") = fid Then

                            iTBDate.iValue = "9999/12/31"
                            AddHandler iTBDate.DateChanged, AddressOf HandlePostBack
                        Else

                            iTBDate.iValue = tempValue
                        End If

                        If Not alowMsgText = "" Then
                            Dim sReader As New IO.StringReader(alowMsgText)
                            Dim bAdd As Boolean = True
                            If Not (sReader.ReadLine Is Nothing) Then
                                Dim li As String = sReader.ReadLine
                                If Not li Is Nothing Then
                                    If li.IndexOf("StartupScript") > -1 Then
                                        iTBDate.RegisterStartupScript(iTBDate.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    Else
                                        iTBDate.RegisterClientScriptBlock(iTBDate.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    End If
                                End If
                            End If
                            sReader.Dispose()
                        End If
                        td2.Controls.Add(GetUpdatePanel(fid, changeby, iTBDate, ""))

                        If Not alreadSetfocus Then
                            iTBDate.FocusOnPageLoad(False) = True
                            alreadSetfocus = True
                        End If
                    Case "16"
                        Dim icb As iHtmlImportButton
                        ' Type 16 is an import button tied to this Gid and fid. It is added
                        ' directly to the cell and never takes focus.
                        icb = New iHtmlImportButton

                        icb.DataSchema = Me.Gid
                        icb.FieldID = fid
                        icb.ID = fid

                        icb.Value = titlekey1
                        icb.Attributes("style") = "Width:100px"
                        If Not dataClassName = "" Then icb.Attributes("class") = dataClassName
                        ' As with the image button, dataStyles replaces the default 100px width
                        ' style.
                        If Not dataStyles = "" Then icb.Attributes("style") = dataStyles
                        If Me.PgMode = PageMode.Add Then
                            icb.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            icb.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If

                        If icb.ReadOnly Then
                            icb.TabIndex = -1
                        End If

                        If Not alowMsgText = "" Then
                            ' The import button takes MsgVal as its XML settings rather than as
                            ' script.
                            icb.XmlSettings = alowMsgText
                        End If
                        td2.Wrap = False
                        td2.Controls.Add(icb)
                    Case "17" ' HTML EDIT
                        ' Type 17 is an HTML editor whose files live under ~/common/iHtmlEditor/
                        ' and whose height is set to fill its cell.
                        Dim ic As New iHtmlEditor
                        ic.ID = fid

                        ic.Title = titlekey1
                        ic.EnableViewState = False
                        ic.BasePath = "~/common/iHtmlEditor/"
                        ic.Height = Unit.Percentage(100)
                        ' The class and style go on the data cell rather than on the editor, so
                        ' they apply to the cell the editor fills.
                        If Not dataClassName = "" Then
                            td2.Attributes("class") = dataClassName
                        End If
                        If Not dataStyles = "" Then
                            td2.Attributes("style") = dataStyles
                        End If
                        If Me.PgMode = PageMode.Add Then
                            ic.ReadOnly = isdisable = "1"
                        ElseIf Me.PgMode = PageMode.Edit Then
                            ic.ReadOnly = isgroup = "1" Or alowtbname = "1"
                        End If
                        ' The editor takes tempValue directly. It has no event-target handling and
                        ' never takes focus.
                        ic.iValue = tempValue

                        If Not alowMsgText = "" Then
                            Dim sReader As New IO.StringReader(alowMsgText)
                            Dim bAdd As Boolean = True
                            If Not (sReader.ReadLine Is Nothing) Then
                                Dim li As String = sReader.ReadLine
                                If Not li Is Nothing Then
                                    If li.IndexOf("StartupScript") > -1 Then
                                        ic.RegisterStartupScript(ic.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    Else
                                        ic.RegisterClientScriptBlock(ic.ClientID & "_HDB_" & ForProperty, alowMsgText)
                                    End If
                                End If
                            End If
                            sReader.Dispose()
                        End If

                        td2.Controls.Add(GetUpdatePanel(fid, changeby, ic, ""))
                End Select

                ' In Add mode, fields with checkkey "1" get a red star. They also get an onchange
                ' hook that runs the key check for this form. The script key includes fid, so it
                ' is registered once per field.
                If pkey1 = "1" And isdisplay And Me.PgMode = PageMode.Add Then
                    ' The star is placed after the control, inside the same data cell.
                    Dim keyMark As New Literal
                    keyMark.Text = "<font color='red'>*</font>"
                    td2.Controls.Add(keyMark)
                    ' The hook calls BelnerenScript_Web_WebControls_CheckKey with Gid when the
                    ' element with id fid changes, and it is attached through jsbase.addEvent at
                    ' startup.
                    _Page.ClientScript.RegisterStartupScript(GetType(String), fid & "_Check_Key", "jsbase.addEvent(document.getElementById('" & fid & "'),""onchange"", function() { BelnerenScript_Web_WebControls_CheckKey('" & Me.Gid & "') });", True)
                End If
            End If
        Next

        ' strAllkey lists every key column with a trailing semicolon, for example "id;code;".
        If Me.PgMode = PageMode.Add Then
            ' The key list is emitted only in Add mode, alongside the per-field key checks
            ' registered in the loop.
            _Page.ClientScript.RegisterClientScriptBlock(GetType(String), "All_Check_Key", "var Belneren_Web_WebControls_AllKeys='" & strAllkey & "';", True)
        End If

        ' ColumnSchema is disposed only now because type 11 needed it during the loop.
        Pkey = Nothing
        drs = Nothing
        ColumnSchema.Dispose()
        ' With a single row there is nothing to balance, so the span adjustment runs only when
        ' there are two or more rows.
        If FormTable.Rows.Count > 1 Then
            Dim headCellCount As Integer = 0
            Dim dataCellCount As Integer = 0
            ' Padding cells are plain TableCell objects, whose ColumnSpan defaults to 0, so they
            ' add nothing to these sums.
            For Each tc As TableCell In FormTable.Rows(0).Cells
                headCellCount += tc.ColumnSpan
            Next
            Dim tr As TableRow = FormTable.Rows(FormTable.Rows.Count - 1)
            For Each tc As TableCell In tr.Cells
                dataCellCount += tc.ColumnSpan
            Next
            ' The last row is widened to match the first. Example: if the first row spans 6
            ' columns and the last row spans 4, the last cell's ColumnSpan becomes (6-4)*2+1 = 5.
            If headCellCount > dataCellCount Then
                tr.Cells(tr.Cells.Count - 1).ColumnSpan = ((headCellCount - dataCellCount) * 2) + 1
            End If
        End If

        ' The form is delivered through FormTable, FormJason and the registered scripts, not
        ' through the return value.
        Return ""
    End Function
#End Region

End Class
