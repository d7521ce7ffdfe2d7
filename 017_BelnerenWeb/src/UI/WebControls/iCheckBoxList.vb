' A server-side multi-select checkbox list that exposes its selection as a comma-joined string. It
' renders either as a scrollable bordered box or as a read-only text field with a button that
' opens a hidden list. On Load, RegisterScript builds the scripts for the required-value check,
' initial focus and list setup into two private tables keyed by id. subScriptExpress then hands
' them to Page.ClientScript, or to ScriptManager when iUpdatePanel is set. DataBind fills the list
' from SQL or a DataView, translates the text and value columns, then applies an optional initial
' selection.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Collections
Imports System.ComponentModel
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess

Namespace UI.WebControls
Public Class iCheckBoxList
    Inherits CheckBoxList
    Implements iWebControl

#Region "Member Variables"
    ''' <summary>
    ''' When set, queued scripts are registered through ScriptManager against this panel instead of
    ''' Page.ClientScript, so they are emitted with partial-page updates of that panel.
    ''' </summary>
    Private _iUpdatePanel As UpdatePanel = Nothing
    Private _Title As String
    ''' <summary>
    ''' Plain fields like this one are not kept in ViewState, so they must be set again on each
    ''' request unless they come from markup.
    ''' </summary>
    Private _readonly As Boolean = False
    Private _FocusOnPageLoad As Boolean = False
    ''' <summary>
    ''' Set only through the FocusOnPageLoad setter; it selects between an immediate focus call and
    ''' a named function the page must call itself.
    ''' </summary>
    Private _itemisvisible As Boolean = True
    Private _LayOutMode As iLayOutMode = iLayOutMode.Table
    Private _selectedValues As String = ""
    Private _selectedText As String = ""
    Private _AllowNull As Boolean = True
    ''' <summary>
    ''' Scripts queued by id until subScriptExpress flushes them; a later registration under the
    ''' same id replaces the earlier content.
    ''' </summary>
    Private ClientScript As New Hashtable
    Private StartupScript As New Hashtable
