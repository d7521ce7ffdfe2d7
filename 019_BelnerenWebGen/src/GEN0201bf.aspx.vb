Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.UI

Partial Class GEN0201bf
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Load sets the toolbar's schema before SetUserRight, so rights are applied to a toolbar
    ''' already tied to "GEN0201bf". The code type options 01, 02 and 03 are added only on the first
    ''' request; on postbacks they come back from view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '将本网页和图形工具栏绑定，绑定后图形工具栏的按键事件在本页面执行
        btn.DataSchema = "GEN0201bf"
        AccessRight.SetUserRight(btn)
        If IsPostBack = False Then
            Dim li As New ListItem
            li.Value = "01"
            li.Text = iMessage.GetString("GEN0201bg_opmemo")
            Me.codetype.Items.Add(li)

            li = New ListItem
            li.Value = "02"
            li.Text = iMessage.GetString("GEN0201bg_mainmemo")
            Me.codetype.Items.Add(li)

            li = New ListItem
            li.Value = "03"
            li.Text = iMessage.GetString("GEN0201bg_about")
            Me.codetype.Items.Add(li)

            ' npg=newload or newload2 asks for a blank form. Delete uses this on its transfer
            ' back. In that case nothing is queried and PgMode keeps the toolbar's default instead
            ' of EDIT.
            If Not Request.QueryString("npg") = "newload" And Not Request.QueryString("npg") = "newload2" Then
                Dim r As DataRow
                'Panel1中所有控件均和xml文件相关联，绑定结果可直接将xml文件中的数据显示在Panel1上
                r = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                ' EDIT mode makes Save, upload and delete call db_Update on the loaded record
                ' instead of inserting a new one.
                btn.PgMode = PageMode.EDIT
            End If
            ' pgid2 is held in a control because the upload, delete and toolbar handlers read
            ' pgid2.iValue rather than the query string.
            pgid2.iValue = Request.QueryString("pgid2")

        End If
    End Sub
    '帮助说明文件上传
    Private Sub UploadBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBtn.Click
        ' An empty upload, or no file chosen, returns with no message.
        If Me.FileUpload.PostedFile.ContentLength = 0 Then Exit Sub
        ' Files are grouped per pid in help\images\<pid>\, using the pid that GetPid derives from
        ' pgid2.
        Dim pid As String = ModularService.GetPid(pgid2.iValue)
        ' The limit is 1,000,000 bytes. A 1,000,001-byte file is refused, and exactly 1,000,000 is
        ' accepted.
        If Me.FileUpload.PostedFile.ContentLength > 1000000 Then
            btn.MsgBox("您上传的文件太大")
        Else
            Dim filetype() As String = Split(Me.FileUpload.PostedFile.FileName, ".")
            ' The extension is the text after the last dot, so "x.tar.png" gives "png". A name
            ' with no dot yields the whole name.
            Dim ext As String = filetype(filetype.Length - 1).Trim()
            If IsScriptExtension(ext) Then
                btn.MsgBox("不允许上传此类型的文件")
                Exit Sub
            End If
            Dim newdir As System.IO.DirectoryInfo
            ' The stored name is pgid2, an underscore, a 14-digit yyyyMMddHHmmss stamp and the
            ' extension. The client's file name is never used on disk.
            Dim newfilename As String = pgid2.iValue & "_" & Now.ToString("yyyyMMddHHmmss") & "." & ext
            Dim folderpath As String


            ' The folder must exist before SaveAs, which does not create directories.
            newdir = New System.IO.DirectoryInfo(Server.MapPath("..\help\images") & "\" & pid & "\")
            If Not newdir.Exists Then
                newdir.Create() '路径不存在时创建路径
            End If
            newdir = Nothing '释放目录类引用

            folderpath = Server.MapPath("..\help\images") & "\" & pid & "\" & newfilename
            ' The resolved target must stay under the pid folder. If it does not, the method
            ' returns silently without saving.
            If Not IsInsideFolder(Server.MapPath("..\help\images") & "\" & pid, folderpath) Then Exit Sub

            Me.FileUpload.PostedFile.SaveAs(folderpath)
            '保存文件
            Me.imagepath.iValue = newfilename


            ' In Add mode the new imagepath only sits in the form until Save or AddNew inserts the
            ' record.
            If btn.PgMode = PageMode.EDIT Then
                iXmlProcess.db_Update(Panel1, btn.DataSchema)
                btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.EDIT)
            End If
        End If
    End Sub

    '删除欲上传的文件
    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        ' An empty imagepath means there is nothing to delete.
        If imagepath.iValue = "" Then Exit Sub
        Dim pid As String = ModularService.GetPid(pgid2.iValue)
        Dim physicalFilePath As String = Server.MapPath("..\help\images\" & pid & "\" & imagepath.iValue)
        ' The stored name comes from posted form data, so a name such as "..\x" that resolves
        ' outside the pid folder is rejected.
        If Not IsInsideFolder(Server.MapPath("..\help\images") & "\" & pid, physicalFilePath) Then Exit Sub
        ' If the file is already gone, imagepath is left unchanged and nothing is saved.
        If System.IO.File.Exists(physicalFilePath) Then
            System.IO.File.Delete(physicalFilePath)
            imagepath.iValue = ""

            If btn.PgMode = PageMode.EDIT Then
                iXmlProcess.db_Update(Panel1, btn.DataSchema)
                btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.EDIT)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True for any extension holding a drive or path separator or ending in a dot. It also
    ''' returns True for any case-insensitive match in the blocked list: "ASPX" becomes "aspx" and
    ''' is blocked, while "png" passes.
    ''' </summary>
    Private Function IsScriptExtension(ByVal ext As String) As Boolean
        If ext.IndexOfAny(New Char() {":"c, "\"c, "/"c}) >= 0 OrElse ext.EndsWith(".") Then Return True
        Dim blocked() As String = {"asp", "aspx", "ascx", "ashx", "asmx", "asa", "asax", "axd", "cer", "cdx", _
            "config", "cs", "vb", "cshtml", "vbhtml", "svc", "rem", "soap", "xamlx", "shtml", "shtm", "stm"}
        Return System.Array.IndexOf(blocked, ext.ToLowerInvariant()) >= 0
    End Function

    ''' <summary>
    ''' Both paths are normalised with GetFullPath, and the root gets exactly one trailing
    ''' separator. For root "...\images\1\", the path "...\images\12\a.png" therefore does not count
    ''' as inside. The comparison ignores case.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseFolder As String, ByVal filePath As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(baseFolder).TrimEnd("\"c, "/"c) & System.IO.Path.DirectorySeparatorChar
        Dim full As String = System.IO.Path.GetFullPath(filePath)
        Return full.StartsWith(root, System.StringComparison.OrdinalIgnoreCase)
    End Function

#Region " 图形工具栏处理事件 "
    ''' <summary>
    ''' Each button is tested in a separate If, and only the branch matching ButtonID does any work.
    ''' </summary>
    Private Sub btn_ToolBarClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        '其中Panel1为iPanel控件，内含相应的web控件并和xml数据文件相关联

        '工具栏按钮Delete
        If btn.ButtonID = iButtonID.ConfirmDel Then
            Try
                ' On failure the message is shown and the page stays. On success the transfer
                ' reloads a blank form and keeps pgid2.
                iXmlProcess.db_Delete(Panel1, btn.DataSchema)
            Catch ex As Exception
                btn.MsgBox(ex.Message, PageMode.EDIT)
                Exit Sub
            End Try
            Server.Transfer("GEN0201bf.aspx?npg=newload&pgid2=" & pgid2.iValue)

        End If

        '工具栏按钮AddNew
        If btn.ButtonID = iButtonID.AddNew Then
            ' AddNew switches to Add and inserts at once. It passes EDIT to MsgBox on success and
            ' Add on failure.
            btn.PgMode = PageMode.Add
            Try
                iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.EDIT)
            Catch ex As Exception
                btn.MsgBox(ex.Message, PageMode.Add)
            End Try
        End If

        '工具栏按钮Save
        If btn.ButtonID = iButtonID.Save Then
            ' After a successful insert, PgMode becomes EDIT so later saves update the same
            ' record. A failed insert exits before LoadHead.
            If btn.PgMode = PageMode.Add Then
                Try
                    iXmlProcess.db_Insert(Panel1, btn.DataSchema)
                    btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.EDIT)
                Catch ex As Exception
                    btn.MsgBox(ex.Message, PageMode.Add)
                    Exit Sub
                End Try
                btn.PgMode = PageMode.EDIT

            ElseIf btn.PgMode = PageMode.EDIT Then
                ' The update is not wrapped in Try, so its exceptions are not turned into a
                ' message here.
                iXmlProcess.db_Update(Panel1, btn.DataSchema)
                btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.EDIT)
            End If
            btn.LoadHead()
        End If

    End Sub

#End Region


End Class
