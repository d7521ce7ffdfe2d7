' Builds a batch-edit grid from field metadata rows in the "apfield" records that match this
' object's Gid. GeterateBatchGrid turns each row into an iBoundField column on GridView and sets
' its header, alignment, format string and ControlType. For fields that are shown and not
' disabled, it also creates an editor control in HiddenPanel whose ID matches the column's
' ControlID. GenerateGridHeader builds a separate one-row header table from the same metadata, and
' GetUpdatePanel optionally wraps a control in a conditional UpdatePanel. All three depend on
' class state such as Gid, Pgid, GridView, Grid, FormTable and FieldsAndValue.
Imports System.Text
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.IO
Imports System.Web.UI
Imports Belneren.Web.Business.iCommon
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Common.iGlobal
Imports Belneren.Web.UI.WebControls
Partial Public Class Hdb
    Implements IDisposable
#Region "产生批处理表格"
    ''' <summary>
    ''' Returns an empty string in every path; the real output is the columns added to GridView, the
    ''' editors added to HiddenPanel and any scripts registered on the page. Throws when no metadata
    ''' rows match Gid.
    ''' </summary>
    Public Function GeterateBatchGrid(ByVal HiddenPanel As iPanel, ByVal ParentRequest As iPanel, Optional ByVal _IsPostBack As Boolean = False) As String
        Dim tmpfieldtype, tmpfield, tmpvisible, tmpcodeft, tmpfname As String
        Dim tmpisdisplay, tmpisdisable, tmpisblankD As String
        Dim tmpexname, tmpForProperty, tmpChangeBy As String
        Dim tmpTitleClassName, tmpClassName As String
        Dim tmpTitleStyles, tmpStyles, tmpDisplayType, tmpMsgVal As String
        Dim tmpDataTextField, tmpDataTextDescField, tmpDataTextConditions, tmpDataValueField, tmpAllowNull As String
        Dim tmpPrecision, tmpSeparator As String
        Dim tmpisAutoPostBack As Boolean = False


        ' TableName and DataSchema go on the edit grid before any column is built, so each column
        ' belongs to this batch table and schema.
        CType(GridView, iEditGridView).TableName = "BatchTableName"
        CType(GridView, iEditGridView).DataSchema = Me.Gid
        ' Sorting by isdisplay descending and then porder puts the displayed columns first, in
        ' porder, and the hidden value-carrying columns after them.
        Dim mydtb As DataRow() = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Me.Gid & "'", "isdisplay desc,porder asc")
        If mydtb.Length <> 0 Then
            For Each nRow As DataRow In mydtb
                tmpfield = nRow("fid")
                tmpvisible = CStr(nRow("ishplink"))
                tmpfname = Utility.iMessage.GetTitle(nRow("titlekey1"), nRow("fname"))
                tmpfieldtype = nRow("fieldtype")
                tmpisdisplay = nRow("isdisplay")
                tmpcodeft = nRow("codeft")
                ' An empty control-type code falls back to "01", the plain text, numeric, date or
                ' month editor chosen by field type.
                If tmpcodeft = "" Or tmpcodeft Is Nothing Then tmpcodeft = "01"
                tmpexname = Trim(nRow("extbname"))
                tmpDataTextField = nRow("DataTextl")
                tmpDataTextDescField = nRow("datatextd")
                tmpDataTextConditions = nRow("ddlconditions")
                tmpDataValueField = nRow("datavalued")
                tmpAllowNull = nRow("allownull")
                tmpTitleClassName = nRow("titleClassName")
                tmpTitleStyles = nRow("titleStyles")
                tmpClassName = nRow("dataClassName")
                tmpStyles = nRow("dataStyles")
                tmpDisplayType = nRow("displaytype")
                tmpMsgVal = nRow("MsgVal")
                tmpisdisable = nRow("isdisable")
                tmpisblankD = nRow("isblankD")
                tmpForProperty = nRow("ForProperty")
                tmpChangeBy = nRow("changeby")
                tmpPrecision = nRow("precision")
                tmpSeparator = nRow("separator")
                ' Any autopb value other than "0", including an empty one, turns on auto postback
                ' for the column.
                If nRow("autopb") = "0" Then
                    tmpisAutoPostBack = False
                Else
                    tmpisAutoPostBack = True
                End If

                ' Overwriting tmpvisible with "0" discards the ishplink value, so the branch below
                ' depends only on isdisplay being "1".
                tmpvisible = "0"
                If tmpisdisplay = "1" And tmpvisible = "0" Then
                    Dim Newbf As New iBoundField
                    Newbf.Visible = True
                    Newbf.HeaderText = tmpfname
                    Newbf.DataValueField = tmpfield
                    Newbf.isDisplay = True
                    ' A disabled field becomes read-only and, unless it is a checkbox ("02"), is
                    ' switched to code "08", which reaches Case Else and renders as a Label. For
                    ' example, a disabled "03" drop-down shows only its value as text.
                    If tmpisdisable = "1" Then
                        Newbf.ReadOnly = True
                        If tmpcodeft <> "02" Then tmpcodeft = "08"
                    Else
                        ' Editable columns get a light green background, but a non-empty
                        ' dataStyles value later replaces this Style entirely.
                        Newbf.Style = "background-color:lightgreen;"
                    End If
                    Dim tmpisPrimaryKey As Boolean = False
                    Newbf.isPrimaryKey = tmpisPrimaryKey
                    Newbf.ChangeByField = tmpChangeBy
                    Newbf.AutoPostBack = tmpisAutoPostBack
                    ' Only an allownull value of exactly "0" makes the column required; that same
                    ' value also gives the header its bold blue styling below.
                    Newbf.AllowEmpty = (tmpAllowNull <> "0")
                    ' The text field is used only when both an external table name and a DataTextl
                    ' value are present; otherwise the column binds only DataValueField.
                    If tmpexname <> "" And tmpDataTextField <> "" Then
                        Newbf.DataTextField = tmpDataTextField
                    Else
                        Newbf.DataTextField = ""
                    End If
                    ' This ID has the same form as the editor IDs built below (field plus
                    ' "_GridViewEdit"), which pairs each column with its editor in HiddenPanel.
                    Newbf.ControlID = tmpfield & "_GridViewEdit"
                    Newbf.ItemType = GetFieldType(tmpfieldtype)
                    If (tmpfieldtype = "numeric" Or tmpfieldtype = "money" Or tmpfieldtype = "int" Or tmpfieldtype = "idy" Or tmpfieldtype = "intmoney") Then
                        Newbf.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
                        Newbf.ItemStyle.HorizontalAlign = HorizontalAlign.Right
                    Else
                        Newbf.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
                        Newbf.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                    End If
                    ' tmpisPrimaryKey is always False here, so only the else branch, based on
                    ' allownull, decides the header colour and weight.
                    If tmpisPrimaryKey Then
                        Newbf.HeaderStyle.ForeColor = Drawing.Color.Red
                        Newbf.HeaderStyle.Font.Bold = False
                    Else
                        If tmpAllowNull = "0" Then
                            Newbf.HeaderStyle.ForeColor = Drawing.Color.Blue
                            Newbf.HeaderStyle.Font.Bold = True
                        Else
                            Newbf.HeaderStyle.ForeColor = Drawing.Color.DarkBlue
                            Newbf.HeaderStyle.Font.Bold = False
                        End If
                    End If
                    Newbf.HeaderStyle.Wrap = False
                    Newbf.ItemStyle.Wrap = False
                    ' Script text in MsgVal is registered on the page only when it has at least
                    ' two lines. The first line is read and dropped, and the second decides the
                    ' registration type.
                    If tmpMsgVal <> "" Then
                        Dim objReader As StringReader
                        Dim StrLine As String
                        objReader = New StringReader(tmpMsgVal)
                        Dim firstrow As Boolean = True
                        If Not (objReader.ReadLine() Is Nothing) Then
                            StrLine = objReader.ReadLine()
                            If StrLine IsNot Nothing Then
                                Dim ClientScriptObj As ClientScriptManager = GridView.Page.ClientScript
                                ' If the second line contains "StartupScript", the whole MsgVal is
                                ' registered as a startup script; otherwise it goes in as a script
                                ' block. The key combines field, grid client ID and ForProperty,
                                ' so ASP.NET registers each combination only once per page.
                                If StrLine.IndexOf("StartupScript") > -1 Then
                                    ClientScriptObj.RegisterStartupScript(ClientScriptObj.GetType(), tmpfield & "_HDB_" & GridView.ClientID & "_" & tmpForProperty, tmpMsgVal)
                                Else
                                    ClientScriptObj.RegisterClientScriptBlock(ClientScriptObj.GetType(), tmpfield & "_HDB_" & GridView.ClientID & "_" & tmpForProperty, tmpMsgVal)
                                End If
                            End If
                        End If
                    End If
                    ' Per-field class and style values override the defaults set above, for both
                    ' the data cells and the title.
                    If tmpClassName <> "" Then Newbf.CssClass = tmpClassName
                    If tmpStyles <> "" Then Newbf.Style = tmpStyles
                    If tmpTitleClassName <> "" Then Newbf.TitleCssClass = tmpTitleClassName
                    If tmpTitleStyles <> "" Then Newbf.TitleStyle = tmpTitleStyles
                    ' Identity columns are forced read-only and to the Label path ("08"). They
                    ' also clear both bound fields and are centre-aligned, which overrides the
                    ' right alignment given to numeric types earlier.
                    If tmpfieldtype = "idy" Then
                        tmpcodeft = "08"
                        Newbf.ReadOnly = True
                        Newbf.iDentity = True
                        Newbf.DataValueField = ""
                        Newbf.DataTextField = ""
                        Newbf.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
                        Newbf.ItemStyle.HorizontalAlign = HorizontalAlign.Center
                    End If
                    If tmpfieldtype = "int" Or tmpfieldtype = "intmoney" Then
                        ' With "#,###", a value of 1234567 shows as "1,234,567", while zero
                        ' formats to an empty string.
                        Newbf.DataFormatString = "{0:#,###}"
                    ElseIf tmpfieldtype = "money" Then
                        ' "N" uses the current culture's group separator and its default decimal
                        ' count.
                        Newbf.DataFormatString = "{0:N}"
                    ElseIf tmpfieldtype = "numeric" Then
                        ' Numeric columns take their pattern from the field's precision and
                        ' separator settings, the same two values handed to the numeric editor
                        ' below.
                        Newbf.DataFormatString = iFunctions.GetDataGridFormatString(tmpPrecision, tmpSeparator)
                    ElseIf tmpfieldtype = "date" Then
                        Newbf.DataFormatString = "{0:yyyy/MM/dd}"
                    End If
                    ' Each case sets the column's ControlType. An editor control is created only
                    ' when the field is displayed and isdisable is "0"; read-only columns keep the
                    ' ControlType but get no editor.
                    Select Case tmpcodeft
                        Case "01"
                            If tmpfieldtype = "numeric" Or tmpfieldtype = "money" Or tmpfieldtype = "int" Or tmpfieldtype = "idy" Or tmpfieldtype = "intmoney" Then
                                If tmpisdisplay = "1" And tmpisdisable = "0" Then

                                    ' Numeric editors receive the field's precision, a separator
                                    ' flag that is true only for "1", and the numeric type mapped
                                    ' from the field type.
                                    Dim Operanum As New iTextBoxNumeric
                                    Operanum.Precision = tmpPrecision
                                    Operanum.HasSeparator = (tmpSeparator = "1")
                                    Operanum.NumericType = GetFieldType(tmpfieldtype)
                                    Operanum.ID = tmpfield & "_GridViewEdit"
                                    Operanum.Title = tmpfname
                                    If tmpClassName <> "" Then Operanum.CssClass = tmpClassName
                                    If tmpStyles <> "" Then Operanum.Attributes("Style") = tmpStyles
                                    HiddenPanel.Controls.Add(Operanum)
                                End If
                                Newbf.ControlType = iControlType.TextBoxNumeric
                            ElseIf tmpfieldtype = "date" Then
                                If tmpisdisplay = "1" And tmpisdisable = "0" Then
                                    Dim OperaDate As New iTextBoxDate
                                    OperaDate.iItemType = iDateType.ItemIsDate
                                    OperaDate.Title = tmpfname
                                    ' A MaxLength of 10 fits the yyyy/MM/dd form used by the
                                    ' column format; the month editor's 7 fits a year and month
                                    ' with one separator.
                                    OperaDate.MaxLength = 10
                                    OperaDate.ID = tmpfield & "_GridViewEdit"
                                    If tmpClassName <> "" Then OperaDate.CssClass = tmpClassName
                                    If tmpStyles <> "" Then OperaDate.Attributes("Style") = tmpStyles
                                    HiddenPanel.Controls.Add(OperaDate)
                                End If
                                Newbf.ControlType = iControlType.TextBoxDate
                            ElseIf tmpfieldtype = "month" Then
                                If tmpisdisplay = "1" And tmpisdisable = "0" Then
                                    Dim OperaMonth As New iTextBoxMonth
                                    OperaMonth.ID = tmpfield & "_GridViewEdit"
                                    OperaMonth.MaxLength = 7
                                    OperaMonth.Title = tmpfname
                                    If tmpClassName <> "" Then OperaMonth.CssClass = tmpClassName
                                    If tmpStyles <> "" Then OperaMonth.Attributes("Style") = tmpStyles
                                    HiddenPanel.Controls.Add(OperaMonth)
                                End If
                                Newbf.ControlType = iControlType.TextBoxMonth
                            Else
                                If tmpisdisplay = "1" And tmpisdisable = "0" Then
                                    Dim Operatext As New iTextBox
                                    Operatext.ItemType = iItemType.ItemIsString
                                    Operatext.ID = tmpfield & "_GridViewEdit"
                                    Operatext.Title = tmpfname
                                    If tmpClassName <> "" Then Operatext.CssClass = tmpClassName
                                    If tmpStyles <> "" Then Operatext.Attributes("Style") = tmpStyles
                                    HiddenPanel.Controls.Add(Operatext)
                                End If
                                Newbf.ControlType = iControlType.TextBox
                            End If

                        ' Checkboxes never get a HiddenPanel editor. Their displaytype value is
                        ' passed to the column as ValueType.
                        Case "02"
                            Newbf.ControlType = iControlType.CheckBox
                            Newbf.ValueType = tmpDisplayType

                        Case "03"
                            If tmpisdisplay = "1" And tmpisdisable = "0" Then
                                Dim OperaDDL As New iDropDownList
                                OperaDDL.ID = tmpfield & "_GridViewEdit"
                                OperaDDL.DataValueField = tmpDataValueField
                                OperaDDL.DataTextField = tmpDataTextDescField
                                OperaDDL.Title = tmpfname
                                If tmpClassName <> "" Then OperaDDL.CssClass = tmpClassName
                                If tmpStyles <> "" Then OperaDDL.Attributes("Style") = tmpStyles
                                ' The ddlconditions text is resolved against FormTable and
                                ' FieldsAndValue before binding, so the list can depend on current
                                ' form values. An isblankD value of "1" asks DataBind for a blank
                                ' entry.
                                tmpDataTextConditions = GetRealSQL(tmpDataTextConditions, False, FormTable, FieldsAndValue)
                                OperaDDL.DataBind(tmpDataTextConditions, tmpisblankD = "1")

                                HiddenPanel.Controls.Add(OperaDDL)
                            End If
                            Newbf.ControlType = iControlType.DropDownList
                        ' Memo fields reuse the TextBox ControlType but get a multi-line editor
                        ' sized 100 by 100 pixels.
                        Case "05"
                            If tmpisdisplay = "1" And tmpisdisable = "0" Then
                                Dim OperaMemo As New iTextBox
                                OperaMemo.ItemType = iItemType.ItemIsString
                                OperaMemo.TextMode = TextBoxMode.MultiLine
                                OperaMemo.Width = New Unit(100)
                                OperaMemo.Height = New Unit(100)
                                OperaMemo.ID = tmpfield & "_GridViewEdit"
                                OperaMemo.Title = tmpfname
                                If tmpClassName <> "" Then OperaMemo.CssClass = tmpClassName
                                If tmpStyles <> "" Then OperaMemo.Attributes("Style") = tmpStyles
                                HiddenPanel.Controls.Add(OperaMemo)
                            End If
                            Newbf.ControlType = iControlType.TextBox
                        ' Drop-down input editors look up values through the QueryHandle page,
                        ' keyed by this field and schema. Any displaytype other than "onlytext" or
                        ' "onlyvalue" gives text and value together.
                        Case "12"
                            If tmpisdisplay = "1" And tmpisdisable = "0" Then
                                Dim operastatus As New iDropDownInput
                                operastatus.ID = tmpfield & "_GridViewEdit"
                                operastatus.DataValueField = tmpDataValueField
                                operastatus.DataTextField = tmpDataTextDescField
                                operastatus.DataSchema = Me.Gid
                                operastatus.Title = tmpfname
                                If tmpClassName <> "" Then operastatus.CssClass = tmpClassName
                                If tmpStyles <> "" Then operastatus.cssStyle = tmpStyles
                                operastatus.URL = "../common/QueryHandle.aspx"
                                operastatus.FieldID = tmpfield
                                If tmpDisplayType = "onlytext" Then
                                    operastatus.DisplayType = iDisplayType.OnlyText
                                ElseIf tmpDisplayType = "onlyvalue" Then
                                    operastatus.DisplayType = iDisplayType.OnlyValue
                                Else
                                    operastatus.DisplayType = iDisplayType.TextAndValue
                                End If
                                ' The editor keeps the grid's client ID, so its client-side
                                ' behaviour can target this grid.
                                operastatus.GridViewId = GridView.ClientID
                                HiddenPanel.Controls.Add(operastatus)
                            End If
                            Newbf.ValueType = tmpDisplayType
                            Newbf.ControlType = iControlType.DropDownInput
                        Case "15"
                            If tmpisdisplay = "1" And tmpisdisable = "0" Then
                                Dim oDate As New iSelectDate
                                oDate.ID = tmpfield & "_GridViewEdit"
                                oDate.Title = tmpfname
                                If tmpClassName <> "" Then oDate.CssClass = tmpClassName
                                If tmpStyles <> "" Then oDate.cssStyle = tmpStyles
                                HiddenPanel.Controls.Add(oDate)
                            End If
                            Newbf.ControlType = iControlType.iSelectDate
                        ' Unknown codes and the forced "08" both render as plain labels.
                        Case Else
                            Newbf.ControlType = iControlType.Label
                    End Select

                    ' On postback the column is not added again, but the editor controls above are
                    ' still rebuilt and added to HiddenPanel on every call.
                    If Not _IsPostBack Then GridView.Columns.Add(Newbf)
                Else
                    ' Fields that are not displayed still get a read-only label column with
                    ' isDisplay False, so their values stay bound to the row without being shown.
                    Dim Newbf As New iBoundField
                    Newbf.HeaderText = tmpfname
                    Newbf.DataValueField = tmpfield
                    Newbf.DataTextField = ""
                    Newbf.ReadOnly = True
                    Newbf.isDisplay = False
                    Newbf.isPrimaryKey = False
                    Newbf.ControlType = iControlType.Label
                    If Not _IsPostBack Then GridView.Columns.Add(Newbf)
                End If
            Next
        Else
            ' An empty metadata result for Gid is treated as a configuration error, not as an
            ' empty grid.
            Throw New Exception(iMessage.GetString("NoVisibleColumn"))
        End If

        Return ""
    End Function
    ''' <summary>
    ''' Builds a one-row header table whose first cell is the delete-button caption, followed by one
    ''' cell per displayed field in porder. Right alignment for numeric types matches the grid
    ''' columns. If no metadata rows match, an empty table with no rows is returned.
    ''' </summary>
    Public Function GenerateGridHeader() As iTable
        ' Ordering here is by porder alone, but since only rows with isdisplay "1" produce cells,
        ' the cells follow the same order as the grid's displayed columns.
        Dim dtb As DataRow() = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Me.Gid & "'", "porder asc")
        Dim tmpisdisplay, tmpfieldtype, tmpfield, tmpfname As String
        Dim myTbl As New Belneren.Web.UI.WebControls.iTable
        myTbl.CellPadding = 1
        myTbl.CellSpacing = 0
        myTbl.GridLines = GridLines.Both
        myTbl.BorderColor = System.Drawing.Color.FromName("#666666")
        myTbl.Height = Unit.Pixel(21)
        myTbl.Font.Size = FontUnit.Point(10)
        myTbl.ForeColor = System.Drawing.Color.DarkBlue
        ' The border colour is also written as a raw HTML attribute, alongside the BorderColor
        ' property.
        myTbl.Attributes("bordercolor") = "#666666"
        If dtb.Length <> 0 Then
            Dim tmpRow As New TableRow
            tmpRow.Height = New Unit(21)
            Dim tmpDeleteCell As New TableCell
            tmpDeleteCell.Text = Utility.iMessage.GetString("btn_Del")
            tmpDeleteCell.Wrap = False
            ' Every header cell, including the delete cell, uses the grid's header background
            ' image, so the whole row looks uniform.
            tmpDeleteCell.Attributes("background") = Grid.HeaderBackgroundImage
            tmpRow.Cells.Add(tmpDeleteCell)
            For Each nRow As DataRow In dtb
                tmpfield = nRow("fid")
                tmpfname = Utility.iMessage.GetTitle(nRow("titlekey1"), nRow("fname"))
                tmpfieldtype = nRow("fieldtype")
                tmpisdisplay = nRow("isdisplay")
                If tmpisdisplay = "1" Then
                    Dim myCell As New TableCell

                    myCell.Text = tmpfname
                    ' Titles shorter than six characters get a fixed 80-pixel width; longer ones
                    ' size to their text, since wrapping is turned off.
                    If Len(tmpfname) < 6 Then
                        myCell.Width = Unit.Pixel(80)
                    End If
                    If tmpfieldtype = "numeric" Or tmpfieldtype = "money" Or tmpfieldtype = "int" Or tmpfieldtype = "idy" Or tmpfieldtype = "intmoney" Then
                        myCell.HorizontalAlign = HorizontalAlign.Right
                    Else
                        myCell.HorizontalAlign = HorizontalAlign.Left
                    End If
                    myCell.Wrap = False
                    myCell.Attributes("background") = Grid.HeaderBackgroundImage
                    tmpRow.Cells.Add(myCell)
                End If

            Next
            myTbl.Rows.Add(tmpRow)
        End If

        Return myTbl
    End Function
    ''' <summary>
    ''' Wraps a control in a conditional UpdatePanel refreshed by async postbacks from the fields
    ''' named in ChangeBy. When ChangeBy is blank, the control is returned unwrapped.
    ''' </summary>
    Private Function GetUpdatePanel(ByVal FieldName As String, ByVal ChangeBy As String, ByVal _iWebControl As iWebControl, Optional ByVal ExtendName As String = "") As Control
        If Trim(ChangeBy) <> "" Then
            Dim myUpdatePanel As New UpdatePanel
            ' The panel ID is built from the field name, so each wrapped field gets its own panel.
            myUpdatePanel.ID = FieldName & "_UpdatePanel"
            myUpdatePanel.UpdateMode = UpdatePanelUpdateMode.Conditional
            myUpdatePanel.ChildrenAsTriggers = True
            myUpdatePanel.RenderMode = UpdatePanelRenderMode.Inline
            ' ChangeBy is a comma list of field names; blank entries are skipped, and the rest are
            ' trimmed and suffixed with ExtendName. For example, "a, b," with ExtendName
            ' "_GridViewEdit" gives triggers on "a_GridViewEdit" and "b_GridViewEdit".
            Dim tmpFields As String() = Split(ChangeBy, ",")
            Dim fldValue As String
            For Each fldValue In tmpFields
                If Trim(fldValue) <> "" Then
                    Dim myPostBackTrigger As New AsyncPostBackTrigger
                    myPostBackTrigger.ControlID = Trim(fldValue) & ExtendName
                    myUpdatePanel.Triggers.Add(myPostBackTrigger)
                End If
            Next
            ' The control goes into the content template, so only this inline panel re-renders
            ' when one of the trigger controls posts back.
            myUpdatePanel.ContentTemplateContainer.Controls.Add(_iWebControl)
            Return myUpdatePanel
        Else
            Return _iWebControl
        End If
    End Function
#End Region


End Class