#End Region

    ''' <summary>
    ''' Runs on every Load, postbacks included, so AllowNull, Title and FocusOnPageLoad must already
    ''' hold their final values by this point to affect the scripts.
    ''' </summary>
    Private Sub iCheckBoxListLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        RegisterScript()
    End Sub

    Public Property iUpdatePanel() As System.Web.UI.UpdatePanel Implements iWebControl.iUpdatePanel
        Get
            Return _iUpdatePanel
        End Get
        Set(ByVal value As System.Web.UI.UpdatePanel)
            _iUpdatePanel = value
        End Set
    End Property

    <Category("Belneren"), Description("Title")> _
    Public Overridable Property Title() As String Implements iWebControl.Title
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    Public Overridable Property [ReadOnly]() As Boolean Implements iWebControl.ReadOnly
        Get
            Return _readonly
        End Get
        Set(ByVal Value As Boolean)
            _readonly = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter also stores its optional argument (default True) into _itemisvisible; the getter
    ''' ignores the argument.
    ''' </summary>
    <Category("Belneren"), Description("FocusOnPageLoad")> _
    Public Overridable Property FocusOnPageLoad(Optional ByVal ItemIsVisible As Boolean = True) As Boolean
        Get
            Return _FocusOnPageLoad
        End Get
        Set(ByVal value As Boolean)
            _itemisvisible = ItemIsVisible
            _FocusOnPageLoad = Value
        End Set
    End Property

    <Category("Belneren"), Description("iValue")> _
    Public Overridable Property iValue() As String Implements iWebControl.iValue
        Get
            Return SelectedValue
        End Get
        Set(ByVal Value As String)
            SelectedValue = Value
        End Set
    End Property

    <Category("Belneren"), Description("LayOutMode")> _
    Public Overridable Property LayOutMode() As iLayOutMode
        Get
            Return _LayOutMode
        End Get
        Set(ByVal Value As iLayOutMode)
            _LayOutMode = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter joins the values of checked items in list order with bare commas. For example,
    ''' with items A, B, C and A and C checked, it returns "A,C"; with nothing checked it returns
    ''' "".
    ''' </summary>
    <Category("Belneren"), Description("SelectedValue")> _
    Public Overrides Property SelectedValue() As String
        Get
            _selectedValues = ""
            ' SelectedIndex is -1 when no item is checked, so the loop is skipped and the result
            ' stays empty.
            If SelectedIndex > -1 Then
                For Each item As ListItem In Items
                    If item.Selected Then
                        Dim _value As String = item.Value
                        If _selectedValues = "" Then
                            _selectedValues = _selectedValues & _value
                        Else
                            _selectedValues = _selectedValues & "," & _value
                        End If
                    End If
                Next
            End If
            Return _selectedValues
        End Get
        Set(ByVal value As String)
            ' An empty string leaves the current selection untouched rather than clearing it.
            ' Otherwise the old selection is cleared and each comma-separated piece is matched, so
            ' "A, C" checks A and C. Pieces with no matching item are ignored.
            If value <> "" Then
                Dim _value() As String = Split(value, ",")
                SelectedIndex = -1
                For Each v As String In _value
                    SelectOneItem(v)
                Next
                _value = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Compares trimmed values and checks every matching item, including duplicates. It never
    ''' unchecks anything, which is why the callers clear the selection first.
    ''' </summary>
    Private Sub SelectOneItem(ByVal _value As String)
        For Each item As ListItem In Items
            If Trim(item.Value) = Trim(_value) Then
                item.Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' The getter appends each checked item's text plus a comma, then drops the last character. For
    ''' example, "Red" and "Blue" become "Red,Blue,", then "Red,Blue". Texts that themselves contain
    ''' commas do not survive a round trip, because the setter splits on every comma.
    ''' </summary>
    <Category("Belneren"), Description("SelectedText")> _
    Public Property SelectedText() As String
        Get
            _selectedText = ""
            If SelectedIndex > -1 Then
                For Each item As ListItem In Items
                    If item.Selected Then
                        _selectedText = _selectedText & item.Text & ","
                    End If
                Next
                ' At least one item is checked inside this branch, so the string holds at least
                ' one comma and the length is at least 1.
                _selectedText = Left(_selectedText, Len(_selectedText) - 1)
            End If
            Return _selectedText
        End Get
        Set(ByVal value As String)
            ' The setter mirrors SelectedValue: an empty string is ignored, otherwise the
            ' selection is reset and items are matched by trimmed Text.
            If value <> "" Then
                Dim _value() As String = Split(value, ",")
                SelectedIndex = -1
                For Each v As String In _value
                    SelectOneText(v)
                Next
                _value = Nothing
            End If
        End Set
    End Property

    Private Sub SelectOneText(ByVal _value As String)
        For Each item As ListItem In Items
            If Trim(item.Text) = Trim(_value) Then
                item.Selected = True
            End If
        Next
    End Sub

    <Category("Belneren"), Browsable(True), Description("設置Style")> _
    Public Property cssStyle() As String
        Get
            ' Unlike the field-backed properties, this value lives in ViewState and persists
            ' across postbacks. It is appended to the inline style of the wrapping div in Render.
            Return ViewState("cssStyle")
        End Get
        Set(ByVal value As String)
            ViewState("cssStyle") = value
        End Set
    End Property

    <Category("Belneren"), Description("設置或獲取資料是否允許為空")> _
    Public Overridable Property AllowNull() As Boolean
        Get
            Return _AllowNull
        End Get
        Set(ByVal value As Boolean)
            _AllowNull = value
        End Set
    End Property

    ''' <summary>
    ''' Only when null is disallowed, this queues a startup script handing the element with id
    ''' ClientID plus "_Value", and the Title, to the client AddSubmit routine. The key includes
    ''' ClientID, so several lists on one page do not collide.
    ''' </summary>
    Protected Sub SubAllowNull()
        If _AllowNull = False Then
            Dim _ScriptContent As String = ""
            _ScriptContent = "<script type='text/javascript'>" & vbCrLf
            _ScriptContent &= "BelnerenScript.WebControls.AddSubmit(document.getElementById(""" & Me.ClientID & "_Value""),""" & Title & """)" & vbCrLf
            _ScriptContent &= " </script>" & vbCrLf
            Me.RegisterStartupScript(Me.ClientID & "_AllowNull", _ScriptContent)
        End If
    End Sub

    ''' <summary>
    ''' The three builders only fill the tables; subScriptExpress must run last because it reads and
    ''' flushes them.
    ''' </summary>
    Public Sub RegisterScript() Implements iWebControl.RegisterScript
        SubAllowNull()
        subFocusOnPageLoad()
        SubLoad()
        subScriptExpress()
    End Sub

    ''' <summary>
    ''' Always queued, so the client-side CheckBoxList setup runs for every instance, whatever its
    ''' layout mode.
    ''' </summary>
    Protected Sub SubLoad()
        Dim _ScriptContent As String = vbCrLf
        _ScriptContent &= "<script type='text/javascript'>" & vbCrLf
        _ScriptContent &= "BelnerenScript.WebControls.CheckBoxList(" & "'" & Me.ClientID & "')" & vbCrLf
        _ScriptContent &= "</script>" & vbCrLf
        Me.RegisterStartupScript(Me.ClientID & "_Set_CheckBoxList", _ScriptContent)
    End Sub

    ''' <summary>
    ''' The key "FocusOnPageLoad" is the same for every instance. Without an update panel, a second
    ''' instance registering it would hit the duplicate check in subScriptExpress.
    ''' </summary>
    Protected Sub subFocusOnPageLoad()
        If _FocusOnPageLoad Then
            Dim _ScriptContent As String
            _ScriptContent = vbCrLf & "<script type='text/javascript'>" & vbCrLf
            If _itemisvisible Then
                _ScriptContent &= "document.getElementById(""" & Me.ClientID & """).focus(); " & vbCrLf
                _ScriptContent &= "</script>"
                RegisterStartupScript("FocusOnPageLoad", _ScriptContent)
            Else
                _ScriptContent &= "function FocusOnPageLoad(){document.getElementById(""" & Me.ClientID & """).focus()}; " & vbCrLf
                _ScriptContent &= "</script>"
                RegisterClientScriptBlock("FocusOnPageLoad", _ScriptContent)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hashtable.Add throws on an existing key, so removing first turns this into a replace; Remove
    ''' on a missing key does nothing.
    ''' </summary>
    Public Sub RegisterClientScriptBlock(ByVal id As String, ByVal ScriptContent As String) Implements iWebControl.RegisterClientScriptBlock
        ClientScript.Remove(id)
        ClientScript.Add(id, ScriptContent)
    End Sub

    Public Sub RemoveClientScriptBlock(ByVal id As String) Implements iWebControl.RemoveClientScriptBlock
        ClientScript.Remove(id)
    End Sub

    Public Sub RegisterStartupScript(ByVal id As String, ByVal ScriptContent As String) Implements iWebControl.RegisterStartupScript
        StartupScript.Remove(id)
        StartupScript.Add(id, ScriptContent)
    End Sub

    Public Sub RemoveStartupScript(ByVal id As String) Implements iWebControl.RemoveStartupScript
        StartupScript.Remove(id)
    End Sub

    ''' <summary>
    ''' Without a panel, each key is checked against the page's existing registrations and an
    ''' exception with a localized message is thrown on a clash. The panel branch has no such check.
    ''' Hashtable enumeration order is unspecified, so scripts of one kind are not guaranteed to run
    ''' in registration order.
    ''' </summary>
    Protected Sub subScriptExpress()
        Dim m As IDictionaryEnumerator = ClientScript.GetEnumerator()
        If iUpdatePanel Is Nothing Then
            Dim CS As ClientScriptManager = Page.ClientScript
            Do While m.MoveNext
                If CS.IsClientScriptBlockRegistered(m.Key) Then
                    Throw New Exception("'" + m.Key + "'" + iMessage.GetString("Script_Registered"))
                Else
                    CS.RegisterClientScriptBlock(Page.GetType, m.Key, m.Value)
                End If
            Loop
            m = StartupScript.GetEnumerator()
            Do While m.MoveNext
                If CS.IsStartupScriptRegistered(m.Key) Then
                    Throw New Exception("'" + m.Key + "'" + iMessage.GetString("Script_Registered"))
                Else
                    CS.RegisterStartupScript(Page.GetType, m.Key, m.Value)
                End If
            Loop
        Else
            Do While m.MoveNext
                ' The last argument is False because the stored content already carries its own
                ' script tags.
                ScriptManager.RegisterClientScriptBlock(iUpdatePanel, GetType(String), m.Key, m.Value, False)
            Loop
            m = StartupScript.GetEnumerator()
            Do While m.MoveNext
                ScriptManager.RegisterStartupScript(iUpdatePanel, GetType(String), m.Key, m.Value, False)
            Loop
        End If
    End Sub

    Public Sub SelectAll()
        For Each item As ListItem In Items
            item.Selected = True
        Next
    End Sub

    Public Sub ClearAll()
        Me.ClearSelection()
    End Sub

    Public Overrides Sub Dispose()
        ClientScript = Nothing
        StartupScript = Nothing
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' DataTextField and DataValueField must be set before calling, because LangTranslation reads
    ''' rows by those column names. The provider is disposed in Finally even when the query or
    ''' binding fails.
    ''' </summary>
    Public Overloads Sub DataBind(ByVal SelectSql As String, Optional ByVal _Selectedvalue As String = "")
        Dim accessor As BaseDataProvider = DbSelector.GetDbClass()
        Try
        Dim dv As DataView = accessor.GetDataView(SelectSql)
        dv = LangTranslation(dv)
        MyBase.DataSource = dv
        MyBase.DataBind()
        ' Selection is applied after MyBase.DataBind, because binding rebuilds Items and would
        ' discard earlier checks.
        If _Selectedvalue <> "" Then
            Me.SelectedValue = _Selectedvalue
        End If
        Finally
            accessor.Dispose()
        End Try
    End Sub

    Public Overloads Sub DataBind(ByVal dv As DataView, Optional ByVal _Selectedvalue As String = "")
        ' The same flow as the SQL overload, but the caller owns the DataView. Its rows are
        ' modified in place by the translation.
        dv = LangTranslation(dv)
        MyBase.DataSource = dv
        MyBase.DataBind()
        If _Selectedvalue <> "" Then
            Me.SelectedValue = _Selectedvalue
        End If
    End Sub

    ''' <summary>
    ''' Rewrites both the text and value columns of every row through iMessage.LangTranslation,
    ''' skipping DBNull cells. Because values are translated too, a selected value passed to
    ''' DataBind must match the translated value.
    ''' </summary>
    Private Function LangTranslation(ByVal dv As DataView) As DataView
        ' For an empty view m is -1, and the rows are returned unchanged.
        Dim m As Integer = dv.Count - 1
        If m >= 0 Then
            For i As Integer = 0 To m
                If Not IsDBNull(dv(i)(Me.DataTextField)) Then
                    dv(i)(Me.DataTextField) = iMessage.LangTranslation(dv(i)(Me.DataTextField))
                End If
                If Not IsDBNull(dv(i)(Me.DataValueField)) Then
                    dv(i)(Me.DataValueField) = iMessage.LangTranslation(dv(i)(Me.DataValueField))
                End If
            Next
        End If
        Return dv
    End Function

    ''' <summary>
    ''' Both modes write an input whose id and name are UniqueID plus "_Value" and hold iValue at
    ''' render time, then wrap the base list in a scrolling div. Table mode uses a hidden input and
    ''' a visible 110px box.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        If LayOutMode = iLayOutMode.Table Then
            writer.Write("<input   id='" & Me.UniqueID & "_Value' name='" & Me.UniqueID & "_Value' type=hidden   value=""" & HttpUtility.HtmlAttributeEncode(iValue) & """  title=""" & HttpUtility.HtmlAttributeEncode(Title) & """>")
            writer.Write("<div style='BORDER-RIGHT: 2px inset buttonface; BORDER-TOP: 2px inset buttonface; OVERFLOW: auto; BORDER-LEFT: 2px inset buttonface; BORDER-BOTTOM: 2px inset buttonface; POSITION: relative; HEIGHT: 110px; BACKGROUND-COLOR: white;" & cssStyle & "' id=""" & Me.ClientID & "_CheckBoxList"">")
            MyBase.Render(writer)
            writer.Write("</div>")
        Else
            ' Width.Value is a Double, truncated here. An unset width gives 0, then 100, and 18 is
            ' reserved for the image cell. For example, an unset width gives an 82px text box and
            ' a width of 200 gives 182px.
            Dim _width As Integer = Width.Value
            If _width = 0 Then
                _width = 100
            End If
            _width = _width - 18
            Dim _txt_style As String = "BORDER-RIGHT:0px;"
            _txt_style &= "width:" & _width & "px;"
            writer.Write("<Table border='0' cellspacing='0' cellpadding='0'><tr><td>")
            writer.Write("<input style='" & _txt_style & "background-color:#DCDCD0'  id='" & Me.UniqueID & "_Value' name='" & Me.UniqueID & "_Value' readonly  type=text value=""" & HttpUtility.HtmlAttributeEncode(iValue) & """   title=""" & HttpUtility.HtmlAttributeEncode(Title) & """>")
            writer.Write("</td><td>")
            ' When ReadOnly, the image is disabled and loses its pointer cursor. Otherwise
            ' clicking it calls OpenDropDown with ClientID to reveal the hidden list below.
            writer.Write("<img" & IIf([ReadOnly], " disabled ", "") & " id='" & Me.UniqueID & "_img' " & IIf([ReadOnly], "", "style='cursor:pointer'") & " src='../common/CalendarResource/Calendar.gif' onclick=""BelnerenScript.WebControls.OpenDropDown('" & Me.ClientID & "');"" title=""" & HttpUtility.HtmlAttributeEncode(Title) & """>")
            writer.Write("</td></tr></table>")

            ' The list starts hidden with display:none and is 300px tall.
            writer.Write("<div style='display:none;BORDER-RIGHT: 2px inset buttonface; BORDER-TOP: 2px inset buttonface; OVERFLOW: auto; BORDER-LEFT: 2px inset buttonface; BORDER-BOTTOM: 2px inset buttonface; POSITION: relative; HEIGHT: 300px; BACKGROUND-COLOR: white;" & cssStyle & "' id=""" & Me.ClientID & "_CheckBoxList"">")
            MyBase.Render(writer)
            writer.Write("</div>")
        End If
    End Sub

    ''' <summary>
    ''' Attributes added to an HtmlTextWriter apply to the next tag it opens. Adding them before the
    ''' base call therefore places the item's value, text and, when ReadOnly, disabled on the markup
    ''' the base renders for the item at repeatIndex.
    ''' </summary>
    Protected Overrides Sub RenderItem(ByVal itemType As System.Web.UI.WebControls.ListItemType, ByVal repeatIndex As Integer, ByVal repeatInfo As System.Web.UI.WebControls.RepeatInfo, ByVal writer As System.Web.UI.HtmlTextWriter)
        If itemType = ListItemType.Item Then
            Dim itemValue As String = Items(repeatIndex).Value
            writer.AddAttribute("iValue", itemValue)
            writer.AddAttribute("iText", Me.Items(repeatIndex).Text)
            If [ReadOnly] Then
                writer.AddAttribute("disabled", "disabled")
            End If
        End If
        MyBase.RenderItem(itemType, repeatIndex, repeatInfo, writer)
    End Sub
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        ' The check keeps the embedded script from being included more than once when a page holds
        ' several of these lists.
        If Not Page.ClientScript.IsClientScriptIncludeRegistered("Belneren.Web.Verify.js") Then
            Page.ClientScript.RegisterClientScriptInclude("Belneren.Web.Verify.js", Page.ClientScript.GetWebResourceUrl(GetType(iCheckBoxList), "Belneren.Web.Verify.js"))
        End If
        MyBase.OnPreRender(e)
    End Sub

    ''' <summary>
    ''' These explicit interface members forward to the control's own ID, ClientID and Page.
    ''' </summary>
    Private ReadOnly Property iWebControl_ID() As String Implements iWebControl.ID
        Get
            Return Me.ID
        End Get
    End Property

    Private ReadOnly Property iWebControl_ClientID() As String Implements iWebControl.ClientID
        Get
            Return Me.ClientID
        End Get
    End Property

    Private ReadOnly Property iWebControl_Page() As Page Implements iWebControl.Page
        Get
            Return Me.Page
        End Get
    End Property

    ''' <summary>
    ''' Table renders an always-visible box; DropDown renders a text field and button with a hidden
    ''' list.
    ''' </summary>
    Public Enum iLayOutMode
        Table = 0
        DropDown = 1
    End Enum

End Class
End Namespace
