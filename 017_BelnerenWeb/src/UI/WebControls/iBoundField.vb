' Defines a GridView bound column whose settings mostly live in ViewState and whose cells are
' shaped when rows bind. InitializeCell styles header cells and attaches OnDataBindColumn to the
' other cells. When a row binds, that handler reads the value field and the optional text field
' from the row's data item. Depending on iDentity and ControlType, it then writes the display text
' plus iValue and iText attributes, or adds a checkbox or a script button. GetValue returns an
' empty string when the data field cannot be found. ColumnJasonString serializes the column's
' settings into an object literal for client script.
Option Explicit On 
Imports System
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace UI.WebControls
Public Class iBoundField
    Inherits BoundField
    Private boundFieldDescValid As Boolean
    Private boundFieldDesc As PropertyDescriptor
    Private boundFieldDescText As PropertyDescriptor
    Public Shared ReadOnly thisExpr As String = "!"
    Private _ColumnJasonString As String = ""
    ''' <summary>
    ''' The value-type fields below are plain fields, so they do not round-trip with the page the
    ''' way the ViewState-backed properties do.
    ''' </summary>
    Private _ExcludeCharType As Belneren.Web.UI.WebControls.ExcludeType = ExcludeType.NoLimited
    Private _ExcludeChars As String = ""
    Private _TitleCssClass As String = ""
    Private _TitleStyle As String = ""
    Private _CssClass As String = ""
    Private _Style As String = ""
    Private _ControlType As iControlType = iControlType.Label
    Private _FooterSubValue As SubTotal = SubTotal.None
    Private _DataField As String = ""
    Private _Precision As Integer = 2
    Private _Separator As Boolean = True
    <Category("Belneren"), DescriptionAttribute("Separator")> _
    Public Overridable Property HasSeparator() As Boolean
        Get
            If ViewState("_Separator") Is Nothing Then
                Return True
            Else
                ' Each ViewState-backed getter returns a fixed default when its key has never been
                ' set, so an unset property never yields Nothing.
                Return ViewState("_Separator")
            End If
        End Get
        Set(ByVal Value As Boolean)
            ViewState("_Separator") = Value
        End Set
    End Property
    <Category("Belneren"), DescriptionAttribute("Precision")> _
    Public Overridable Property Precision() As Integer
        Get
            If ViewState("_Precision") Is Nothing Then
                Return 2
            ElseIf ViewState("_Precision") < 0 Then
                Return 0
            Else
                Return ViewState("_Precision")
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("_Precision") = Value
        End Set
    End Property
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
    Category("Belneren")> _
    Public ReadOnly Property ColumnName() As String
        Get
            ' ColumnName, DataValueField and DataField all resolve to the base
            ' BoundField.DataField, so setting any of them changes all three.
            Return DataValueField
        End Get
    End Property
    <Category("Belneren"), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property DataField() As String
        Get
            Return MyBase.DataField
        End Get
        Set(ByVal Value As String)
            MyBase.DataField = Value
            If String.Compare(MyBase.DataField, Value) <> 0 Then
                MyBase.OnFieldChanged()
            End If
        End Set
    End Property
    <Description("FooterValue"), Category("Footer")> _
    Public Property FooterSubValue() As SubTotal
        Get
            ' FooterSubValue is kept in a field rather than ViewState, unlike most properties
            ' here.
            Return _FooterSubValue
        End Get
        Set(ByVal Value As SubTotal)
            _FooterSubValue = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property DataValueField() As String
        Get
            Return DataField
        End Get
        Set(ByVal Value As String)
            DataField = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property DataTextField() As String
        Get
            If ViewState("_DataTextField") Is Nothing Then
                Return String.Empty
            Else
                Return ViewState("_DataTextField")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_DataTextField") = Value
        End Set
    End Property
    <Category("Belneren"), Description("Control Type,The Property customed for which control is type")> _
    Public Overridable Property ControlType() As iControlType
        Get
            If ViewState("_ControlType") Is Nothing Then
                Return iControlType.Label
            Else
                Return ViewState("_ControlType")
            End If
        End Get
        Set(ByVal Value As iControlType)
            ViewState("_ControlType") = Value
        End Set
    End Property
    <Description("iWebControl's ClinetID,The Property has Used for DropDownList"), Category("Belneren")> _
    Public Property ControlID() As String
        Get
            If ViewState("_ControlID") Is Nothing Then
                Return String.Empty
            Else
                Return ViewState("_ControlID")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_ControlID") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Property isPrimaryKey() As Boolean
        Get
            If ViewState("_isPrimaryKey") Is Nothing Then Return False
            Return ViewState("_isPrimaryKey")
        End Get
        Set(ByVal Value As Boolean)
            ViewState("_isPrimaryKey") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Property AllowEmpty() As Boolean
        Get
            If ViewState("_isAllowEmpty") Is Nothing Then Return True
            Return ViewState("_isAllowEmpty")
        End Get
        Set(ByVal Value As Boolean)
            ViewState("_isAllowEmpty") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property ChangeByField() As String
        Get
            If ViewState("_ChangeByField") Is Nothing Then
                Return String.Empty
            Else
                Return ViewState("_ChangeByField")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_ChangeByField") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property isDisplay() As Boolean
        Get
            If ViewState("_isDisplay") Is Nothing Then
                Return True
            Else
                Return ViewState("_isDisplay")
            End If
        End Get
        Set(ByVal Value As Boolean)
            ViewState("_isDisplay") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property Style() As String
        Get
            If ViewState("_Style") Is Nothing Then
                Return String.Empty
            Else
                Return ViewState("_Style")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_Style") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property CssClass() As String
        Get
            If ViewState("_CssClass") Is Nothing Then
                Return String.Empty
            Else
                Return ViewState("_CssClass")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_CssClass") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property TitleStyle() As String
        Get
            If ViewState("_TitleStyle") Is Nothing Then
                Return String.Empty
            Else
                Return ViewState("_TitleStyle")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_TitleStyle") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property TitleCssClass() As String
        Get
            If ViewState("_TitleCssClass") Is Nothing Then
                Return String.Empty
            Else
                Return ViewState("_TitleCssClass")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_TitleCssClass") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property ValueType() As String
        Get
            If ViewState("_ValueType") Is Nothing Then
                Return String.Empty
            Else
                Return ViewState("_ValueType")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_ValueType") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property iDentity() As Boolean
        Get
            If ViewState("_iDentity") Is Nothing Then
                Return False
            Else
                Return ViewState("_iDentity")
            End If
        End Get
        Set(ByVal Value As Boolean)
            ViewState("_iDentity") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property AutoPostBack() As Boolean
        Get
            If ViewState("_AutoPostBack") Is Nothing Then
                Return False
            Else
                Return ViewState("_AutoPostBack")
            End If
        End Get
        Set(ByVal Value As Boolean)
            ViewState("_AutoPostBack") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property ItemType() As iItemType
        Get
            If ViewState("_ItemType") Is Nothing Then
                Return iItemType.ItemIsString
            Else
                Return ViewState("_ItemType")
            End If
        End Get
        Set(ByVal Value As iItemType)
            ViewState("_ItemType") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property DefaultValue() As String
        Get
            If ViewState("_DefaultValue") Is Nothing Then
                Return ""
            Else
                Return ViewState("_DefaultValue")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_DefaultValue") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property DefaultFrom() As String
        Get
            If ViewState("_DefaultFrom") Is Nothing Then
                Return ""
            Else
                Return ViewState("_DefaultFrom")
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("_DefaultFrom") = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property ExcludeChars() As String
        Get
            ' ExcludeChars and ExcludeCharType are only emitted to script by ColumnJasonString
            ' when ControlType is TextBox.
            Return _ExcludeChars
        End Get
        Set(ByVal Value As String)
            _ExcludeChars = Value
        End Set
    End Property
    <Category("Belneren")> _
    Public Overridable Property ExcludeCharType() As ExcludeType
        Get
            Return _ExcludeCharType
        End Get
        Set(ByVal Value As ExcludeType)
            _ExcludeCharType = Value
        End Set
    End Property


    Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.DataControlFieldCell, ByVal cellType As System.Web.UI.WebControls.DataControlCellType, ByVal rowState As System.Web.UI.WebControls.DataControlRowState, ByVal rowIndex As Integer)
        MyBase.InitializeCell(cell, cellType, rowState, rowIndex)
        ' In design mode the base rendering is left untouched, and none of the customizations
        ' below apply.
        If Not Me.DesignMode Then
            If cellType = DataControlCellType.Header Then
                cell.CssClass = TitleCssClass
                cell.Wrap = False
                ' The nowrap attribute and Wrap = False both keep header text on one line.
                cell.Attributes("nowrap") = "True"

                ' Headers narrower than 80 are widened to 80, except for checkbox and row-number
                ' (iDentity) columns, which keep their width.
                If cell.Width.Value < 80 And Me.ControlType <> iControlType.CheckBox And Not iDentity Then
                    cell.Width = New Unit(80)
                End If
                If Not String.IsNullOrEmpty(TitleStyle) Then
                    With cell.Attributes
                        ' TitleStyle is appended after any existing inline style, joined by a
                        ' semicolon.
                        .Item("style") = .Item("style") & ";" & TitleStyle
                    End With
                End If
                If Not Me.isDisplay Then
                    cell.Width = New Unit(0)
                    cell.Style.Add("display", "none")
                End If
                ' Script-button columns show the button caption in each data cell, so the header
                ' text is cleared.
                If Me.ControlType = iControlType.ScriptButton Then cell.Text = ""
            Else
                ' Every non-header cell, data or footer, gets the binding handler, which fills the
                ' cell when its row binds.
                If cell IsNot Nothing Then AddHandler cell.DataBinding, AddressOf OnDataBindColumn
                ' The ColumnName attribute lets client script find a data cell's field by name.
                If cellType = DataControlCellType.DataCell Then cell.Attributes.Add("ColumnName", Me.DataField)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Handles a cell's DataBinding event, with the cell as sender and its GridViewRow as naming
    ''' container. strJason holds the raw value and strShow holds the text to show. Both stay empty
    ''' when a field is unset, missing or DBNull, because lookup errors are caught and ignored.
    ''' </summary>
    Private Sub OnDataBindColumn(ByVal sender As Object, ByVal e As EventArgs)
        Dim strJason As String = ""
        Dim strShow As String = ""
        Dim ctl As Control = CType(sender, Control)
        Dim row As GridViewRow = CType(ctl.NamingContainer, GridViewRow)
        Dim rowData As Object = row.DataItem
        Dim cell As TableCell = CType(ctl, TableCell)
        Dim oCtl As Object
        Dim oEx As Exception

        If Me.DataValueField <> "" And Not Me.DataValueField Is Nothing Then
            Try
                oCtl = System.Web.UI.DataBinder.Eval(rowData, Me.DataValueField)
                If Not oCtl Is Nothing And Not IsDBNull(oCtl) Then
                    strJason = oCtl
                    ' strJason takes the raw value converted to a string, while strShow applies
                    ' the field's format, such as DataFormatString.
                    strShow = Me.FormatDataValue(oCtl, False)
                End If
            Catch oEx
            End Try
        End If

        If Me.DataTextField <> "" And Not Me.DataTextField Is Nothing Then
            Try
                oCtl = System.Web.UI.DataBinder.Eval(rowData, Me.DataTextField)
                ' When a text field is set, its formatted value replaces the display text, and the
                ' raw value from the value field stays in strJason.
                If Not oCtl Is Nothing And Not IsDBNull(oCtl) Then strShow = Me.FormatDataValue(oCtl, False)
            Catch oEx
            End Try
        End If
        If Not Me.isDisplay Then
            ' Hiding a column overwrites any inline style on the cell. The Style appended next is
            ' added as-is, with no separator.
            cell.Attributes.Item("style") = ";display:none"
            cell.Width = New Unit(0)
        End If
        With cell.Attributes
            .Item("style") = .Item("style") & Me.Style
        End With
        cell.CssClass = Me.CssClass
        If Me.iDentity Then
            ' Row-number columns show a 1-based index, so a row with RowIndex 0 shows "1".
            strJason = row.RowIndex + 1
            cell.Text = strJason
            cell.Attributes("iText") = strJason
            cell.Attributes("iValue") = strJason
            cell.HorizontalAlign = HorizontalAlign.Center
        ElseIf Me.ControlType = iControlType.CheckBox Then
            Dim chkBox As New iCheckBox
            ' The checkbox ID is the column name. Because the GridViewRow is a naming container,
            ' the ID is unique per row. The checkbox is disabled when the column is ReadOnly.
            chkBox.ID = Me.ColumnName
            chkBox.Enabled = Not Me.ReadOnly
            cell.Controls.Add(chkBox)
            chkBox.iValue = strJason
            cell.Attributes("iValue") = strJason
            cell.Attributes("iText") = strJason
            cell.HorizontalAlign = HorizontalAlign.Center
        ElseIf Me.ControlType = iControlType.ScriptButton Then
            Dim inputButton As New System.Web.UI.HtmlControls.HtmlInputButton
            inputButton.ID = Me.ColumnName
            inputButton.Value = Me.HeaderText
            ' The click calls setAllAttribute() and then a per-column handler. For example, a
            ' column named Qty calls Qty_GridViewEdit_Gen_onclick(this).
            inputButton.Attributes("onclick") = "setAllAttribute();" & Me.ColumnName & "_GridViewEdit_Gen_onclick(this);"
            inputButton.Attributes("style") = Me.Style
            cell.Controls.Add(inputButton)
            cell.Attributes("iValue") = strJason
            cell.Attributes("iText") = strJason
            cell.HorizontalAlign = HorizontalAlign.Center
        ElseIf Me.DataTextField = "" Or Me.DataTextField Is Nothing Then
            cell.Text = CellText(strShow)
            ' For date controls, iValue and iText take the formatted date rather than the raw
            ' value.
            If Me.ControlType = iControlType.iSelectDate Or Me.ControlType = iControlType.TextBoxDate Then strJason = strShow
            cell.Attributes("iValue") = strJason
            cell.Attributes("iText") = strJason
        ElseIf Me.ControlType = iControlType.DropDownInput Or Me.ControlType = iControlType.iSelectForm Then
            ' ValueType is compared case-insensitively. For "textandvalue" with value "A1" and
            ' text "Apple", the cell shows "(A1)Apple". With a blank value it falls through to
            ' showing the text only.
            If LCase(ValueType) = "textandvalue" And Trim(strJason) <> "" Then
                cell.Text = CellText("(" & strJason & ")" & strShow)
            ElseIf LCase(ValueType) = "onlyvalue" Then
                cell.Text = CellText(strJason)
            Else
                cell.Text = CellText(strShow)
            End If
            ' In this branch and the next, iText keeps the display text and iValue keeps the raw
            ' value, whatever is shown.
            cell.Attributes("iText") = strShow
            cell.Attributes("iValue") = strJason
        Else
            cell.Text = CellText(strShow)
            cell.Attributes("iText") = strShow
            cell.Attributes("iValue") = strJason
        End If
    End Sub
    ''' <summary>
    ''' Display text is HTML-encoded only when the inherited HtmlEncode property is on. Attribute
    ''' values are set without going through this function.
    ''' </summary>
    Private Function CellText(ByVal value As String) As String
        If Me.HtmlEncode Then Return HttpUtility.HtmlEncode(value)
        Return value
    End Function
    Protected Overrides Function GetValue(ByVal controlContainer As System.Web.UI.Control) As Object
        Dim retVal As Object = Nothing
        retVal = DataBinder.GetDataItem(controlContainer)
        ' The property descriptor is looked up case-insensitively on the first call and cached.
        ' While it stays unfound, each call repeats the lookup. The "!" expression, which binds
        ' the whole data item, skips the lookup.
        If Me.boundFieldDesc Is Nothing And Not DataField.Equals(BoundField.ThisExpression) Then
            Me.boundFieldDesc = TypeDescriptor.GetProperties(retVal).Find(DataField, True)
            If Me.boundFieldDesc Is Nothing And Not Me.DesignMode Then
                ' When the field is missing outside design mode, an empty string is returned and
                ' the base lookup is never reached.
                Return String.Empty
            End If
        End If
        Return MyBase.GetValue(controlContainer)
    End Function
    Protected Overrides Sub OnFieldChanged()
        MyBase.OnFieldChanged()
    End Sub


    <Category("Belneren")> _
    Public ReadOnly Property ColumnJasonString() As String
        Get
            ' Builds a one-line object literal for page scripts. Values are inserted between
            ' double quotes; the free-text ones (title, default, excluded characters) escaped.
            _ColumnJasonString = "{ColumnName:""" & Me.ColumnName & """,ControlType:""" & Me.ControlType.ToString & """,ControlID:""" & Me.ControlID & ""","
            _ColumnJasonString &= "isPrimaryKey:""" & IIf(Me.isPrimaryKey, "1", "0") & """,AutoPostBack:""" & IIf(Me.AutoPostBack, "1", "0") & """,ReadOnly:""" & Me.ReadOnly.ToString & ""","
            _ColumnJasonString &= "ItemType:""" & Me.ItemType.ToString & """,AllowEmpty:""" & IIf(Me.AllowEmpty, "1", "0") & """,TitleName:""" & iScriptQueue.JsText(Me.HeaderText) & ""","
            _ColumnJasonString &= "ChangeByField:""" & Me.ChangeByField & """,ValueType:""" & Me.ValueType & """,Precision:""" & Me.Precision.ToString & ""","
            _ColumnJasonString &= "HasSeparator:""" & IIf(Me.HasSeparator, "1", "0") & """,DefaultFrom:""" & Me.DefaultFrom & ""","
            ' A default value is emitted only when DefaultFrom is exactly "fq" or "rw". Otherwise
            ' DefaultValue is written as an empty string.
            If Me.DefaultFrom = "fq" Or Me.DefaultFrom = "rw" Then
                _ColumnJasonString &= "DefaultValue:""" & iScriptQueue.JsText(Me.DefaultValue) & ""","
            Else
                _ColumnJasonString &= "DefaultValue:"""","
            End If
            'iHeaderAlign is No Use,the align parameter is the HTML Table align
            'We use TextAlign to set the element inner text align When Data Binded.
            _ColumnJasonString &= "TextAlign:""" & Me.HeaderStyle.HorizontalAlign.ToString & """,isDisplay:""" & IIf(Me.isDisplay, "block", "none") & """,Visible:" & Me.Visible.ToString.ToLower & ","
            If ControlType = iControlType.TextBox Then
                _ColumnJasonString &= "ExcludeType:""" & Me.ExcludeCharType.ToString & """,ExcludeChars:""" & iScriptQueue.JsText(Me.ExcludeChars) & """"
            Else
                _ColumnJasonString &= "ExcludeType:"""",ExcludeChars:"""""
            End If
            _ColumnJasonString &= "}"
            ' The string is rebuilt from the current property values on every read.
            Return _ColumnJasonString
        End Get
    End Property
End Class
End Namespace
