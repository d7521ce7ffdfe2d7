Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls
''' <summary>
''' Date input with a calendar image (CalendarResource &amp; "Calendar.gif"): a text box named UniqueID
''' whose value is iValue (yyyy/MM/dd). A posted value that differs from iValue raises DateChanged;
''' AutoPostBack posts the form when the date changes. The client check is DateCheck.
''' </summary>
Public Class iSelectDate
    Inherits WebControl
    Implements iWebControl, IPostBackDataHandler

    ''' <summary>
    ''' Keeps every setting except the focus flags and the update panel in ViewState, so values
    ''' survive postbacks while those fields start fresh with each new control instance. On postback
    ''' ASP.NET hands the form to LoadPostData, which stores a changed date through the iValue
    ''' setter; a True result leads the framework to call RaisePostDataChangedEvent, which raises
    ''' DateChanged. At PreRender the control registers its verify hook and passes its queued client
    ''' scripts on. At render time it writes a span holding one text input, built by
    ''' iSelectForm.RenderInput, followed by the calendar image.
    ''' </summary>
    Public Event DateChanged As EventHandler

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Span)
    End Sub

    <Category("Belneren"), Description("iValue")> _
    Public Overridable Property iValue() As String Implements iWebControl.iValue
        Get
            ' Unset reads as an empty string rather than Nothing, so callers can compare with ""
            ' directly.
            If ViewState("_iValue") Is Nothing Then Return String.Empty
            Return CStr(ViewState("_iValue"))
        End Get
        Set(ByVal value As String)
            ' Nothing becomes "", so neither the empty check nor the stored value ever sees
            ' Nothing.
            If value Is Nothing Then value = ""
            Dim d As Date
            ' Text that parses under the invariant culture is rewritten as a four-digit year,
            ' two-digit month and two-digit day joined by slashes, so differently typed forms of
            ' one day are stored as the same string; text that does not parse is stored exactly as
            ' given.
            If value <> "" AndAlso Date.TryParse(value, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, d) Then value = d.ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)
            ViewState("_iValue") = value
        End Set
    End Property

    <Category("Belneren"), Description("CalendarResource")> _
    Public Property CalendarResource() As String
        Get
            ' The default is a relative folder path, and RenderContents appends "Calendar.gif"
            ' straight onto it, so a value set here must end with a slash.
            If ViewState("_CalendarResource") Is Nothing Then Return "../common/CalendarResource/"
            Return CStr(ViewState("_CalendarResource"))
        End Get
        Set(ByVal value As String)
            ViewState("_CalendarResource") = value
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
    ''' Queues the DateCheck call under the "_Verify" suffix for the element found by ClientID, with
    ''' Title escaped by JsText for a double-quoted script string; it is Overridable so a derived
    ''' control can queue other checks, and RegisterScript calls it on each run.
    ''' </summary>
    Friend Overridable Sub QueueChecks(ByVal Script As iScriptQueue)
        Script.Queue(Me, "_Verify", "BelnerenScript.WebControls.DateCheck(document.getElementById(""" & Me.ClientID & """),false,""" & iScriptQueue.JsText(Title) & """);")
    End Sub

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        ' The text input is named UniqueID, so its posted value is read by that key; Nothing means
        ' the field was not in the post.
        Dim posted As String = postCollection(Me.UniqueID)
        ' A read-only control keeps its stored date whatever the browser sends and reports no
        ' change.
        If posted Is Nothing Or [ReadOnly] Then Return False
        ' An exact string match with the stored value means no change, so DateChanged is not
        ' raised.
        If posted = iValue Then Return False
        ' Goes through the iValue setter, so a parseable posted date is stored in the slash form;
        ' returning True makes ASP.NET call RaisePostDataChangedEvent later in the request.
        iValue = posted
        Return True
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent DateChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        ' MaxLength 10 fits the stored form exactly: four year digits, two month digits, two day
        ' digits and two slashes.
        iSelectForm.RenderInput(writer, Me, Me.UniqueID, Me.ClientID, iValue, "text", Width, [ReadOnly], AutoPostBack, 10)
        ' These attributes belong to the image, because RenderInput has already used up its own
        ' attributes with its RenderBeginTag; a read-only control gets neither the pointer cursor
        ' nor the click handler, so the calendar cannot be opened.
        If Not [ReadOnly] Then writer.AddStyleAttribute("cursor", "pointer")
        writer.AddAttribute(HtmlTextWriterAttribute.Src, CalendarResource & "Calendar.gif")
        writer.AddAttribute("align", "top")
        ' SelectDate receives the same ClientID that the input carries as its id.
        If Not [ReadOnly] Then writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "BelnerenScript.WebControls.SelectDate('" & Me.ClientID & "');")
        writer.RenderBeginTag(HtmlTextWriterTag.Img)
        writer.RenderEndTag()
    End Sub

    ''' <summary>
    ''' The inputs inside carry the ids, so the span around them has the style and class only.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        ' Render is overridden so that WebControl's AddAttributesToRender, which would write the
        ' id, does not run here; ApplyStyle runs before ControlStyle is written, so any style it
        ' puts on the control reaches this span.
        iScriptQueue.ApplyStyle(Me, [ReadOnly], AllowNull, cssStyle)
        ControlStyle.AddAttributesToRender(writer, Me)
        Attributes.AddAttributes(writer)
        writer.RenderBeginTag(HtmlTextWriterTag.Span)
        RenderContents(writer)
        writer.RenderEndTag()
    End Sub

#Region "iWebControl"
    ''' <summary>
    ''' Per-instance script queue: the Register and Remove methods edit it, and RegisterScript adds
    ''' the control's own checks before handing it on through Express.
    ''' </summary>
    Private _Script As New iScriptQueue
    Private _iUpdatePanel As UpdatePanel = Nothing
    ''' <summary>
    ''' These are plain fields rather than ViewState, so focus settings must be made again on every
    ''' request that needs them.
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
            ' Defaults to True, so a control that is never set does not require a value.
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
            ' No default: an unset style reads as Nothing.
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
        ' Both registrations happen before the base PreRender, so the scripts are queued and
        ' handed on before the page renders.
        iScriptQueue.RegisterVerify(Me)
        RegisterScript()
        MyBase.OnPreRender(e)
    End Sub
#End Region
End Class
End Namespace
