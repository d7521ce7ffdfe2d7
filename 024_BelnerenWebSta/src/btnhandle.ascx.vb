' A button-bar user control for query pages. On first load it asks iUserRightFunctions for a
' rights string built from the user id, ProgID and the btndis value, keeps that string in
' ViewState and re-applies it on every postback. The hidden buttonclick text box reports which
' button was pressed: Page_Load copies it to ViewState("prebtnid") and then clears it. SelectStr
' loads a DataSet and caches it in Session, keyed by its SQL text.
Imports System.Web.UI.WebControls
Imports Belneren.Web.Modular

Public MustInherit Class btncuber
    Inherits System.Web.UI.UserControl
    Protected ds As DataSet = New DataSet
    Protected ls_btndis As String
    Public FileNameHead As String
    Public TableName As String
    Public ConnectString As String
    Private _btndis As String
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求此方法。
        '不要使用代码编辑器修改它。

        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the first request queries rights. Postbacks re-apply the string saved in ViewState,
        ' so button states survive round trips without another lookup.
        If (Not IsPostBack) Then
            '第一次加载初始化按钮加载
            SetUserRight()

        Else
            '读取存为view的参数,利用post的控件，将参数又恢复原样 alter 20040414
            do_btndis(CType(Me.ViewState("_arg"), String))
        End If
        ' An empty box leaves the previous prebtnid in place. The box is then cleared, so a later
        ' read of btnid in this request returns Browse unless btnclickText sets it again.
        If buttonclick.Text <> "" Then Me.ViewState("prebtnid") = buttonclick.Text
        buttonclick.Text = ""
    End Sub

    Private Sub SetUserRight()
        Dim _arg As String
        Dim iuf As New iUserRightFunctions
        ' _btndis comes from the btndis property, so a host must set btndis before this first
        ' load.
        _arg = iuf.SetUserRight("btnhandler", Belneren.Web.Business.Business.Userid, ProgID, Me._btndis, ProgID)

        Me.ViewState("_arg") = _arg
        '根据权限决定该页是否可用
        do_btndis(_arg)

    End Sub
    '设置按钮可用性，界面不可用化 alter 20040416
    Protected Sub do_btndis(ByVal indisstr As String)
        ' Character 1 controls the server-side query button. Any value other than "0", including a
        ' string too short to reach that position, leaves it enabled.
        If Mid(indisstr, 1, 1) = "0" Then
            btnquery.Enabled = False
        Else
            btnquery.Enabled = True
        End If
        Dim js As String
        js = "<script language='javascript'>" + vbCrLf
        ' Character 4 controls btnhelp on the client through script. For example, "1110" disables
        ' it, while "111" or "1111" enables it.
        If Mid(indisstr, 4, 1) = "0" Then
            js = js + "document.all.btnhelp.disabled=true;" + vbCrLf

        Else
            js = js + "document.all.btnhelp.disabled=false;" + vbCrLf

        End If

        js = js + "</script>" + vbCrLf
        ' The script is registered under a fixed key, so only the first registration in a request
        ' is emitted.
        Page.RegisterStartupScript("btnButtonsControl", js)
    End Sub
    Public WriteOnly Property SelectStr() As String
        Set(ByVal Value As String)
            '检查视图状态中的SQL和传进来的SQL是否相同
            '这样可以在重新载入窗体页时不会刷新数据源
            Dim db As Data.iMdb
            If ConnectString = "" Then
                db = Data.DbSelector.GetDbClass
            Else
                db = Data.DbSelector.GetDbClass(ConnectString)
            End If
            ' If the SQL is the same as last time and the DataSet held in Session("ds") was made from
            ' it, that DataSet is reused, so a reload does not query again.
            If ViewState("sqlstr") <> Value OrElse Session("dssql") <> Value Then
                ' A reload reuses the DataSet only when both the ViewState SQL and the Session SQL
                ' equal Value. If another page has replaced Session("dssql"), the query runs
                ' again.
                ds = db.GetDataSet(Value, TableName)
                Session("ds") = ds
                Session("dssql") = Value
                ViewState("sqlstr") = Value

            Else
                ds = CType(Session("ds"), DataSet)
            End If

        End Set
    End Property
    Property btnclickText() As String
        Get
            Return buttonclick.Text
        End Get
        Set(ByVal Value As String)
            buttonclick.Text = Value
        End Set
    End Property
    ReadOnly Property prebtnid() As ButtionID
        Get
            Dim preiptId As Object = ViewState("prebtnid")
            ' Any value other than "qry", including no stored value, maps to Browse.
            If preiptId = "qry" Then
                Return ButtionID.Query
            Else
                Return ButtionID.Browse
            End If
        End Get
    End Property
#Region "txt域属性"
    ReadOnly Property btnid() As ButtionID
        Get
            Dim ipt As String = buttonclick.Text
            If ipt = "qry" Then
                Return ButtionID.Query
            Else
                Return ButtionID.Browse
            End If
        End Get
    End Property
#End Region
#Region "LabelMsg1"
    WriteOnly Property MsgBox() As String
        Set(ByVal Value As String)
            msg1.Text = Value
        End Set
    End Property
#End Region
    Public Property ProgID() As String
        Get
            Return ViewState("ProgID")

        End Get
        Set(ByVal Value As String)
            ViewState("ProgID") = Value
        End Set
    End Property
    Public ReadOnly Property ProjectId() As String
        Get
            ' A missing ViewState entry compares equal to "" in VB, so the first read fetches the
            ' pid from ModularService. An empty result is fetched again on every read.
            If ViewState("pid") = "" Then
                ViewState("pid") = ModularService.GetPid(Me.ProgID)
            End If
            Return ViewState("pid")
        End Get
    End Property
    Public WriteOnly Property btndis() As Object
        Set(ByVal Value As Object)
            _btndis = Value
        End Set
    End Property
    Protected WithEvents btnquery As System.Web.UI.WebControls.ImageButton
    Protected WithEvents pgname As System.Web.UI.WebControls.Label




    Protected WithEvents msg1 As System.Web.UI.WebControls.Label

    Protected WithEvents buttonclick As System.Web.UI.WebControls.TextBox
    Protected WithEvents InputTable As System.Web.UI.WebControls.Table

    Public Sub ShowMessage(ByVal msgNO As String, Optional ByVal otherMsg As String = "")
        ' The message text is looked up by number and shown in msg1. It replaces anything set
        ' through MsgBox.
        msg1.Text = Message.iMessage.GetMessage(msgNO, otherMsg)
    End Sub
End Class
