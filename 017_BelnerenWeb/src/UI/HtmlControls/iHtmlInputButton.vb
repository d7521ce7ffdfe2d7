Imports System.ComponentModel
Imports System.Web.UI
Imports Belneren.Web.UI.WebControls

Namespace UI.HtmlControls
    ''' <summary>
    ''' Input button; iValue is its Value (caption), ReadOnly disables it.
    ''' </summary>
    Public Class iHtmlInputButton
        Inherits System.Web.UI.HtmlControls.HtmlInputButton
        Implements iWebControl

        ''' <summary>
        ''' Per-control script queue. Register and Remove calls only change this queue; nothing
        ''' reaches the page until RegisterScript passes the queue to Express.
        ''' </summary>
        Private _Script As New iScriptQueue
        ''' <summary>
        ''' Stays Nothing unless a caller sets it, and Express receives whatever is here as the
        ''' target. It is a plain field and not ViewState, so it must be assigned again on each
        ''' request.
        ''' </summary>
        Private _iUpdatePanel As UpdatePanel = Nothing
        ''' <summary>
        ''' _FocusOnPageLoad and _itemisvisible are written only by the FocusOnPageLoad setter and
        ''' read only by RegisterScript. As plain fields they reset on every request, so focus must
        ''' be requested again before PreRender on each postback.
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
                ' An unset title reads as an empty string, never Nothing. The value lives in
                ' ViewState, so it survives postbacks.
                If ViewState("_Title") Is Nothing Then Return String.Empty
                Return CStr(ViewState("_Title"))
            End Get
            Set(ByVal value As String)
                ViewState("_Title") = value
            End Set
        End Property

        <Category("Belneren"), Description("iValue")> _
        Public Overridable Property iValue() As String Implements iWebControl.iValue
            Get
                ' Passes straight through to the base Value, which is the button's caption
                ' attribute, so iValue and Value can never differ.
                Return Value
            End Get
            Set(ByVal value As String)
                Me.Value = value
            End Set
        End Property

        <Category("Belneren"), Description("FocusOnPageLoad")> _
        Public Overridable Property FocusOnPageLoad(Optional ByVal ItemIsVisible As Boolean = True) As Boolean
            Get
                Return _FocusOnPageLoad
            End Get
            Set(ByVal value As Boolean)
                ' The optional index argument is used only here; the getter ignores it. For
                ' example, FocusOnPageLoad(False) = True asks for focus and records the item as
                ' not visible, and both values go to _Script.Focus.
                _itemisvisible = ItemIsVisible
                _FocusOnPageLoad = value
            End Set
        End Property

        ''' <summary>
        ''' ReadOnly is Disabled, as for iHtmlImportButton.
        ''' </summary>
        <Category("Belneren"), Description("ReadOnly")> _
        Public Overridable Property [ReadOnly]() As Boolean Implements iWebControl.ReadOnly
            Get
                ' Reads and writes the base Disabled attribute, so there is no separate ViewState
                ' flag as in iHtmlInputHidden.
                Return Disabled
            End Get
            Set(ByVal value As Boolean)
                Disabled = value
            End Set
        End Property

        <Description(""), Category("Belneren")> Public Overridable Property TabIndex() As Integer
            Get
                If Me.Attributes("tabIndex") Is Nothing Then
                    ' -1 means no tabIndex attribute has been set.
                    Return -1
                End If
                ' The setter writes decimal text, so TabIndex = 3 stores "3" and reads back 3.
                ' Text set directly in Attributes that is not numeric makes CInt throw.
                Return CInt(Me.Attributes("tabIndex"))
            End Get
            Set(ByVal value As Integer)
                Me.Attributes("tabIndex") = value.ToString
            End Set
        End Property

        Public Sub RegisterClientScriptBlock(ByVal id As String, ByVal ScriptContent As String) Implements iWebControl.RegisterClientScriptBlock
            ' Only queues the block. It reaches the page when RegisterScript runs.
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
            ' Focus runs before Express so that any focus script it queues is already in the queue
            ' that Express hands on.
            _Script.Focus(Me, Me.ClientID, _FocusOnPageLoad, _itemisvisible)
            _Script.Express(Me, iUpdatePanel)
        End Sub

        ''' <summary>
        ''' The queued startup script of the given id suffix (after ClientID), or Nothing.
        ''' </summary>
        Friend Function QueuedScript(ByVal suffix As String) As String
            ' The lookup key is ClientID followed by the suffix. With ClientID "ctl00_b1" and
            ' suffix "_x", the key is "ctl00_b1_x".
            Return _Script.GetStartupScript(Me.ClientID & suffix)
        End Function

        ''' <summary>
        ''' Private explicit implementations forward iWebControl callers to the control's own ID,
        ''' ClientID and Page.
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
            ' RegisterScript runs before the base call raises the PreRender event. Scripts that
            ' PreRender handlers of this control register are therefore not handed on in this
            ' pass.
            RegisterScript()
            MyBase.OnPreRender(e)
        End Sub
    End Class
End Namespace
