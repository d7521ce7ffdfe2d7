Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls
''' <summary>
''' Text box whose value is exchanged as iValue. ItemType numeric shows the number with Precision and
''' HasSeparator and reads it back without separators; ExcludeCharType/ExcludeChars filter the keys
''' typed; AllowNull False, the numeric and date types register their client checks (Verify.js).
''' </summary>
Public Class iTextBox
    Inherits TextBox
    Implements iWebControl

    ''' <summary>
    ''' Numeric ItemTypes go through iListBinder in both directions: the getter hands Text to
    ''' NumberValue, and the setter passes the value through FormatNumber with Precision and
    ''' HasSeparator. Text therefore holds the display form and iValue the stored form; every other
    ''' type reads and writes Text unchanged.
    ''' </summary>
    <Category("Belneren"), Description("iValue")> _
    Public Overridable Property iValue() As String Implements iWebControl.iValue
        Get
            If IsNumericType(ItemType) Then Return iListBinder.NumberValue(Text, ItemType)
            Return Text
        End Get
        Set(ByVal value As String)
            ' Nothing is turned into an empty string first, so a null value clears the box instead
            ' of reaching FormatNumber as Nothing.
            If value Is Nothing Then value = ""
            If IsNumericType(ItemType) Then value = iListBinder.FormatNumber(value, ItemType, Precision, HasSeparator)
            Text = value
        End Set
    End Property

    ''' <summary>
    ''' An unset ItemType means ItemIsString: no number formatting, and QueueChecks removes any
    ''' _Verify script queued earlier.
    ''' </summary>
    <Category("Belneren"), Description("ItemType")> _
    Public Overridable Property ItemType() As iItemType
        Get
            If ViewState("_ItemType") Is Nothing Then Return iItemType.ItemIsString
            Return CType(ViewState("_ItemType"), iItemType)
        End Get
        Set(ByVal value As iItemType)
            ViewState("_ItemType") = value
        End Set
    End Property

    ''' <summary>
    ''' Precision defaults to 2. For ItemIsInt the client check is given 0 whatever Precision holds,
    ''' but FormatNumber still receives Precision.
    ''' </summary>
    <Category("Belneren"), Description("Precision")> _
    Public Overridable Property Precision() As Integer
        Get
            If ViewState("_Precision") Is Nothing Then Return 2
            Return CInt(ViewState("_Precision"))
        End Get
        Set(ByVal value As Integer)
            ViewState("_Precision") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True and is stored under the key _Separator.
    ''' </summary>
    <Category("Belneren"), Description("Separator")> _
    Public Overridable Property HasSeparator() As Boolean
        Get
            If ViewState("_Separator") Is Nothing Then Return True
            Return CBool(ViewState("_Separator"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("_Separator") = value
        End Set
    End Property

    ''' <summary>
    ''' With the default NoLimited, QueueChecks queues no key filter.
    ''' </summary>
    <Category("Belneren"), Description("ExcludeCharType")> _
    Public Overridable Property ExcludeCharType() As ExcludeType
        Get
            If ViewState("_ExcludeCharType") Is Nothing Then Return ExcludeType.NoLimited
            Return CType(ViewState("_ExcludeCharType"), ExcludeType)
        End Get
        Set(ByVal value As ExcludeType)
            ViewState("_ExcludeCharType") = value
        End Set
    End Property

    ''' <summary>
    ''' ExcludeChars is only sent to the client when ExcludeCharType is not NoLimited; when unset it
    ''' reads as Nothing.
    ''' </summary>
    <Category("Belneren"), Description("ExcludeChars")> _
    Public Overridable Property ExcludeChars() As String
        Get
            Return CStr(ViewState("_ExcludeChars"))
        End Get
        Set(ByVal value As String)
            ViewState("_ExcludeChars") = value
        End Set
    End Property

    ''' <summary>
    ''' Four types count as numeric. Date, month and string types do not, so they take the Text path
    ''' in iValue.
    ''' </summary>
    Friend Shared Function IsNumericType(ByVal t As iItemType) As Boolean
        Return t = iItemType.ItemIsNumeric Or t = iItemType.ItemIsMoney Or t = iItemType.ItemIsInt Or t = iItemType.ItemIsIntegerMoney
    End Function

    ''' <summary>
    ''' The client checks of the type: numeric types BelnerenScript.WebControls.Numeric, date and
    ''' month BelnerenScript.WebControls.DateCheck, and the key filter of ExcludeCharType.
    ''' </summary>
    Friend Overridable Sub QueueChecks(ByVal Script As iScriptQueue)
        ' The script finds the input by its rendered ClientID when it runs, not by the server ID.
        Dim el As String = "document.getElementById(""" & Me.ClientID & """)"
        If IsNumericType(ItemType) Then
            ' Example: ItemIsInt with Title "Qty" and HasSeparator True queues Numeric(el,
            ' <ItemIsInt as integer>, 0, true, "Qty"), where precision is forced to 0; ItemIsMoney
            ' passes Precision instead. Title goes through JsText before it is placed inside the
            ' double-quoted literal.
            Script.Queue(Me, "_Verify", "BelnerenScript.WebControls.Numeric(" & el & "," & CInt(ItemType) & "," & IIf(ItemType = iItemType.ItemIsInt, 0, Precision) & "," & IIf(HasSeparator, "true", "false") & ",""" & iScriptQueue.JsText(Title) & """);")
        ElseIf ItemType = iItemType.ItemIsDate Or ItemType = iItemType.ItemIsMonth Then
            Script.Queue(Me, "_Verify", "BelnerenScript.WebControls.DateCheck(" & el & "," & IIf(ItemType = iItemType.ItemIsMonth, "true", "false") & ",""" & iScriptQueue.JsText(Title) & """);")
        Else
            ' RegisterScript may run QueueChecks again in the same request, so when the type is
            ' not checked, the key ClientID_Verify is removed to drop a check queued by an earlier
            ' pass.
            Script.RemoveStartupScript(Me.ClientID & "_Verify")
        End If
        ' The key filter is queued under its own _Exclude suffix, next to any type check.
        If ExcludeCharType <> ExcludeType.NoLimited Then
            Script.Queue(Me, "_Exclude", "BelnerenScript.WebControls.ExcludeChars(" & el & "," & CInt(ExcludeCharType) & ",""" & iScriptQueue.JsText(ExcludeChars) & """);")
        End If
    End Sub

    ''' <summary>
    ''' ApplyStyle runs before the base render so the ReadOnly, AllowNull and cssStyle styling is in
    ''' place when the tag is written.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        iScriptQueue.ApplyStyle(Me, [ReadOnly], AllowNull, cssStyle)
        MyBase.Render(writer)
    End Sub

#Region "iWebControl"
    ''' <summary>
    ''' _Script is a plain field, not ViewState, so every request starts with an empty queue and
    ''' must queue its scripts again.
    ''' </summary>
    Private _Script As New iScriptQueue
    Private _iUpdatePanel As UpdatePanel = Nothing
    ''' <summary>
    ''' These focus fields are not persisted either, so focus has to be requested again on each
    ''' request.
    ''' </summary>
    Private _FocusOnPageLoad As Boolean = False
    Private _itemisvisible As Boolean = True

    Public Property iUpdatePanel() As UpdatePanel Implements iWebControl.iUpdatePanel
        Get
            Return _iUpdatePanel
        End Get
        Set(ByVal value As UpdatePanel)
            _iUpdatePanel = value
        End Set
    End Property

    <Category("Belneren"), Description("Title")> _
    Public Overridable Property Title() As String Implements iWebControl.Title
        Get
            If ViewState("_Title") Is Nothing Then Return String.Empty
            Return CStr(ViewState("_Title"))
        End Get
        Set(ByVal value As String)
            ViewState("_Title") = value
        End Set
    End Property

    <Category("Belneren"), Description("ReadOnly")> _
    Public Overrides Property [ReadOnly]() As Boolean Implements iWebControl.ReadOnly
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            MyBase.ReadOnly = value
        End Set
    End Property

    <Category("Belneren"), Description("設置或獲取資料是否允許為空")> _
    Public Overridable Property AllowNull() As Boolean
        Get
            If ViewState("_AllowNull") Is Nothing Then Return True
            Return CBool(ViewState("_AllowNull"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("_AllowNull") = value
        End Set
    End Property

    <Category("Belneren"), Browsable(True), Description("設置Style")> _
    Public Property cssStyle() As String
        Get
            Return CStr(ViewState("cssStyle"))
        End Get
        Set(ByVal value As String)
            ViewState("cssStyle") = value
        End Set
    End Property

    ''' <summary>
    ''' The optional ItemIsVisible argument is only used by the setter, which keeps it for
    ''' _Script.Focus; the getter ignores it.
    ''' </summary>
    <Category("Belneren"), Description("FocusOnPageLoad")> _
    Public Overridable Property FocusOnPageLoad(Optional ByVal ItemIsVisible As Boolean = True) As Boolean
        Get
            Return _FocusOnPageLoad
        End Get
        Set(ByVal value As Boolean)
            _itemisvisible = ItemIsVisible
            _FocusOnPageLoad = value
        End Set
    End Property

    Public Sub RegisterClientScriptBlock(ByVal id As String, ByVal ScriptContent As String) Implements iWebControl.RegisterClientScriptBlock
        _Script.RegisterClientScriptBlock(id, ScriptContent)
    End Sub

    Public Sub RemoveClientScriptBlock(ByVal id As String) Implements iWebControl.RemoveClientScriptBlock
        _Script.RemoveClientScriptBlock(id)
    End Sub

    Public Sub RegisterStartupScript(ByVal id As String, ByVal ScriptContent As String) Implements iWebControl.RegisterStartupScript
        _Script.RegisterStartupScript(id, ScriptContent)
    End Sub

    Public Sub RemoveStartupScript(ByVal id As String) Implements iWebControl.RemoveStartupScript
        _Script.RemoveStartupScript(id)
    End Sub

    ''' <summary>
    ''' Queues the client checks of the control and hands every queued script to the page (or
    ''' to iUpdatePanel). Runs again at PreRender, so settings made after Load count.
    ''' </summary>
    Public Sub RegisterScript() Implements iWebControl.RegisterScript
        ' The order is the AllowNull check, then the type and key checks, then focus, and Express
        ' last, so that everything queued before it is handed to the page or iUpdatePanel.
        _Script.AllowNull(Me, Me.ClientID, AllowNull, Title)
        QueueChecks(_Script)
        _Script.Focus(Me, Me.ClientID, _FocusOnPageLoad, _itemisvisible)
        _Script.Express(Me, iUpdatePanel)
    End Sub

    ''' <summary>
    ''' The queued startup script of the given id suffix (after ClientID), or Nothing.
    ''' </summary>
    Friend Function QueuedScript(ByVal suffix As String) As String
        ' The lookup uses the full key ClientID & suffix; for example "_Verify" returns the
        ' Numeric or DateCheck line that QueueChecks queued.
        Return _Script.GetStartupScript(Me.ClientID & suffix)
    End Function

    ''' <summary>
    ''' These explicit interface members only forward to the inherited Control members.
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

    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        ' Scripts are queued before MyBase.OnPreRender raises this control's PreRender event, so
        ' changes made in handlers of that event are not in the queue for this request.
        iScriptQueue.RegisterVerify(Me)
        RegisterScript()
        MyBase.OnPreRender(e)
    End Sub
#End Region
End Class
End Namespace
