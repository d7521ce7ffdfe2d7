Imports System
Imports System.Data
Imports System.IO 
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class FileList
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Resolves the directory to show, checks it lies inside the site, runs any pending postback
    ''' action, then rebuilds the table in a fixed order: the parent "...." row, one row per
    ''' subdirectory, then the filtered and sorted files.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim pathFromServer As String
        Dim dicroty As DirectoryInfo
        Dim selectStr As String
        Dim dt As DataTable
        Dim dview As DataView
        Dim direArr As Integer = 1 '用户控制是否加上了“。。。。”文件
        Dim _newRow As DataRow
        Dim _dvRowView As DataRowView
        Dim dPath As String
        ' The hidden field wins over the "dir" request value, so once a directory is opened it is
        ' carried through every later postback.
        pathFromServer = dirPath.Value  '服务器传过来的目录路径
        If pathFromServer = "" Then
            pathFromServer = Request("dir")
        End If

        '判断是有否有传递文件目录
        If pathFromServer = "" Or pathFromServer Is Nothing Then
            ' With no directory given, the listing starts at the site root and no parent "...."
            ' row is added.
            pathFromServer = Server.MapPath("~")
        Else
            ' The parent is the text before the last backslash, e.g. "D:\site\img" gives
            ' "D:\site"; when that backslash sits at index 0 or 1, an empty prefix is passed and
            ' the row links to "....".
            If pathFromServer.LastIndexOf("\") > 1 Then
                DirectoryReader(Mid(pathFromServer, 1, pathFromServer.LastIndexOf("\")))
            Else
                DirectoryReader("")
            End If
            ' direArr goes from 1 to 2 so the parent row is counted in dircount below.
            direArr = direArr + 1
        End If

        '设置一个局部变量用于其它页面注册开始运行的文件变量
        dPath = InSite(pathFromServer)  '目录须在网站目录之内

        ' Written back so the next postback acts on this same directory.
        dirPath.Value = pathFromServer  '要选 设置传递的目录路径

        ' Actions run before the listing is built, so the table already shows their result.
        If IsPostBack Then   '出发激活服回来时运行的一些操作
            Dim _Path As String
            ' A trailing backslash is doubled, then every doubled backslash is collapsed to one; a
            ' path with no trailing or doubled backslash, such as "D:\site\img", comes out
            ' unchanged.
            _Path = DirectoryPathDispose(dPath)
            _Path = Replace(_Path, "\\", "\") ''服务文件目录
            If controlType.Value = "file" Then
                Dim sPath As String
                Dim filename As String
                ' copefile holds the full source path from an earlier copy; only its name is
                ' reused for the destination.
                sPath = copefile.Value
                filename = System.IO.Path.GetFileName(sPath)
                Select Case control.Value
                    ' Names pass through GetFileName, so only the last segment is joined to the
                    ' current directory before InSite checks the result.
                    Case "delete" : System.IO.File.Delete(InSite(_Path & "\" & System.IO.Path.GetFileName(Me.filename.Value)))  '这些参数保尔变量是必须得到调动服务器按
                    Case "rename" : System.IO.File.Move(InSite(_Path & "\" & System.IO.Path.GetFileName(Me.filename.Value)), InSite(_Path & "\" & System.IO.Path.GetFileName(Me.Request.Form("rename"))))
                    Case "paste" :
                        '如果文件不存在的判断文件存在时进下一步操作；
                        Do While (System.IO.File.Exists(_Path & "\" & filename))  ''判断文件是否存在？
                            filename = "Copy " & filename
                        Loop
                        System.IO.File.Copy(InSite(sPath), _Path & "\" & filename)
                        ' Cleared so a later postback does not paste again.
                        copefile.Value = ""
                    Case "download" : FileDownLoad(InSite(_Path & "\" & System.IO.Path.GetFileName(Me.filename.Value)))
                End Select
            End If
            If controlType.Value = "dir" Then
                Select Case control.Value
                    ' True makes the delete recursive, so the directory's contents go with it.
                    Case "delete" : System.IO.Directory.Delete(InSite(_Path & "\" & System.IO.Path.GetFileName(Me.filename.Value)), True)
                    Case "rename" : System.IO.Directory.Move(InSite(_Path & "\" & System.IO.Path.GetFileName(Me.filename.Value)), InSite(_Path & "\" & System.IO.Path.GetFileName(Me.Request.Form("rename"))))
                    Case "paste" : copefile.Value = ""
                    ' The new directory name is joined as given, then checked by InSite.
                    Case "create" : System.IO.Directory.CreateDirectory(InSite(_Path & "\" & Me.filename.Value))
                End Select
                ' Only directory actions refresh the tree frame.
                treeviewRefresh(_Path)
            End If
            ' These fields are reset so a later postback, such as a sort change, does not repeat
            ' the action.
            control.Value = ""
            controlType.Value = ""
            type.Value = ""
            filename.Value = ""
        End If
        dicroty = New System.IO.DirectoryInfo(pathFromServer) ' 建立当前文件件信息类
        ' e.g. 3 subfolders plus a parent row gives 3 + 2 = "5".
        dircount.Value = (dicroty.GetDirectories.Length + direArr).ToString
        '添加当前目录里的所有文件夹到页面
        For Each d As DirectoryInfo In dicroty.GetDirectories()
            ' Subdirectories are listed unsorted and unfiltered, after the parent row and before
            ' any file.
            DirectoryReader("", pathFromServer, d.Name, d.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss"))
        Next

        '以下为相当于建dt(数据列构)的Table又叫 虚拟数据表

        selectStr = Me.selectStr.Value   ''接收外部选择的筛选选择；默认为“所有”
        ' An empty filter lists everything; a filter without "*" is wrapped, e.g. "txt" becomes
        ' "*txt*".
        If selectStr = "" Then
            selectStr = "*"
        Else
            If selectStr.IndexOf("*") = -1 Then selectStr = "*" & selectStr & "*"
        End If
        dt = New DataTable("xx")

        '帮定一个数据列
        dt.Columns.Add("FileName", GetType(String))  '绑定一个文件名
        dt.Columns.Add("FileExt", GetType(String))    '绑定内有件类型
        ' Stored as Decimal so sorting by size is numeric, not textual.
        dt.Columns.Add("FileSize", GetType(Decimal))  '绑定文件大小
        ' The yyyy/MM/dd HH:mm:ss text sorts alphabetically in date order, so no date type is
        ' needed.
        dt.Columns.Add("FileWriteTime", GetType(String))   '绑定文件（被）改变时间 
        '以下为去数据即当于DataReader
        For Each f As FileInfo In dicroty.GetFiles(selectStr.ToLower())
            _newRow = dt.NewRow()
            _newRow("FileName") = f.Name
            _newRow("FileExt") = f.Extension
            _newRow("FileSize") = f.Length
            _newRow("FileWriteTime") = f.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss")
            dt.Rows.Add(_newRow)
        Next
        dview = dt.DefaultView '设置一个DataView 来符合条件
        '选择排序的命令
        Select Case orderBy.Value
            Case "filetime" : dview.Sort = "FileWriteTime"
            Case "fileclass" : dview.Sort = "FileExt"
            Case "filesize" : dview.Sort = "FileSize"
            ' Any other or empty orderBy value sorts by name.
            Case Else : dview.Sort = "FileName"
        End Select

        ''遍例数据表里欲余文件信息 文件夹是单独选取并保存的
        For Each _dvRowView In dview
            ' Rows are rendered in the view's sort order; the size is converted to Long for
            ' SizeFormat.
            FileReader(CStr(_dvRowView("FileName")), CStr(_dvRowView("FileExt")), CLng(_dvRowView("FileSize")), CStr(_dvRowView("FileWriteTime")))
        Next
        '虚构数据表dt的表进行销毁
        dt.Dispose()
        dview = Nothing

    End Sub

    ''' <summary>
    ''' Adds one directory row whose link opens that directory on double-click; with defaults it
    ''' becomes the "...." parent row.
    ''' </summary>
    Private Sub DirectoryReader(ByVal prePath As String, Optional ByVal filePath As String = "", Optional ByVal fileName As String = "....", Optional ByVal fileLastChangeTime As String = "")
        Dim fileHlink As HyperLink
        Dim Path As String
        ' A given prefix, i.e. the parent path, is used as is; otherwise the name is joined to
        ' filePath only when filePath is longer than two characters, else the bare name is used.
        If prePath <> "" Then   '给路径字符穿赋值 当它等于"...."，这是为判断是单击建到子文件夹或回到父文件夹的的分页按钮
            Path = prePath
        Else
            If filePath.Length > 2 Then ''保证这个路径之大于2存在
                Path = filePath & "\" & fileName
            Else
                Path = fileName
            End If
        End If
        Dim img As HtmlImage
        Dim tableCell As HtmlTableCell
        Dim tableRow As New HtmlTableRow    ''建立一个行
        tableCell = New HtmlTableCell
        tableCell.VAlign = "middle"  '对齐
        tableCell.Attributes("class") = "firstTd"
        img = New HtmlImage  '建立一个文件夹的图片
        img.Src = "images/dir.gif" '指图片的路径
        tableCell.Controls.Add(img)
        fileHlink = New HyperLink()  ''建立一个超级连接
        fileHlink.Text = fileName    '连接内容的显示名称
        ' The path is JavaScript-encoded so its backslashes and quotes survive inside the quoted
        ' argument.
        fileHlink.Attributes("ondblclick") = "dirChange('" & System.Web.HttpUtility.JavaScriptStringEncode(Path) & "')" '双击事件
        ' The "...." row gets no context menu.
        If fileName <> "...." Then
            fileHlink.Attributes("onmousedown") = "showMenu(event,this,'dir')"  '单击事件
        End If
        fileHlink.Attributes("onmouseover") = "onControlOver('" & System.Web.HttpUtility.JavaScriptStringEncode(fileName) & "')" '鼠标靠近要改变的事件的效样式
        fileHlink.Attributes("onmouseout") = "onControlOut()" '鼠标拿开时的样式
        fileHlink.Style("cursor") = "pointer" '鼠标靠近要改变的事件的效样式
        tableCell.Controls.Add(fileHlink)
        ''以下的1，2，3行是为了插到数据表行进个列操作
        tableRow.Cells.Add(tableCell)
        ' The empty size cell keeps directory rows aligned with the four columns of file rows.
        tableCell = New HtmlTableCell : tableRow.Cells.Add(tableCell)
        '3
        tableCell = New HtmlTableCell : tableCell.Align = "left" : tableCell.InnerText = "Dir"
        '4
        tableRow.Cells.Add(tableCell) : tableCell = New HtmlTableCell : tableCell.Align = "left"
        tableCell.InnerText = fileLastChangeTime : tableRow.Cells.Add(tableCell)

        fileListTable.Rows.Add(tableRow)  '把上面设的行插到用户能看到的才个表格中
        ' An empty row follows each directory row as a spacer.
        fileListTable.Rows.Add(New HtmlTableRow)  '底部再加一个，为让不知行中的6向关闭上的hr有间距
    End Sub

    ''' <summary>
    ''' Adds one file row: icon and name link, formatted size, extension and write time.
    ''' </summary>
    Private Sub FileReader(ByVal fileName As String, ByVal fileType As String, ByVal fileSize As Long, ByVal fileLastChangeTime As String)
        Dim fileHlink As HyperLink
        Dim tableRow As New HtmlTableRow
        Dim tableCell As HtmlTableCell
        Dim img As HtmlImage
        tableCell = New HtmlTableCell
        img = New HtmlImage
        img.Src = "images/File.gif"
        img.Style.Add("padding-left", "5px") '隔5px从左到右才现文件图式
        tableCell.Controls.Add(img)
        tableCell.Attributes("class") = "firstTd"
        ''建个超级番接
        fileHlink = New HyperLink
        fileHlink.Text = fileName '有样式事件 
        ' The 'file' argument tells the menu script it was opened on a file rather than a
        ' directory.
        fileHlink.Attributes("onmousedown") = "showMenu(event,this,'file')"
        fileHlink.Attributes("onmouseover") = "onControlOver('" & System.Web.HttpUtility.JavaScriptStringEncode(fileName) & "')"
        fileHlink.Attributes("onmouseout") = "onControlOut()"
        fileHlink.Style("cursor") = "pointer"
        tableCell.Controls.Add(fileHlink)
        '写入第一列
        tableRow.Cells.Add(tableCell)
        '2
        tableCell = New HtmlTableCell : tableCell.Align = "right" : tableCell.InnerText = SizeFormat(fileSize)
        tableRow.Cells.Add(tableCell)
        '3
        tableCell = New HtmlTableCell : tableCell.Align = "left" : tableCell.InnerText = fileType
        tableRow.Cells.Add(tableCell)
        '4
        tableCell = New HtmlTableCell : tableCell.Align = "left" : tableCell.InnerText = fileLastChangeTime
        tableRow.Cells.Add(tableCell)
        fileListTable.Rows.Add(tableRow)
    End Sub

    ''' <summary>
    ''' Appends a second backslash when the path already ends with one; any other path is returned
    ''' unchanged.
    ''' </summary>
    Public Function DirectoryPathDispose(ByVal path As String) As String
        If path.EndsWith("\") Then
            Return path & "\"
        Else
            Return path
        End If
        Return path
    End Function

    '文件管理只管网站目录(FileTree 的根):目录之外的路径拒绝
    Private Function InSite(ByVal sPath As String) As String
        ' The site root always ends in exactly one separator.
        Dim root As String = Path.GetFullPath(Request.PhysicalApplicationPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' A separator is added to the candidate too, so a sibling such as "D:\siteX" does not pass
        ' as being under root "D:\site\".
        Dim full As String = Path.GetFullPath(sPath.Replace("\"c, Path.DirectorySeparatorChar)).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        If Not full.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then Throw New System.Web.HttpException(403, "Forbidden")
        ' Returns the input unchanged; it only throws when the check fails.
        Return sPath
    End Function

    Private Sub FileDownLoad(ByVal fileName As String)
        ' New Byte(102400) has 102401 elements; each read asks for at most 102400.
        Dim buffer As Byte() = New Byte(102400) {}

        Response.Clear()

        ' Opened before Try, so the Finally block closes it whatever happens while sending.
        Dim fileStream As FileStream = File.OpenRead(fileName)
        Try

        Dim fileSize As Long = fileStream.Length
        Response.ContentType = "application/octet-stream"
        ' Only the text after the last backslash is sent as the name, URL-encoded as UTF-8.
        Response.AddHeader("Content-Disposition", "attachment; filename=" & System.Web.HttpUtility.UrlEncode(fileName.Substring(fileName.LastIndexOf("\") + 1), System.Text.Encoding.UTF8))
        Response.AddHeader("Content-Length", fileSize.ToString())

        Dim readLength As Integer


        ' Sending stops once every byte is written or the client disconnects.
        Do While fileSize > 0 And Response.IsClientConnected

            readLength = fileStream.Read(buffer, 0, Convert.ToInt32(102400))

            Response.OutputStream.Write(buffer, 0, readLength)

            ' Each chunk is flushed so the file is not held whole in the response buffer.
            Response.Flush()


            fileSize = fileSize - readLength

        Loop

        ' Ends the response so no page markup follows the file bytes.
        Response.Close()

        Finally
        fileStream.Close()

        fileStream.Dispose()
        End Try


    End Sub


    ''' <summary>
    ''' Divides by 1024 until the value is below 1024 and counts the steps to pick the unit, e.g.
    ''' 1536 gives 1.5 after one step, so "1.5 KB".
    ''' </summary>
    Public Function SizeFormat(ByVal num As Long) As String

        Dim i As Short

        Dim danwei As String

        Dim dblnumber As Double = CLng(num)


        i = 0

        Do While dblnumber >= 1024

            dblnumber = dblnumber / 1024

            i = i + 1

        Loop

        ' Rounds to two decimals, e.g. 1.23456 becomes 1.23.
        dblnumber = Math.Round(dblnumber * 100) / 100


        Select Case i

            Case 1

                danwei = "KB"

            Case 2

                danwei = "MB"

            Case 3

                danwei = "GB"

            Case 4

                danwei = "TB"

            Case Else

                ' Five or more divisions fall outside the named units.
                danwei = "unkown"

        End Select


        ' Any size below 1024 bytes, including 0, is shown as "1 KB".
        If num < 1024 Then

            Return "1 KB"

        Else

            Return dblnumber.ToString() & " " & danwei

        End If

    End Function

    Private Sub treeviewRefresh(ByVal sPath As String) '成功后要调用主FileManager.aspx里。把树自动刷新n
        ' The call is wrapped in try/catch so a missing "headgrid" frame is ignored; the fixed key
        ' registers the script once per request.
        Me.ClientScript.RegisterStartupScript(Me.[GetType](), "000", "try{parent.frames['headgrid'].startRequest('" & System.Web.HttpUtility.JavaScriptStringEncode(sPath) & "')}catch(e){};", True)
    End Sub

End Class
