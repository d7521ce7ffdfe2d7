Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Web
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Namespace UI.WebControls

    ''' <summary>
    ''' 主檔表單工具列: 新增/存檔/刪除 DataContainer 中以欄位名稱為 ID 的控制項所組成的一筆資料,
    ''' 資料表由 DataSchema(gid) 取得, 經 DbSelector.GetDbProcess() 存取。
    ''' </summary>
    Public Class iMasterFormToolBar
        Inherits iToolBar

        ''' <summary>
        ''' Nothing until the page sets it. QueryAction, PasteQueryString, SaveAction and
        ''' DeleteAction all pass it on, and Load treats Nothing as a page that reads and writes its
        ''' own data.
        ''' </summary>
        Private _DataContainer As iPanel

        ''' <summary>
        ''' 資料容器, 每次請求都要設定
        ''' </summary>
        <Browsable(False)> _
        Public Property DataContainer() As iPanel
            Get
                Return _DataContainer
            End Get
            Set(ByVal value As iPanel)
                _DataContainer = value
            End Set
        End Property

        <Category("AccessRight")> _
        Public Property IsQuery() As Boolean
            Get
                ' Reads, through GetFlag, the same ViewState key that the setter writes.
                Return GetFlag("_IsQuery")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsQuery") = value
            End Set
        End Property

        <Category("AccessRight")> _
        Public Property IsAddNew() As Boolean
            Get
                Return GetFlag("_IsAddNew")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsAddNew") = value
            End Set
        End Property

        <Category("AccessRight")> _
        Public Property IsEdit() As Boolean
            Get
                Return GetFlag("_IsEdit")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsEdit") = value
            End Set
        End Property

        <Category("AccessRight")> _
        Public Property IsDelete() As Boolean
            Get
                Return GetFlag("_IsDelete")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsDelete") = value
            End Set
        End Property

        ''' <summary>
        ''' 權限: 設定時把查詢/新增/修改/刪除權限帶到按鈕
        ''' </summary>
        <Browsable(False)> _
        Public Overridable Property ButtonsRight() As Belneren.Web.Access.AccessWork
            Get
                If ViewState("_ButtonsRight") Is Nothing Then Return Nothing
                ' A new AccessWork is built from the stored RightString on each read; the getter
                ' gives Nothing if rights were never set.
                Return New Belneren.Web.Access.AccessWork(ViewState("_ButtonsRight"))
            End Get
            Set(ByVal value As Belneren.Web.Access.AccessWork)
                ' The four rights are also stored as separate flags, so the Is properties work
                ' without building AccessWork again. SetUserRight applies them to the buttons at
                ' once, and PreRender applies them again.
                ViewState("_ButtonsRight") = value.RightString
                IsQuery = value.IsQuery
                IsAddNew = value.IsAddNew
                IsEdit = value.IsEdit
                IsDelete = value.IsDelete
                SetUserRight()
            End Set
        End Property

        ''' <summary>
        ''' 表頭傳給表身的鍵值
        ''' </summary>
        <Browsable(False)> _
        Public Property Head2Body() As NameValueCollection
            Get
                ' Gives Nothing until set; LoadBody then adds no keys.
                Return ViewState("_Head2Body")
            End Get
            Set(ByVal value As NameValueCollection)
                ViewState("_Head2Body") = value
            End Set
        End Property

        Private Sub iMasterFormToolBar_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
            ' The toolbar order is New, Save, Delete, Help, Close. SetUserRight switches items by
            ' the ids "New", "Save" and "Del".
            mItems.Add(NewItem(New ItemNew))
            mItems.Add(NewItem(New ItemSave))
            mItems.Add(NewItem(New ItemDelete))
            mItems.Add(New ItemHelp)
            mItems.Add(New ItemClose)
        End Sub

        Private Sub iMasterFormToolBar_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
            ' Applies the rights again at PreRender, so PgMode changes made during the request,
            ' for example Edit set by QueryAction, decide which buttons are enabled.
            SetUserRight()
        End Sub

        ''' <summary>
        ''' 依權限與頁面模式設定按鈕: 新增模式存檔需新增權限, 修改模式需修改權限, 刪除只在修改模式
        ''' </summary>
        Public Sub SetUserRight()
            SetItemEnabled("New", IsAddNew)
            ' Example: with the add right but not the edit right, Save is enabled in Add mode and
            ' disabled once the record is in Edit mode. In NoSet or any other mode, Save is
            ' disabled.
            Select Case PgMode
                Case PageMode.Add
                    SetItemEnabled("Save", IsAddNew)
                Case PageMode.Edit
                    SetItemEnabled("Save", IsEdit)
                Case Else
                    SetItemEnabled("Save", False)
            End Select
            ' Delete needs both the delete right and Edit mode, so a new record that has not been
            ' saved cannot be deleted.
            SetItemEnabled("Del", IsDelete And PgMode = PageMode.Edit)
        End Sub

        ''' <summary>
        ''' npg=newload: 新增模式, 把網址參數貼到同名控制項; 否則依網址參數的主鍵讀入資料
        ''' </summary>
        Public Overridable Sub QueryAction()
            Dim Request As HttpRequest = HttpContext.Current.Request
            ' Only the exact value "newload" switches to paste mode.
            If Request.QueryString("npg") = "newload" Then
                PasteQueryString()
            Else
                Try
                    ' db_Query fills DataContainer from the query-string keys. An empty second
                    ' collection is treated as no row found, and the No_Data_Found message is
                    ' shown with PageMode.Add.
                    Dim params() As NameValueCollection = DbSelector.GetDbProcess().db_Query(DataContainer, DataSchema, Request.QueryString)
                    If params(1).Count = 0 Then
                        MsgBox(iMessage.GetString("No_Data_Found"), PageMode.Add)
                    Else
                        PgMode = PageMode.Edit
                    End If
                Catch ex As Exception
                    ' On an exception only the message is shown, and PgMode stays as it was.
                    MsgBox(ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' 新增模式, 把網址參數貼到同名控制項
        ''' </summary>
        Private Sub PasteQueryString()
            Dim Request As HttpRequest = HttpContext.Current.Request
            PgMode = PageMode.Add
            For Each key As String In Request.QueryString.Keys
                ' A query-string part without "=" has a Nothing key in HttpRequest.QueryString, so
                ' it is skipped.
                If key IsNot Nothing Then
                    ' Only controls that DataContainer.FindControl finds and that implement
                    ' iWebControl get a value; other keys, npg included, are ignored. Example:
                    ' ?npg=newload&CustNo=A01 sets CustNo to "A01".
                    Dim ctl As iWebControl = TryCast(DataContainer.FindControl(key), iWebControl)
                    If ctl IsNot Nothing Then ctl.iValue = Request.QueryString(key)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 頁面沒有呼叫 QueryAction 時, npg=newload 的第一次載入也是新增模式;
        ''' 沒有 DataContainer 的頁面(自己讀寫資料, 如設計器以 iXmlProcess)其他的第一次載入是修改模式
        ''' </summary>
        Private Sub iMasterFormToolBar_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' Acts only on the first load and only while no mode is set. A page that called
            ' QueryAction in its own Load, which runs before the controls' Load, keeps that mode.
            If Page.IsPostBack OrElse PgMode <> PageMode.NoSet Then Return
            If HttpContext.Current.Request.QueryString("npg") = "newload" Then
                ' With a container the values are pasted, which also sets Add mode; without a
                ' container only the mode is set.
                If DataContainer IsNot Nothing Then PasteQueryString() Else PgMode = PageMode.Add
            ElseIf DataContainer Is Nothing Then
                ' With a container and no newload the mode stays NoSet, and Save stays disabled
                ' until QueryAction runs.
                PgMode = PageMode.Edit
            End If
        End Sub

        ''' <summary>
        ''' 預設的存檔/新增/刪除/查詢動作
        ''' </summary>
        Public Overridable Sub BtnClick()
            ' Button ids not listed here do nothing.
            Select Case ButtonID
                Case iButtonID.Save
                    SaveAction()
                Case iButtonID.ConfirmDel
                    DeleteAction()
                Case iButtonID.AddNew
                    NewLoad()
                Case iButtonID.Query
                    QueryAction()
            End Select
        End Sub

        Protected Overrides Sub DefaultClick()
            ' The base default click is routed to the overridable BtnClick, so a subclass changes
            ' the behaviour by overriding BtnClick.
            BtnClick()
        End Sub

        ''' <summary>
        ''' 存檔: 新增模式 db_Insert, 修改模式 db_Update, 之後存頁面上編輯表格(iEditGridView)的明細
        ''' </summary>
        Protected Function SaveAction() As Boolean
            Try
                If PgMode = PageMode.Add Then
                    DbSelector.GetDbProcess().db_Insert(DataContainer, DataSchema)
                ElseIf PgMode = PageMode.Edit Then
                    DbSelector.GetDbProcess().db_Update(DataContainer, DataSchema)
                Else
                    ' In NoSet mode nothing is written and False is returned without a message.
                    Return False
                End If
                ' The details are saved after the master row is written. If SaveAll throws, the
                ' catch below shows the error, and the master write has already happened.
                If Page IsNot Nothing Then iEditGridView.SaveAll(Page)
                MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)
                Return True
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
        End Function

        Protected Function DeleteAction() As Boolean
            Try
                ' Deletes the record that DataContainer's controls describe, in the DataSchema
                ' table.
                DbSelector.GetDbProcess().db_Delete(DataContainer, DataSchema)
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
            ' The page is reopened for a new record only after a successful delete; a failure
            ' leaves the page as it was.
            NewLoad()
            Return True
        End Function

        ''' <summary>
        ''' 重新開啟本頁為空白新增畫面
        ''' </summary>
        Protected Overridable Sub NewLoad()
            PgMode = PageMode.Add
            ' endResponse False lets the rest of the request run after the redirect is set. The
            ' new URL keeps the path, drops the old query string and adds npg=newload.
            HttpContext.Current.Response.Redirect(HttpContext.Current.Request.Path & "?npg=newload", False)
        End Sub

        ''' <summary>
        ''' 以 Head2Body 的鍵值重新載入表身框架(bodyform/bodygrid): 表身表單以 npg=newload 開啟, 表身格線的 npg 取 Head2Body("npg")
        ''' (路徑以本頁所在資料夾解析: 框架屬於上層容器頁)
        ''' </summary>
        Public Sub LoadBody()
            Dim keys As String = "", npg As String = ""
            If Head2Body IsNot Nothing Then
                For Each key As String In Head2Body.Keys
                    ' npg is taken out and used on its own. The other pairs become "&key=value"
                    ' with the value URL-encoded; the key is not encoded.
                    If key = "npg" Then npg = Head2Body(key) Else keys &= "&" & key & "=" & HttpUtility.UrlEncode(Head2Body(key))
                Next
            End If
            Dim script As String = ""
            For Each formtype As String In New String() {"bf", "bg"}
                For Each gid As String In ModularService.GetGids(ProgramID, formtype)
                    Dim frame As String = IIf(formtype = "bf", "bodyform", "bodygrid")
                    ' Example: Head2Body {OrderNo "A 1", npg "edit"} with grid gid "ordbg" sets
                    ' bodygrid's src to the resolved ordbg.aspx?npg=edit&OrderNo=A+1. The bodyform
                    ' frame always gets npg=newload. A frame missing in the parent document is
                    ' skipped.
                    script &= "var f=parent.document.getElementById('" & frame & "');if(f){f.src='" & Page.ResolveUrl(gid & ".aspx") & "?npg=" & IIf(formtype = "bf", "newload", npg) & keys & "';}" & vbCrLf
                    ' Exit For takes only the first gid of each form type.
                    Exit For
                Next
            Next
            If script <> "" Then
                ' Registered only when some frame script was built. The key ClientID & "_LoadBody"
                ' means that repeated calls in one request register the script once.
                Page.ClientScript.RegisterStartupScript(GetType(iToolBar), Me.ClientID & "_LoadBody", script, True)
            End If
        End Sub

    End Class

End Namespace
