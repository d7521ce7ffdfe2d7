Imports System.ComponentModel
Imports System.Web

Namespace UI.WebControls

    ''' <summary>
    ''' 表身表單工具列: 與主檔表單相同, 權限取表身新增/存檔/刪除; 存檔/刪除後可重新整理表頭
    ''' </summary>
    Public Class iDetailFormToolBar
        Inherits iMasterFormToolBar

        ''' <summary>
        ''' Hidden from the designer; the base setter runs first, then the detail rights replace the
        ''' add, edit and delete flags, and SetUserRight applies them again.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ButtonsRight() As Belneren.Web.Access.AccessWork
            Get
                Return MyBase.ButtonsRight
            End Get
            Set(ByVal value As Belneren.Web.Access.AccessWork)
                MyBase.ButtonsRight = value
                IsAddNew = value.IsAddDetail
                IsEdit = value.IsSaveDetail
                IsDelete = value.IsDeleteDetail
                SetUserRight()
            End Set
        End Property

        ''' <summary>
        ''' 表身資料表(畫面元素)的 ID
        ''' </summary>
        Public Property BodyFormID() As String
            Get
                Return CStr(ViewState("_BodyFormID"))
            End Get
            Set(ByVal value As String)
                ViewState("_BodyFormID") = value
            End Set
        End Property

        ''' <summary>
        ''' 存檔/刪除成功後重新整理表頭
        ''' </summary>
        Public Property RefreshHead() As Boolean
            Get
                If ViewState("_RefreshHead") Is Nothing Then Return False
                ' The stored Object is converted implicitly to Boolean.
                Return ViewState("_RefreshHead")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_RefreshHead") = value
            End Set
        End Property

        Protected Overrides Sub DefaultClick()
            ' Every default button action goes through btnclick.
            btnclick()
        End Sub

        ''' <summary>
        ''' 預設動作(呼叫端以 btnclick 呼叫)
        ''' </summary>
        Public Sub btnclick()
            ' done stays False for AddNew and Query, so the head reloads only after SaveAction or
            ' DeleteAction returns True with RefreshHead on.
            Dim done As Boolean = False
            Select Case ButtonID
                Case iButtonID.Save
                    done = SaveAction()
                Case iButtonID.ConfirmDel
                    done = DeleteAction()
                Case iButtonID.AddNew
                    NewLoad()
                Case iButtonID.Query
                    QueryAction()
            End Select
            If done And RefreshHead Then LoadHead()
        End Sub

        ''' <summary>
        ''' 重新載入表頭(容器的 headform 框架, 以它自己的網址; 表頭再以 LoadBody 把鍵值交給表身)
        ''' </summary>
        Public Sub LoadHead()
            ' An empty otherwise adds no branch, so outside a frame set nothing happens.
            LoadHead("")
        End Sub

        Private Sub LoadHead(ByVal otherwise As String)
            ' Keyed by ClientID, so each toolbar registers at most one reload; the head frame
            ' reloads with its own address, and otherwise runs only when there is no parent frame
            ' named headform.
            Page.ClientScript.RegisterStartupScript(GetType(iToolBar), Me.ClientID & "_LoadHead", "if(parent!=window&&parent.frames['headform']){parent.frames['headform'].location.href=parent.frames['headform'].location.href;}" & otherwise, True)
        End Sub

        ''' <summary>
        ''' 新增與刪除後的空白表身: 要重新整理表頭時不轉址(轉址會丟掉表頭的鍵值, 回應中的腳本也不會執行),
        ''' 而是重新載入表頭, 表頭的 LoadBody 以它的鍵值開啟空白表身並重新整理表身格線; 不在容器中時照舊開啟本頁的新增畫面
        ''' </summary>
        Protected Overrides Sub NewLoad()
            ' Without RefreshHead, the base redirect behaviour applies.
            If Not RefreshHead Then
                MyBase.NewLoad()
                Return
            End If
            PgMode = PageMode.Add
            ' Outside a frame set the page opens itself in new mode, e.g. Path "/app/Detail.aspx"
            ' becomes "/app/Detail.aspx?npg=newload"; the current query string is not kept.
            LoadHead("else{location.href='" & HttpContext.Current.Request.Path & "?npg=newload';}")
        End Sub

    End Class

End Namespace
