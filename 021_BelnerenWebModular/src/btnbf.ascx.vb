' Drives the buttons of a body form that edits one record held in a Panel given through
' DataContainer. DataSchema, kept in ViewState, yields ProgID and then Projectid through
' ModularService. On the first request, npg=newload switches to Add mode and pushes each
' query-string value into the panel control of the same ID. Any other first request registers a
' script that shows the parent's body form. Each load applies user rights, then records and clears
' the pressed-button code. btnclick dispatches "upd" to fupdate and "yes" to fdeleteall, fquery
' loads a record and switches to Edit, and every result goes through MsgBox, which shows text in
' msg2 and sets PGmode.
Imports System.Drawing
Public MustInherit Class btnbf
    Inherits System.Web.UI.UserControl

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

    ''' <summary>
    ''' Target of every FindControl and database call; if it is never assigned, each query-string
    ''' lookup at load fails into the empty Catch.
    ''' </summary>
    Protected _Panel As System.Web.UI.WebControls.Panel
    Public WriteOnly Property DataContainer() As System.Web.UI.WebControls.Panel
        Set(ByVal value As System.Web.UI.WebControls.Panel)
            _Panel = value
        End Set
    End Property
    Public Property DataSchema() As String
        Get
            Return ViewState("DataSchema")
        End Get
        Set(ByVal Value As String)
            ViewState("DataSchema") = Value
        End Set
    End Property
    Public ReadOnly Property ProgID() As String
        Get
            ' Same lazy lookup as Projectid, derived from DataSchema, so DataSchema must be set
            ' before the first read.
            If ViewState("ProgID") = "" Then
                ViewState("ProgID") = ModularService.GetPgid(DataSchema)
            End If
            Return ViewState("ProgID")
        End Get
    End Property
    Public ReadOnly Property Projectid() As String
        Get
            If ViewState("Projectid") = "" Then
                ViewState("Projectid") = ModularService.GetPid(ProgID)
            End If
            Return ViewState("Projectid")
        End Get
    End Property
    ''' <summary>
    ''' Maps the last non-empty code saved by Page_Load: "upd" gives Save, "yes" gives ConfirmDel,
    ''' anything else gives None.
    ''' </summary>
    Public ReadOnly Property prebtnid() As ButtionID
        Get
            Dim _prego As String
            _prego = ViewState("prebtnid")
            If _prego = "upd" Then Return ButtionID.Save
            If _prego = "yes" Then Return ButtionID.ConfirmDel
            Return ButtionID.None
        End Get
    End Property
    Public ReadOnly Property btnid() As ButtionID
        Get
            If buttonclick.Text = "upd" Then Return ButtionID.Save
            If buttonclick.Text = "yes" Then Return ButtionID.ConfirmDel
            Return ButtionID.None
        End Get
    End Property
    ''' <summary>
    ''' Default permission string for SetUserRight; it is not kept in ViewState.
    ''' </summary>
    Protected _btndis As String
    Public WriteOnly Property btnEnable() As Object
        Set(ByVal Value As Object)
            _btndis = Value
        End Set
    End Property

    ''' <summary>
    ''' An unset entry reads as Nothing, which converts to 0, that is NoSet. The setter ignores
    ''' NoSet, so a call such as MsgBox(text, NoSet) leaves an Add or Edit mode in place.
    ''' </summary>
    Public Property PGmode() As Belneren.Web.PageMode
        Get
            Return ViewState("mode")
        End Get
        Set(ByVal Value As Belneren.Web.PageMode)
            If Value <> Belneren.Web.PageMode.NoSet Then
                ViewState("mode") = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A plain field, so it starts empty on each request and changes only when fquery assigns the
    ''' second collection from db_Query.
    ''' </summary>
    Private _OriginalData As New Collections.Specialized.NameValueCollection
    Public ReadOnly Property OriginalData() As Collections.Specialized.NameValueCollection
        Get
            Return _OriginalData
        End Get
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim x, jscript As String
        If Not IsPostBack Then
            'Set up Control's value according to query string
            If Request.QueryString("npg") = "newload" Then
                PGmode = Belneren.Web.PageMode.Add

                Dim fp As System.Web.UI.Control
                ' Every key is tried as a control ID, npg and gid included; a key with no matching
                ' control or no ivalue property throws and is skipped.
                For Each x In Request.QueryString.Keys
                    Try
                        fp = _Panel.FindControl(x)
                        ' Late-bound set of the control's ivalue property, so any control type
                        ' that exposes ivalue can be filled.
                        CallByName(fp, "ivalue", CallType.Set, Request.QueryString(x))
                    Catch ex As Exception

                    End Try
                Next
            Else
                ' For first requests other than newload, the script shows the parent frame's
                ' bodyformDiv and hides bodygridDiv.
                jscript = "<script languge='javascript'>" & vbCrLf
                jscript &= "parent.bodyformDiv.style.display='block';" & vbCrLf
                jscript &= "parent.bodygridDiv.style.display='none';" & vbCrLf
                jscript &= "</script>" & vbCrLf
                Page.RegisterStartupScript("ShowBodyForm", jscript)
            End If
        End If

        ' Rights are reapplied on every request, postbacks included.
        SetUserRight()
        If buttonclick.Text <> "" Then
            ViewState("prebtnid") = buttonclick.Text
        End If
        buttonclick.Text = ""
    End Sub
    Private Sub SetUserRight()
        Dim iuf As New iUserRightFunctions
        Dim _arg As String
        '取得使用者設定的btndis 值
        _arg = iuf.SetUserRight("btnbf", Belneren.Web.Business.Business.Userid, ProgID, _btndis, DataSchema)

        '將設定的btndis值存在ViewState 中, 以便_Postback 時, 再 do_btndis(_arg) 一次
        ViewState("_arg") = _arg
        do_btndis(_arg)
    End Sub

    ''' <summary>
    ''' Dispatches on buttonclick's current text; an empty or unknown code does nothing.
    ''' </summary>
    Public Sub btnclick()
        Dim id As String
        id = buttonclick.Text
        Select Case id
            Case "upd"
                fupdate()
            Case "yes"
                fdeleteall()
        End Select
    End Sub

    ''' <summary>
    ''' The text goes to msg2 only when FieldId is empty; the mode is then passed through PGmode, so
    ''' NoSet keeps the current mode.
    ''' </summary>
    Public Sub MsgBox(ByVal inmsg As String, ByVal inmode As Belneren.Web.PageMode, Optional ByVal FieldId As String = "")
        '當產生錯誤, 此_Panel 上之Text 所回覆之pgmode 別保留, 只顯示msg
        If Not FieldId = "" Then
        Else
            msg2.Text = inmsg
        End If
        PGmode = inmode

    End Sub
    Public Sub ShowMessage(ByVal msgNO As String, Optional ByVal InMode As PageMode = PageMode.NoSet, Optional ByVal FieldId As String = "", Optional ByVal otherMsg As String = "")
        ' Resolves the message number through iMessage.GetMessage, passing otherMsg along.
        MsgBox(Belneren.Web.Message.iMessage.GetMessage(msgNO, otherMsg), InMode, FieldId)
    End Sub

    '依據Q會員權限設定,將按鈕disable
    Protected Sub do_btndis(ByVal indisstr As String)
        ' indisstr 字串的第1個char:'1':btninsert可用 '0':btninsert不可用
        ' indisstr 字串的4個char:'1':btndelete可用 '0':bt... 不可用
        ' indisstr 字串的5個char:'1':btngrid可用 '0':btngrid不可用

        Dim jScript As String
        ' Client-only buttons are toggled through this script, while btnupdate and btnyes are set
        ' on the server. The second character controls btnupdate, and the third is not read. For
        ' example, "10101" leaves btninsert and btngrid enabled and disables btnupdate, btndel and
        ' btnyes.
        jScript = "<script language='javascript'>" & vbCrLf

        If Mid(indisstr, 1, 1) = "0" Then
            jScript &= "document.all.btninsert.disabled=true;" & vbCrLf
        Else
            jScript &= "document.all.btninsert.disabled=false;" & vbCrLf
        End If

        If Mid(indisstr, 2, 1) = "0" Then
            btnupdate.Enabled = False
        Else
            btnupdate.Enabled = True
        End If

        If Mid(indisstr, 4, 1) = "0" Then
            '如果 btndel 為假, btngrid 不度隨之disable
            jScript &= "document.all.btndel.disabled=true;" & vbCrLf
            btnyes.Enabled = False
        Else
            jScript &= "document.all.btndel.disabled=false;" & vbCrLf
            btnyes.Enabled = True
        End If

        If Mid(indisstr, 5, 1) = "0" Then
            jScript &= "document.all.btngrid.disabled=true;" & vbCrLf
        Else
            jScript &= "document.all.btngrid.disabled=false;" & vbCrLf
        End If

        jScript &= "</script>" & vbCrLf
        ' Registered under the "btnDisable" key, so the script is added once per page.
        Page.RegisterStartupScript("btnDisable", jScript)
    End Sub

    Public Sub fquery()
        Dim _DBservice As ModularDB = ModularService.GetDbService()
        Try
            Dim params() As Collections.Specialized.NameValueCollection
            ' Element 0 of the result supplies the where string kept in ViewState, and element 1
            ' becomes the original data.
            params = _DBservice.db_Query(_Panel, DataSchema, Request.QueryString)
            ViewState("wherestring") = params(0)("wherestring")
            _OriginalData = params(1)
            ' On success the control shows message 0021 and switches to Edit; on failure it passes
            ' NoSet, so the previous mode stays.
            MsgBox(Belneren.Web.Message.iMessage.GetMessage("0021", ""), Belneren.Web.PageMode.Edit)
        Catch ex As Exception
            MsgBox(ex.Message, Belneren.Web.PageMode.NoSet)
        End Try
    End Sub

    Protected Sub fupdate()
        Dim _DBservice As ModularDB = ModularService.GetDbService()
        ' Edit is checked before Add on purpose. A successful insert sets Edit, and if the Add
        ' check came first, the same click would then run the update branch too. In NoSet mode
        ' neither branch runs.
        If PGmode = Belneren.Web.PageMode.Edit Then
            Try
                _DBservice.db_Update(_Panel, DataSchema)
                ShowMessage("0015", Belneren.Web.PageMode.Edit)
            Catch ex As Exception
                MsgBox(ex.Message, Belneren.Web.PageMode.Edit)
            End Try
        End If
        If PGmode = Belneren.Web.PageMode.Add Then
            Try
                _DBservice.db_Insert(_Panel, DataSchema)
                ShowMessage("0015", Belneren.Web.PageMode.Edit)
            Catch ex As Exception
                ' A failed insert keeps Add mode, so the next save tries the insert again.
                MsgBox(ex.Message, Belneren.Web.PageMode.Add)
            End Try
        End If
    End Sub

    Protected Sub fdeleteall()
        Dim _DBservice As ModularDB = ModularService.GetDbService()
        Try
            _DBservice.db_Delete(_Panel, DataSchema)
            ShowMessage("0003")
            ' Moves to the schema's own page with npg=newload, which reloads it empty in Add mode.
            Server.Transfer(DataSchema + ".aspx?npg=newload")
        Catch ex As System.Threading.ThreadAbortException
            ' The transfer ends the request by aborting its thread: no failure of the delete.
            Throw
        Catch ex As Exception
            ' Other errors show their text, and the mode is left unchanged.
            MsgBox(ex.Message, Belneren.Web.PageMode.NoSet)
        End Try
    End Sub

End Class
