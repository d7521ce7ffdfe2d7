Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Namespace UI.WebControls

    ''' <summary>
    ''' 工具列: mItems 為子類別於 Init 建立的內建按鈕, Items 為頁面加入的按鈕。
    ''' 按下按鈕時以按鈕的 Tag 回傳(__doPostBack), RaisePostBackEvent 設定 Tag 並引發 ToolBarClick。
    ''' </summary>
    <ParseChildren(True), PersistChildren(False)> _
    <Designer(GetType(Belneren.Web.UI.Design.WebControls.iToolBarDesigner))> _
    Public Class iToolBar
        Inherits WebControl
        Implements IPostBackEventHandler

        ''' <summary>
        ''' This is raised from RaisePostBackEvent after Tag is set. When no handler is attached,
        ''' OnToolBarClick runs DefaultClick instead.
        ''' </summary>
        Public Event ToolBarClick As EventHandler

        ''' <summary>
        ''' Both collections are created with the control and are not kept in ViewState. Built-in
        ''' buttons must be added again on every request, as subclasses do in Init, while Items is
        ''' filled from markup parsing.
        ''' </summary>
        Private _mItems As New iToolBarItemCollection
        Private _Items As New iToolBarItemCollection
        ''' <summary>
        ''' _Message lasts only for the current request, so MsgBox must be called again on each
        ''' request to show it.
        ''' </summary>
        Private _Message As String = ""

        Public Sub New()
            ' The root tag is a <table>; RenderContents writes the rows inside it.
            MyBase.New(HtmlTextWriterTag.Table)
        End Sub

        ''' <summary>
        ''' 內建按鈕(由工具列自己建立)
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property mItems() As iToolBarItemCollection
            Get
                Return _mItems
            End Get
        End Property

        ''' <summary>
        ''' 頁面加入的按鈕
        ''' </summary>
        <PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        <Editor(GetType(iToolBarItemsEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public ReadOnly Property Items() As iToolBarItemCollection
            Get
                Return _Items
            End Get
        End Property

        ''' <summary>
        ''' 回傳之按鈕 Tag
        ''' </summary>
        <Browsable(False)> _
        Public Overridable Property Tag() As String
            Get
                ' Tag is kept in ViewState, so on a later postback that did not come from the
                ' toolbar it still holds the last clicked button's Tag.
                Return CStr(ViewState("Tag"))
            End Get
            Set(ByVal value As String)
                ViewState("Tag") = value
            End Set
        End Property

        ''' <summary>
        ''' 由 Tag 得到按鈕的 ID
        ''' </summary>
        <Browsable(False)> _
        Public Overridable ReadOnly Property ButtonID() As iButtonID
            Get
                ' Matching ignores case through LCase, and an unset Tag matches no case and yields
                ' None. Several tags share an ID: del and delete give ConfirmDel; execute, run and
                ' go give Run; export and excel give ExportExcel.
                Select Case LCase(Tag)
                    Case "query"
                        Return iButtonID.Query
                    Case "save"
                        Return iButtonID.Save
                    Case "del", "delete"
                        Return iButtonID.ConfirmDel
                    Case "new"
                        Return iButtonID.AddNew
                    Case "execute", "run"
                        Return iButtonID.Run
                    Case "first"
                        Return iButtonID.FirstPage
                    Case "pre"
                        Return iButtonID.PreviousPage
                    Case "next"
                        Return iButtonID.NextPage
                    Case "last"
                        Return iButtonID.LastPage
                    Case "go"
                        Return iButtonID.Run
                    Case "print"
                        Return iButtonID.Print
                    Case "export", "excel"
                        Return iButtonID.ExportExcel
                    Case "pdf"
                        Return iButtonID.ExportPDF
                    Case "word"
                        Return iButtonID.ExportWord
                    Case "copy"
                        Return iButtonID.Copy
                    Case Else
                        Return iButtonID.None
                End Select
            End Get
        End Property

        ''' <summary>
        ''' 用戶端按鈕處理函式名稱, 以 fn('Tag') 呼叫(AutoPostBack 為 False 的按鈕)
        ''' </summary>
        Public Property Click() As String
            Get
                ' Click is used only for items whose AutoPostBack is False; for example, Click
                ' "onBtn" on an item tagged print gives onBtn('print').
                Return CStr(ViewState("Click"))
            End Get
            Set(ByVal value As String)
                ViewState("Click") = value
            End Set
        End Property

        ''' <summary>
        ''' When True, every image item gets its title under the image; ImageTitle items show it
        ''' either way.
        ''' </summary>
        Public Property DisplayTitle() As Boolean
            Get
                If ViewState("DisplayTitle") Is Nothing Then Return False
                Return ViewState("DisplayTitle")
            End Get
            Set(ByVal value As Boolean)
                ViewState("DisplayTitle") = value
            End Set
        End Property

        ''' <summary>
        ''' Horizontal, the default, puts all cells in one row; Vertical gives each cell its own
        ''' row.
        ''' </summary>
        Public Property RepeatDirection() As RepeatDirection
            Get
                If ViewState("RepeatDirection") Is Nothing Then Return RepeatDirection.Horizontal
                Return ViewState("RepeatDirection")
            End Get
            Set(ByVal value As RepeatDirection)
                ViewState("RepeatDirection") = value
            End Set
        End Property

        ''' <summary>
        ''' 顯示程式代號/使用者代號
        ''' </summary>
        Public Property DisplaySession() As Boolean
            Get
                ' When True, RenderContents adds the ButtonClass.GetSession cell after the buttons
                ' and before the message.
                If ViewState("DisplaySession") Is Nothing Then Return False
                Return ViewState("DisplaySession")
            End Get
            Set(ByVal value As Boolean)
                ViewState("DisplaySession") = value
            End Set
        End Property

        ''' <summary>
        ''' apfield/apmodelg 的 gid
        ''' </summary>
        Public Property DataSchema() As String
            Get
                Return CStr(ViewState("DataSchema"))
            End Get
            Set(ByVal value As String)
                ViewState("DataSchema") = value
            End Set
        End Property

        ''' <summary>
        ''' 程式代號, 未設定時由 DataSchema 取得
        ''' </summary>
        Public Property ProgramID() As String
            Get
                ' When unset and DataSchema is given, ModularService.GetPgid is called and its
                ' result cached in ViewState, so later reads and postbacks skip the lookup.
                If CStr(ViewState("ProgramID")) = "" AndAlso DataSchema <> "" Then
                    ViewState("ProgramID") = ModularService.GetPgid(DataSchema)
                End If
                Return CStr(ViewState("ProgramID"))
            End Get
            Set(ByVal value As String)
                ViewState("ProgramID") = value
            End Set
        End Property

        Public Property ProjectID() As String
            Get
                ' This chains through ProgramID, so one read can run both lookups, DataSchema to
                ' ProgramID and then ProgramID to ProjectID, caching each result.
                If CStr(ViewState("ProjectID")) = "" AndAlso ProgramID <> "" Then
                    ViewState("ProjectID") = ModularService.GetPid(ProgramID)
                End If
                Return CStr(ViewState("ProjectID"))
            End Get
            Set(ByVal value As String)
                ViewState("ProjectID") = value
            End Set
        End Property

        Public Property UserID() As String
            Get
                Return CStr(ViewState("UserID"))
            End Get
            Set(ByVal value As String)
                ViewState("UserID") = value
            End Set
        End Property

        Public Property IsDisplay() As Boolean
            Get
                If ViewState("IsDisplay") Is Nothing Then Return False
                Return ViewState("IsDisplay")
            End Get
            Set(ByVal value As Boolean)
                ViewState("IsDisplay") = value
            End Set
        End Property

        ''' <summary>
        ''' 頁面模式, 跨回傳保留
        ''' </summary>
        <Browsable(False)> _
        Public Property PgMode() As PageMode
            Get
                ' The mode lasts across postbacks and reads as NoSet until set.
                If ViewState("PgMode") Is Nothing Then Return PageMode.NoSet
                Return ViewState("PgMode")
            End Get
            Set(ByVal value As PageMode)
                ViewState("PgMode") = value
            End Set
        End Property

        ''' <summary>
        ''' 顯示訊息; mode 不為 NoSet 時同時設定頁面模式
        ''' </summary>
        Public Overridable Sub MsgBox(ByVal msg As String, Optional ByVal mode As PageMode = PageMode.NoSet)
            ' The message is replaced even when empty, so MsgBox("") clears the message cell; the
            ' default mode NoSet leaves PgMode as it was.
            _Message = msg
            If mode <> PageMode.NoSet Then
                PgMode = mode
            End If
            If Page IsNot Nothing AndAlso msg <> "" Then
                ' Backslashes are doubled first so the backslashes added for quotes and line
                ' breaks are not doubled again, and vbCrLf is replaced before vbLf and vbCr so it
                ' becomes one \n, not two; for example, It's done becomes alert('It\'s done');.
                Dim script As String = "alert('" & Replace(Replace(Replace(Replace(Replace(msg, "\", "\\"), "'", "\'"), vbCrLf, "\n"), vbLf, "\n"), vbCr, "\n") & "');"
                ' ClientScriptManager registers a given type and key once, so only the first
                ' MsgBox alert of a request is sent. Without a Page, only the message cell shows
                ' the text.
                Page.ClientScript.RegisterStartupScript(GetType(iToolBar), Me.ClientID & "_MsgBox", script, True)
            End If
        End Sub

        Public Overridable Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            ' eventArgument is the item Tag that GetClickScript put into the postback reference.
            ' It is stored first so handlers can read Tag and ButtonID.
            Tag = eventArgument
            OnToolBarClick(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' 頁面沒有處理 ToolBarClick 時執行工具列的預設動作
        ''' </summary>
        Protected Overridable Sub OnToolBarClick(ByVal e As EventArgs)
            ' ToolBarClickEvent is the backing delegate VB generates for the event; Nothing means
            ' no handler is attached.
            If ToolBarClickEvent Is Nothing Then
                DefaultClick()
            Else
                RaiseEvent ToolBarClick(Me, e)
            End If
        End Sub

        ''' <summary>
        ''' 預設動作(表單工具列: 存檔/刪除/新增/查詢)
        ''' </summary>
        Protected Overridable Sub DefaultClick()
        End Sub

        ''' <summary>
        ''' 設定內建按鈕是否可用(沒有該按鈕時略過)
        ''' </summary>
        Protected Sub SetItemEnabled(ByVal _Tag As String, ByVal _Enabled As Boolean)
            ' Only mItems is searched, with case-insensitive matching. Every matching item is set,
            ' and an absent tag changes nothing.
            For Each item As iToolBarItem In mItems
                If LCase(item.Tag) = LCase(_Tag) Then item.Enabled = _Enabled
            Next
        End Sub

        ''' <summary>
        ''' 權限旗標存於 ViewState, 未設定時視為有權限
        ''' </summary>
        Protected Function GetFlag(ByVal key As String) As Boolean
            ' An absent key counts as granted; a stored value is returned as its Boolean.
            If ViewState(key) Is Nothing Then Return True
            Return ViewState(key)
        End Function

        ''' <summary>
        ''' 內建按鈕: AutoPostBack 的影像按鈕
        ''' </summary>
        Protected Function NewItem(ByVal _Item As iToolBarItem) As iToolBarItem
            ' The same item is returned, so the call can wrap a constructor inline inside
            ' mItems.Add.
            _Item.AutoPostBack = True
            Return _Item
        End Function

        ''' <summary>
        ''' 按鈕按下時的用戶端指令
        ''' </summary>
        Protected Overridable Function GetClickScript(ByVal item As iToolBarItem) As String
            ' There are three routes. AutoPostBack items post back to this control with their Tag;
            ' other items call the Click function when one is set; otherwise only close, help and
            ' return get built-in client actions.
            If item.AutoPostBack Then
                Dim postback As String
                If Page Is Nothing Then
                    ' Without a Page, the __doPostBack call is written by hand using UniqueID, the
                    ' same target and argument that RaisePostBackEvent receives.
                    postback = "__doPostBack('" & Me.UniqueID & "','" & item.Tag & "')"
                Else
                    ' GetPostBackEventReference returns the __doPostBack call with UniqueID as
                    ' target and Tag as argument.
                    postback = Page.ClientScript.GetPostBackEventReference(Me, item.Tag)
                End If
                Select Case LCase(item.Tag)
                    ' If BelnerenScript is not loaded, the postback goes ahead unchecked; if it is
                    ' loaded, a False from OnSubmit stops it.
                    Case "save", "query", "execute"
                        ' 送出前先作必填/格式檢查(Verify.js)
                        Return "if(typeof(BelnerenScript)=='undefined'||BelnerenScript.WebControls.OnSubmit()){" & postback & "}"
                    ' Only the exact tag del asks for confirmation; the text is btn_Del with
                    ' apostrophes escaped and "?" appended.
                    Case "del"
                        Return "if(confirm('" & Replace(iMessage.GetString("btn_Del"), "'", "\'") & "?')){" & postback & "}"
                    Case Else
                        Return postback
                End Select
            ElseIf Click <> "" Then
                ' A Click function takes precedence over the built-in close, help and return
                ' actions for items that do not post back.
                Return Click & "('" & item.Tag & "')"
            Else
                Select Case LCase(item.Tag)
                    Case "close"
                        ' A top-level window closes itself; inside a frame, top.closeDiv is called
                        ' instead.
                        Return "if(top==window){window.close()}else{top.closeDiv()}"
                    Case "help"
                        ' Reading ProjectID and ProgramID here may run the ModularService lookups.
                        Return "window.open('../help/help.aspx?pid=" & ProjectID & "&pgid=" & ProgramID & "','new','width=800,height=600,top=50,left=50,toolbar=0,location=0,status=0,menubar=0,scrollbars=1,resizable=yes')"
                    Case "return"
                        Return "history.back()"
                End Select
            End If
            ' Items with no route return "", and GetItemCell then sets no onclick.
            Return ""
        End Function

        ''' <summary>
        ''' 一個按鈕的儲存格: 影像/分隔/空白/文字框由工具列畫出, 其餘交給 iToolBarItem.iControl
        ''' </summary>
        Protected Overridable Function GetItemCell(ByVal item As iToolBarItem) As TableCell
            Dim cell As TableCell
            ' clickable stays True for image items and for cells from iControl under Case Else;
            ' separators, spaces, text boxes and dropdowns never get the toolbar's onclick.
            Dim clickable As Boolean = True
            Select Case item.ItemType
                Case ToolBarItemType.Image, ToolBarItemType.ImageTitle
                    cell = New TableCell
                    cell.HorizontalAlign = HorizontalAlign.Center
                    cell.Wrap = False
                    Dim img As New System.Web.UI.HtmlControls.HtmlImage
                    ' The image id joins ClientID and Tag, for example ClientID_save.
                    img.ID = Me.ClientID & "_" & item.Tag
                    img.Alt = item.Title
                    img.Attributes("title") = item.Title
                    img.Attributes("style") = "border:0"
                    ' Enabled images switch to DownImageUrl on mouse down and back to BackImageUrl
                    ' on mouse up or out; disabled ones show DisabledImageUrl with no pointer
                    ' cursor.
                    If item.Enabled Then
                        img.Src = item.BackImageUrl
                        If item.DownImageUrl <> "" Then img.Attributes("onmousedown") = "this.src='" & item.DownImageUrl & "'"
                        img.Attributes("onmouseup") = "this.src='" & item.BackImageUrl & "'"
                        img.Attributes("onmouseout") = "this.src='" & item.BackImageUrl & "'"
                        cell.Style.Add("cursor", "pointer")
                    Else
                        img.Src = item.DisabledImageUrl
                        img.Attributes("disabled") = "disabled"
                    End If
                    cell.Controls.Add(img)
                    If DisplayTitle Or item.ItemType = ToolBarItemType.ImageTitle Then
                        cell.Controls.Add(New LiteralControl("<br />" & item.Title))
                    End If
                Case ToolBarItemType.Separator
                    cell = New TableCell
                    cell.Style.Add("border", "1px inset")
                    ' A 1-pixel cell with an inset border draws the separator line.
                    cell.Width = Unit.Pixel(1)
                    clickable = False
                Case ToolBarItemType.Space
                    cell = New TableCell
                    cell.Width = Unit.Pixel(20)
                    clickable = False
                Case ToolBarItemType.TextBox
                    ' 文字框以 ClientID_Tag 為 name 回傳, Request(ClientID & "_" & Tag) 可讀回其值
                    cell = New TableCell
                    Dim name As String = Me.ClientID & "_" & item.Tag
                    Dim value As String = ""
                    ' The value is read back from the posted form under the same name, so typed
                    ' text is kept across postbacks without ViewState; outside an HTTP request it
                    ' starts empty.
                    If HttpContext.Current IsNot Nothing Then value = HttpContext.Current.Request.Form(name)
                    cell.Text = "<input type=""text"" id=""" & name & """ name=""" & name & """ value=""" & HttpUtility.HtmlAttributeEncode(value) & """ style=""width:" & item.Width.ToString & """" & IIf(item.Enabled, "", " disabled=""disabled""") & " />"
                    clickable = False
                Case ToolBarItemType.DropDown
                    ' The dropdown cell comes entirely from the item's iControl, and the toolbar
                    ' adds no onclick to it.
                    cell = item.iControl(Me)
                    clickable = False
                Case Else
                    cell = item.iControl(Me)
            End Select
            ' onclick is set only when the item is enabled and GetClickScript returned a script.
            cell.Enabled = item.Enabled
            If clickable And item.Enabled Then
                Dim script As String = GetClickScript(item)
                If script <> "" Then cell.Attributes("onclick") = script
            End If
            Return cell
        End Function

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            ' The table's own attributes are added after the base WebControl attributes.
            writer.AddAttribute(HtmlTextWriterAttribute.Cellpadding, "0")
            writer.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0")
            writer.AddAttribute(HtmlTextWriterAttribute.Border, "0")
            ' 必填/格式檢查由各按鈕自己決定(GetClickScript), Verify.js 的 __doPostBack 不再檢查一次
            writer.AddAttribute("novalidate", "novalidate")
        End Sub

        ''' <summary>
        ''' 依 mItems, Items 的順序畫出按鈕, 其後為程式/使用者與訊息
        ''' </summary>
        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            ' All cells are collected first so the layout is chosen once. The order is mItems,
            ' then Items, then the session cell, then the message cell, and items whose IsDisplay
            ' is False are skipped.
            Dim cells As New List(Of TableCell)
            For Each item As iToolBarItem In mItems
                If item.IsDisplay Then cells.Add(GetItemCell(item))
            Next
            For Each item As iToolBarItem In Items
                If item.IsDisplay Then cells.Add(GetItemCell(item))
            Next
            If DisplaySession Then
                cells.Add(ButtonClass.GetSession(ProgramID, UserID, Me))
            End If
            Dim msgCell As New TableCell
            ' The message cell is always rendered, even when empty, with id ClientID_Message; the
            ' text is HTML-encoded.
            msgCell.ID = Me.ClientID & "_Message"
            msgCell.Wrap = False
            msgCell.ForeColor = System.Drawing.Color.Red
            msgCell.Text = HttpUtility.HtmlEncode(_Message)
            cells.Add(msgCell)

            Dim row As New TableRow
            For Each cell As TableCell In cells
                If RepeatDirection = RepeatDirection.Vertical Then
                    ' In Vertical mode each cell gets a new row that is rendered at once; in
                    ' Horizontal mode the cells build up in one row rendered after the loop.
                    row = New TableRow
                    row.Cells.Add(cell)
                    row.RenderControl(writer)
                Else
                    row.Cells.Add(cell)
                End If
            Next
            If RepeatDirection = RepeatDirection.Horizontal Then row.RenderControl(writer)
        End Sub

    End Class

End Namespace
