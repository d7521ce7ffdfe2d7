Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls
''' <summary>
''' Drop-down list bound with DataBind from a SQL string or a DataView (iListBinder): the blank first
''' item when AddBlank, the texts in the format of ItemType, then the item of SelectedValue selected.
''' iValue is the selected value; setting a value that no item has selects none, and the next DataBind
''' without a SelectedValue selects it (as ListControl.SelectedValue set before its items: pages fill
''' the panel from the record, then bind the list). ReadOnly renders the list disabled (its value stays
''' the one of the view state).
''' </summary>
Public Class iDropDownList
    Inherits DropDownList
    Implements iWebControl

    Public Overloads Sub DataBind(ByVal SelectSql As String, Optional ByVal AddBlank As Boolean = False, Optional ByVal ItemType As iItemType = iItemType.ItemIsString, Optional ByVal SelectedValue As String = "")
        DataBind(iListBinder.GetDataView(SelectSql), AddBlank, ItemType, SelectedValue)
    End Sub

    Public Overloads Sub DataBind(ByVal dv As DataView, Optional ByVal AddBlank As Boolean = False, Optional ByVal ItemType As iItemType = iItemType.ItemIsString, Optional ByVal SelectedValue As String = "")
        Dim pending As String = _SetValue
        iListBinder.Bind(Me, dv, AddBlank, ItemType)
        If SelectedValue <> "" Then
            iValue = SelectedValue
        ElseIf pending IsNot Nothing Then
            iValue = pending
        End If
        _SetValue = Nothing
    End Sub

    <Category("Belneren"), Description("iValue")> _
    Public Overridable Property iValue() As String Implements iWebControl.iValue
        Get
            Return SelectedValue
        End Get
        Set(ByVal value As String)
            iListBinder.SelectItems(Me, value, False, True)
            _SetValue = value
        End Set
    End Property

    Private _SetValue As String = Nothing

    Friend Overridable Sub QueueChecks(ByVal Script As iScriptQueue)
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        If [ReadOnly] Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
        MyBase.AddAttributesToRender(writer)
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        iScriptQueue.ApplyStyle(Me, [ReadOnly], AllowNull, cssStyle)
        MyBase.Render(writer)
    End Sub

#Region "iWebControl"
    Private _Script As New iScriptQueue
    Private _iUpdatePanel As UpdatePanel = Nothing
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
        iScriptQueue.RegisterVerify(Me)
        RegisterScript()
        MyBase.OnPreRender(e)
    End Sub
#End Region
End Class
End Namespace
