Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls
''' <summary>
''' Picks a record in a dialog: the value (named UniqueID, id ClientID) and the text (UniqueID &amp; "_Text")
''' as DisplayType shows them, and an image that opens the dialog of DataSchema/FieldID
''' (BelnerenScript.WebControls.SelectForm, DialogWidth x DialogHeight, Parameters appended to the
''' query string). The dialog writes both boxes back; a posted value that differs from iValue raises
''' iValueChanged.
''' </summary>
Public Class iSelectForm
    Inherits WebControl
    Implements iWebControl, IPostBackDataHandler

    ''' <summary>
    ''' Keeps the picked key and its display text as two ViewState strings and renders them as two
    ''' inputs plus an image, all inside one span. Clicking the image calls a client script with a
    ''' URL built from URL, DataSchema, FieldID and Parameters. On postback LoadPostData copies the
    ''' posted text into Text and the posted key into iValue, and returns True only when the key
    ''' changed, so ASP.NET then raises iValueChanged. RenderInput and RenderPair are Shared
    ''' helpers, and RenderInput also draws the date box of iSelectDate. Script registration takes
    ''' the same PreRender path as the other iWebControl classes: verify hook, own checks, focus,
    ''' then Express.
    ''' </summary>
    Public Event iValueChanged As EventHandler

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Span)
    End Sub

    <Category("Belneren"), Description("iValue")> _
    Public Overridable Property iValue() As String Implements iWebControl.iValue
        Get
            If ViewState("_iValue") Is Nothing Then Return String.Empty
            ' Unset reads as an empty string, which LoadPostData compares against the posted key.
            Return CStr(ViewState("_iValue"))
        End Get
        Set(ByVal value As String)
            ViewState("_iValue") = value
        End Set
    End Property

    <Category("Belneren"), Description("Text")> _
    Public Overridable Property Text() As String
        Get
            If ViewState("_Text") Is Nothing Then Return String.Empty
            Return CStr(ViewState("_Text"))
        End Get
        Set(ByVal value As String)
            ViewState("_Text") = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property DataSchema() As String
        Get
            Return CStr(ViewState("_DataSchema"))
        End Get
        Set(ByVal value As String)
            ViewState("_DataSchema") = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property FieldID() As String
        Get
            Return CStr(ViewState("_FieldID"))
        End Get
        Set(ByVal value As String)
            ViewState("_FieldID") = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property DisplayType() As iDisplayType
        Get
            ' Unset means OnlyText: the key input is rendered hidden, and only the text box shows.
            If ViewState("_DisplayType") Is Nothing Then Return iDisplayType.OnlyText
            Return CType(ViewState("_DisplayType"), iDisplayType)
        End Get
        Set(ByVal value As iDisplayType)
            ViewState("_DisplayType") = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property DataValueField() As String
        Get
            Return CStr(ViewState("_DataValueField"))
        End Get
        Set(ByVal value As String)
            ViewState("_DataValueField") = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property DataTextField() As String
        Get
            Return CStr(ViewState("_DataTextField"))
        End Get
        Set(ByVal value As String)
            ViewState("_DataTextField") = value
        End Set
    End Property

    ''' <summary>
    ''' Extra query-string pairs of the dialog, such as "&amp;custid=C01".
    ''' </summary>
    <Category("Belneren")> _
    Public Property Parameters() As String
        Get
            ' When the dialog URL is built this value is only escaped for the script string and
            ' not URL-encoded, so callers pass pairs that are already encoded and that start with
            ' an ampersand.
            Return CStr(ViewState("_Parameters"))
        End Get
        Set(ByVal value As String)
            ViewState("_Parameters") = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property DialogWidth() As Integer
        Get
            ' The default dialog size is 600 by 400, and both numbers go unquoted into the script
            ' call.
            If ViewState("_DialogWidth") Is Nothing Then Return 600
            Return CInt(ViewState("_DialogWidth"))
        End Get
        Set(ByVal value As Integer)
            ViewState("_DialogWidth") = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property DialogHeight() As Integer
        Get
            If ViewState("_DialogHeight") Is Nothing Then Return 400
            Return CInt(ViewState("_DialogHeight"))
        End Get
        Set(ByVal value As Integer)
            ViewState("_DialogHeight") = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property ImageUrl() As String
        Get
            ' Relative default path; RenderPair writes it straight into src, without passing it
            ' through ResolveUrl.
            If ViewState("_ImageUrl") Is Nothing Then Return "../common/images/sub2/but-Query.gif"
            Return CStr(ViewState("_ImageUrl"))
        End Get
        Set(ByVal value As String)
            ViewState("_ImageUrl") = value
        End Set
    End Property

    ''' <summary>
    ''' The page the dialog opens.
    ''' </summary>
    <Category("Belneren")> _
    Public Property URL() As String
        Get
            ' Relative default; RenderContents appends "?gid=" and the rest directly, so this URL
            ' is expected to carry no query string of its own.
            If ViewState("_URL") Is Nothing Then Return "../common/QueryHandle.aspx"
            Return CStr(ViewState("_URL"))
        End Get
        Set(ByVal value As String)
            ViewState("_URL") = value
        End Set
    End Property

    <Category("Belneren"), Description("AutoPostBack")> _
    Public Property AutoPostBack() As Boolean
        Get
            If ViewState("_AutoPostBack") Is Nothing Then Return False
            Return CBool(ViewState("_AutoPostBack"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("_AutoPostBack") = value
        End Set
    End Property

    ''' <summary>
    ''' Queues nothing here; it is Overridable so a derived picker can add checks, which
    ''' RegisterScript then passes on.
    ''' </summary>
    Friend Overridable Sub QueueChecks(ByVal Script As iScriptQueue)
    End Sub

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim posted As String = postCollection(Me.UniqueID)
        ' Text is taken from the posted "_Text" field before the ReadOnly and change checks, so
        ' the display text follows what the browser sent even when the key is unchanged or the
        ' control is read-only.
        If postCollection(Me.UniqueID & "_Text") IsNot Nothing Then Text = postCollection(Me.UniqueID & "_Text")
        ' A missing key field or a read-only control reports no change and leaves iValue as it
        ' was.
        If posted Is Nothing Or [ReadOnly] Then Return False
        If posted = iValue Then Return False
        ' Stored exactly as posted, with no normalization; returning True makes ASP.NET call
        ' RaisePostDataChangedEvent.
        iValue = posted
        Return True
    End Function

    ''' <summary>
    ''' Overridable so a derived picker can raise its own event or do extra work when the key
    ''' changes.
    ''' </summary>
    Public Overridable Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent iValueChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' One input of a composite control, with the control's style and attributes on it.
    ''' </summary>
    Friend Shared Sub RenderInput(ByVal writer As HtmlTextWriter, ByVal Owner As WebControl, ByVal Name As String, ByVal Id As String, ByVal Value As String, ByVal InputType As String, ByVal Width As Unit, ByVal [ReadOnly] As Boolean, ByVal AutoPostBack As Boolean, ByVal MaxLength As Integer)
        ' Every input gets type, name, id and value; a hidden input gets nothing more, so width,
        ' title, class, tab index, length limit, read-only, disabled and postback apply only to
        ' visible boxes.
        writer.AddAttribute(HtmlTextWriterAttribute.Type, InputType)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, Name)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, Id)
        writer.AddAttribute(HtmlTextWriterAttribute.Value, Value)
        If InputType <> "hidden" Then
            If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString)
            ' Owner must implement iWebControl, or this cast throws InvalidCastException; both
            ' callers shown pass controls that do.
            Dim title As String = CType(Owner, iWebControl).Title
            If title <> "" Then writer.AddAttribute(HtmlTextWriterAttribute.Title, title)
            If Owner.CssClass <> "" Then writer.AddAttribute(HtmlTextWriterAttribute.Class, Owner.CssClass)
            ' Zero is WebControl's unset tab index, so no attribute is written for it; in the same
            ' way, a MaxLength of 0 or less means no limit.
            If Owner.TabIndex <> 0 Then writer.AddAttribute(HtmlTextWriterAttribute.Tabindex, Owner.TabIndex.ToString)
            If MaxLength > 0 Then writer.AddAttribute(HtmlTextWriterAttribute.Maxlength, MaxLength.ToString)
            If [ReadOnly] Then writer.AddAttribute(HtmlTextWriterAttribute.ReadOnly, "readonly")
            If Not Owner.Enabled Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
            ' The postback reference targets Owner with an empty argument, so changing the box
            ' submits the form and the new value reaches LoadPostData; with no Page, nothing is
            ' written.
            If AutoPostBack And Owner.Page IsNot Nothing Then writer.AddAttribute(HtmlTextWriterAttribute.Onchange, Owner.Page.ClientScript.GetPostBackEventReference(Owner, ""))
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
    End Sub

    ''' <summary>
    ''' The value and text boxes as DisplayType shows them, then the image with the given click.
    ''' </summary>
    Friend Shared Sub RenderPair(ByVal writer As HtmlTextWriter, ByVal Owner As WebControl, ByVal Value As String, ByVal Text As String, ByVal Display As iDisplayType, ByVal [ReadOnly] As Boolean, ByVal AutoPostBack As Boolean, ByVal ImageUrl As String, ByVal OnClick As String, ByVal TextReadOnly As Boolean)
        ' Worked widths: with Owner.Width at 300px and TextAndValue, the key box is 100px and the
        ' text box 200px; a width of 100px or less, or an empty width whose Value is 0, gives a
        ' 100px text box.
        Dim w As Unit = Owner.Width
        Dim valueWidth As Unit = Unit.Pixel(100)
        Dim textWidth As Unit = w
        If Display = iDisplayType.TextAndValue Then textWidth = Unit.Pixel(IIf(w.Value > 100, CInt(w.Value) - 100, 100))
        ' OnlyValue gives the key box the whole owner width; under OnlyText valueWidth stays at
        ' 100px, but that input is hidden, so its width is never written.
        If Display = iDisplayType.OnlyValue Then valueWidth = w
        ' The key input uses the owner's UniqueID and ClientID, the name and id that LoadPostData
        ' and the dialog script look up; it is hidden under OnlyText and is the only input that
        ' posts back on change.
        RenderInput(writer, Owner, Owner.UniqueID, Owner.ClientID, Value, IIf(Display = iDisplayType.OnlyText, "hidden", "text"), valueWidth, [ReadOnly], AutoPostBack, 0)
        ' The text input adds the "_Text" suffix to its name and id; it is hidden under OnlyValue,
        ' and with TextReadOnly it stays read-only even while the control is editable.
        RenderInput(writer, Owner, Owner.UniqueID & "_Text", Owner.ClientID & "_Text", Text, IIf(Display = iDisplayType.OnlyValue, "hidden", "text"), textWidth, [ReadOnly] Or TextReadOnly, False, 0)
        ' From here on the attributes belong to the image, since each RenderInput call used up its
        ' own with RenderBeginTag; the "_img" id gives client script a handle on the image.
        writer.AddAttribute(HtmlTextWriterAttribute.Id, Owner.ClientID & "_img")
        writer.AddAttribute(HtmlTextWriterAttribute.Src, ImageUrl)
        writer.AddAttribute("align", "top")
        ' A read-only control shows the image with no pointer cursor and no click, so the dialog
        ' cannot be opened.
        If Not [ReadOnly] Then
            writer.AddStyleAttribute("cursor", "pointer")
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, OnClick)
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.Img)
        writer.RenderEndTag()
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        ' Example: the default URL with DataSchema "Cust", FieldID "F1" and Parameters
        ' "&custid=C01" gives '../common/QueryHandle.aspx?gid=Cust&fid=F1&custid=C01' followed by
        ' 600,400,false. Only DataSchema is URL-encoded; the other parts pass through JsText
        ' alone. TextReadOnly True leaves the text box for the dialog to fill.
        RenderPair(writer, Me, iValue, Text, DisplayType, [ReadOnly], AutoPostBack, ImageUrl, _
            "BelnerenScript.WebControls.SelectForm('" & Me.ClientID & "','" & iScriptQueue.JsText(URL) & "?gid=" & HttpUtility.UrlEncode(DataSchema) & "&fid=" & iScriptQueue.JsText(FieldID) & iScriptQueue.JsText(Parameters) & "'," & DialogWidth & "," & DialogHeight & "," & IIf(AutoPostBack, "true", "false") & ");", True)
    End Sub

    ''' <summary>
    ''' The inputs inside carry the ids, so the span around them has the style and class only.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' ApplyStyle receives ReadOnly, AllowNull and cssStyle before ControlStyle is written, and
        ' the overridden Render keeps WebControl from writing an id on the span.
        iScriptQueue.ApplyStyle(Me, [ReadOnly], AllowNull, cssStyle)
        ControlStyle.AddAttributesToRender(writer, Me)
        Attributes.AddAttributes(writer)
        writer.RenderBeginTag(HtmlTextWriterTag.Span)
        RenderContents(writer)
        writer.RenderEndTag()
    End Sub

#Region "iWebControl"
    ''' <summary>
    ''' Per-instance queue behind the Register and Remove methods; RegisterScript adds the verify,
    ''' focus and QueueChecks scripts to it before Express hands it on.
    ''' </summary>
    Private _Script As New iScriptQueue
    Private _iUpdatePanel As UpdatePanel = Nothing
    ''' <summary>
    ''' Plain fields, not ViewState, so focus must be requested again on each request that needs it.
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
    Public Overridable Property [ReadOnly]() As Boolean Implements iWebControl.ReadOnly
        Get
            If ViewState("_ReadOnly") Is Nothing Then Return False
            Return CBool(ViewState("_ReadOnly"))
        End Get
        Set(ByVal value As Boolean)
            ViewState("_ReadOnly") = value
        End Set
    End Property

    <Category("Belneren"), Description("設置或獲取資料是否允許為空")> _
    Public Overridable Property AllowNull() As Boolean
        Get
            ' True by default, so an unset picker may stay empty.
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
            ' Unset reads as Nothing, since no default is given.
            Return CStr(ViewState("cssStyle"))
        End Get
        Set(ByVal value As String)
            ViewState("cssStyle") = value
        End Set
    End Property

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
        _Script.AllowNull(Me, Me.ClientID, AllowNull, Title)
        QueueChecks(_Script)
        _Script.Focus(Me, Me.ClientID, _FocusOnPageLoad, _itemisvisible)
        _Script.Express(Me, iUpdatePanel)
    End Sub

    ''' <summary>
    ''' The queued startup script of the given id suffix (after ClientID), or Nothing.
    ''' </summary>
    Friend Function QueuedScript(ByVal suffix As String) As String
        ' The key is ClientID plus the suffix, so for a ClientID of "Pick1" the suffix "_Verify"
        ' looks up "Pick1_Verify".
        Return _Script.GetStartupScript(Me.ClientID & suffix)
    End Function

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
        ' Registration runs ahead of the base PreRender, so the scripts are handed on before
        ' rendering starts.
        iScriptQueue.RegisterVerify(Me)
        RegisterScript()
        MyBase.OnPreRender(e)
    End Sub
#End Region
End Class
End Namespace
