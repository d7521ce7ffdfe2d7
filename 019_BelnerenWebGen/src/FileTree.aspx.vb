Imports System
Imports System.Data
Imports System.IO 
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Script.Services
Imports System.Web.Services


Partial Class FileTree
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds only the first level of the folder tree from the site's physical path; each entry
    ''' links to its listing in formframe.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        VirDirectory.Text = Request.PhysicalApplicationPath
        VirDirectory.Target = "formframe"
        ' The root link opens the listing for the site's own physical path.
        VirDirectory.NavigateUrl = "FileList.aspx?dir=" & VirDirectory.Text

        '整体的结构时 一个表格，层层相互进入，看起来象个网络结构，还些用到的属性如padding-left.necesarrywidth
        Dim firctCell As HtmlTableCell
        Dim strPath As String
        Dim newRow As HtmlTableRow
        '检测有无文件夹的img路径有 images/one_open.gif  two_center.gif  two_open.gif  one_close.gif  two_close.gif
        For Each strPath In Directory.GetDirectories(Request.PhysicalApplicationPath)  '先建跟目录

            newRow = New HtmlTableRow
            firctCell = New HtmlTableCell
            firctCell.VAlign = "middle" : firctCell.Width = "5px" : firctCell.InnerHtml = "&nbsp;" : newRow.Cells.Add(firctCell)
            '这是向下单击单图片 建立文件夹体系的单图片，只有它有下一级文件夹的才有上下键盘，及相应的事件
            firctCell = New HtmlTableCell : firctCell.Width = "10px" : firctCell.NoWrap = True : firctCell.Style.Add("cursor", "pointer")
            firctCell.VAlign = "bottom"
            If Directory.GetDirectories(strPath).Length > 0 Then '有下一级时添加事件
                ' The expander gets a click handler only when subfolders exist; backslashes are
                ' doubled so the path reads correctly inside the JavaScript string.
                firctCell.InnerHtml = "<img src='images/one_close.gif' onclick=""startRequest('" & Replace(strPath, "\", "\\") & "')"" loaded='0'>"
            Else '没有时无事件
                ' A hidden image still takes up space, keeping leaf rows aligned with expandable
                ' ones.
                firctCell.InnerHtml = "<img src='images/one_close.gif' style='visibility:hidden'>"
            End If
            newRow.Cells.Add(firctCell)

            '建文件夹的图片 很简单 
            firctCell = New HtmlTableCell : firctCell.VAlign = "bottom" : firctCell.Width = "10px" : firctCell.NoWrap = True
            firctCell.InnerHtml = "<img src='images/dir.gif'>"
            newRow.Cells.Add(firctCell)

            '建一个含文件连接的列，目标窗口为formframe
            firctCell = New HtmlTableCell : firctCell.VAlign = "bottom" : firctCell.Width = "95%" : firctCell.Align = "left"
            firctCell.NoWrap = True
            ' The link text is the last segment after splitting on the separator, e.g.
            ' "D:\site\images" shows "images".
            firctCell.InnerHtml = "<a href='FileList.aspx?dir=" & strPath & "' target='formframe' style='color:black'>" & Split(strPath, Path.DirectorySeparatorChar)(Split(strPath, Path.DirectorySeparatorChar).Length - 1) & "</a>"
            newRow.Cells.Add(firctCell)
            tree.Rows.Add(newRow)
        Next
    End Sub
    ''' <summary>
    ''' Returns the subfolders of the requested directory as objects with path, name and subfolder
    ''' count; a path outside the site yields an empty array.
    ''' </summary>
    <WebMethod()> _
    <ScriptMethod()> _
    Public Shared Function getServerResponse(ByVal requestValue As String) As Object()
        ''进来一个文件目录 出去文件夹信息；请注意这个文件夹信息是表一类的。
        Dim _dataTable As New DataTable("tt")
        _dataTable.Columns.Add("sPath", GetType(String))
        _dataTable.Columns.Add("DirName", GetType(String))
        _dataTable.Columns.Add("SubCount", GetType(String))

        Dim _root As String = Path.GetFullPath(System.Web.HttpRuntime.AppDomainAppPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' Both paths end in one separator, so a sibling directory that shares the root's prefix is
        ' refused.
        Dim _full As String = Path.GetFullPath(requestValue.Replace("\"c, Path.DirectorySeparatorChar)).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        If Not _full.StartsWith(_root, StringComparison.OrdinalIgnoreCase) Then Return New Object() {}

        Dim _dir As New DirectoryInfo(requestValue)

        Dim _subDir As DirectoryInfo
        Dim _dataRow As DataRow
        For Each _subDir In _dir.GetDirectories
            _dataRow = _dataTable.NewRow
            ' Backslashes are doubled here, as in the first-level rows, so the path can go into a
            ' JavaScript string.
            _dataRow("sPath") = Replace(_subDir.FullName, "\", "\\")
            _dataRow("DirName") = _subDir.Name
            ' The count is sent as text and shows whether the entry has children.
            _dataRow("SubCount") = _subDir.GetDirectories.Length.ToString
            _dataTable.Rows.Add(_dataRow)
        Next
        _dir = Nothing
        ' The page-method JSON serializes no DataTable: its rows go out as objects of the same columns.
        Return (From r As DataRow In _dataTable.Rows Select New With {.sPath = r("sPath"), .DirName = r("DirName"), .SubCount = r("SubCount")}).ToArray
    End Function

End Class
