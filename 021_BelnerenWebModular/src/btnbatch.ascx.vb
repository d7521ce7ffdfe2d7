' Provides the Run and Query buttons of a batch page. Each load fetches a permission string from
' iUserRightFunctions, keeps it in ViewState and enables btnexecute and btnquery from its first
' two characters. The buttonclick control carries the code of the pressed button, "run" or "qry".
' btnid maps its current text, and Page_Load copies a non-empty code to ViewState("prebtnid")
' before clearing it, so prebtnid keeps the last pressed button across requests. ProgID lives in
' ViewState, and Projectid is looked up from it once.
Imports System.Drawing
Public MustInherit Class btnbatch
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Default permission string handed to SetUserRight; it is not kept in ViewState, so it holds
    ''' only what was set during the current request.
    ''' </summary>
    Private _btndis As String
#Region " Web Form 設計工具產生的程式碼 "

    '設計工具所需的方法呼叫。請勿使用程式碼編輯器
    '進行修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此置入初始化網頁的使用者程式碼
        InitializeComponent()

    End Sub

#End Region

    Public ReadOnly Property prebtnid() As ButtionID
        Get
            Dim _prego As String
            _prego = ViewState("prebtnid")
            If _prego = "run" Then Return ButtionID.Run
            If _prego = "qry" Then Return ButtionID.Query
            Return ButtionID.None
        End Get
    End Property
    Public ReadOnly Property btnid() As ButtionID
        Get
            If buttonclick.Text = "run" Then Return ButtionID.Run
            If buttonclick.Text = "qry" Then Return ButtionID.Query
            Return ButtionID.None
        End Get
    End Property
    Public Sub ShowMessage(ByVal msgNO As String, Optional ByVal innerMsg As String = "")

        Dim err As New Belneren.Web.Message.iMessage
        msg.Text = Belneren.Web.Message.iMessage.GetMessage(msgNO, innerMsg)
    End Sub

    Public WriteOnly Property Message() As String
        Set(ByVal value As String)
            msg.Text = value
        End Set
    End Property

    Public Property ProgID() As String
        Get
            Return ViewState("ProgID")
        End Get
        Set(ByVal Value As String)
            ViewState("ProgID") = Value
        End Set
    End Property

    Public ReadOnly Property Projectid() As String
        Get
            ' A missing entry reads as Nothing, which equals "" in VB, so the first read calls
            ' GetPid and later reads reuse the stored id; ProgID must be set first.
            If ViewState("Projectid") = "" Then
                ViewState("Projectid") = ModularService.GetPid(ProgID)
            End If
            Return ViewState("Projectid")
        End Get
    End Property

    Public Property btnEnable() As String
        Get
            Return _btndis
        End Get
        Set(ByVal Value As String)
            _btndis = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetUserRight()
        If buttonclick.Text <> "" Then
            ViewState("prebtnid") = buttonclick.Text
        End If
        ' Clearing here means btnid reports the pressed code only to code that runs before this
        ' control's Load, such as the containing page's Load.
        buttonclick.Text = ""
    End Sub

    Private Sub SetUserRight()
        Dim iuf As New iUserRightFunctions
        Dim _arg As String
        '取得使用者設定的btndis 值
        _arg = iuf.SetUserRight("btnbatch", Belneren.Web.Business.Business.Userid, ProgID, _btndis, ProgID)

        '將設定的btndis值存在ViewState 中, 以便_Postback 時, 再 do_btndis(_arg) 一次
        ViewState("_arg") = _arg
        do_btndis(_arg)
    End Sub

    ''' <summary>
    ''' A "0" at position 1 disables Run and at position 2 disables Query; any other or missing
    ''' character enables, so "01" disables only btnexecute and "" enables both.
    ''' </summary>
    Protected Sub do_btndis(ByVal indisstr As String)
        'Run
        If Mid(indisstr, 1, 1) = "0" Then
            btnexecute.Enabled = False
        Else
            btnexecute.Enabled = True
        End If
        'Query
        If Mid(indisstr, 2, 1) = "0" Then
            btnquery.Enabled = False
        Else
            btnquery.Enabled = True
        End If
    End Sub
End Class
