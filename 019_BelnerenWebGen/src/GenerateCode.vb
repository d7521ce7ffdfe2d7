' Generates ASP.NET page files for one page group: GeneratePage reads the group's apmodelg rows
' and, for each row, calls Generatemodelg, which picks template-based generator functions by
' _codept and _formtype and writes an .aspx, an .aspx.vb and an .aspx.designer.vb file into a
' folder named after the pid. The two methods share state only through fields. GeneratePage sets
' _pid, _pgid, _userid, _codept and, per row, _formtype, _gid and _tbname before each
' Generatemodelg call, so ServerMapPath must be assigned first. Status and error text pile up in
' _returnmsg, which GeneratePage returns.
Imports System.IO
Imports Belneren.Web.DataAccess
Partial Public Class GenerateCode
    ''' <summary>
    ''' Base output path. It is joined to _pid with no separator added, so it should end in "\" for
    ''' each pid to get its own subfolder.
    ''' </summary>
    Private _ServerMapPath As String
    Public _pid As String
    Public _pgid As String
    Public _gid As String
    Public _formtype As String '表單類型
    Public _codept As String '編號類型
    Public _tbname As String
    Public _userid As String
    Public _headtbname As String '標題欄代碼(tbname)
    ''' <summary>
    ''' Only ever appended to, never cleared by GeneratePage, so a reused instance returns messages
    ''' from earlier calls as well.
    ''' </summary>
    Public _returnmsg As String = ""   '產生到第幾個
    ''' <summary>
    ''' Overwritten at the start of every Generatemodelg call from the UseLanguage app setting, so
    ''' the initial value only matters before the first generation.
    ''' </summary>
    Public Language As String = "VBM"

    Private len As Integer
    ''' <summary>
    ''' Cleared at the start of every Generatemodelg call.
    ''' </summary>
    Private CtrlVBInit As String

    Private PostbackAutoID As String
    ''' <summary>
    ''' Write-only; it must be set before GeneratePage, because every path is built from it.
    ''' </summary>
    Public WriteOnly Property ServerMapPath() As String
        Set(ByVal Value As String)
            _ServerMapPath = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the arguments in fields, makes sure the output folder exists, then generates each
    ''' group row of the page. It returns the accumulated message text, or only the permission
    ''' message if the folder cannot be created.
    ''' </summary>
    Public Function GeneratePage(ByVal pid As String, ByVal pgid As String, ByVal codept As String, ByVal userid As String) As String
        _pid = pid
        _pgid = pgid
        _userid = userid
        _codept = codept
        Dim rows() As DataRow
        Dim row As DataRow
        Dim whereSql As String
        Try
            ' Only UnauthorizedAccessException is turned into a message; any other I/O error here
            ' propagates to the caller.
            If Not System.IO.Directory.Exists(_ServerMapPath & _pid & "\") Then
                System.IO.Directory.CreateDirectory(_ServerMapPath & _pid & "\")
            End If
        Catch e As UnauthorizedAccessException
            _returnmsg = "ASPNET沒有權限產生" & _ServerMapPath & "資料夾。"
            Return _returnmsg
        End Try

        ' Single quotes are doubled for the filter expression, e.g. pgid a'b becomes pgid='a''b'.
        whereSql = "pgid='" & Replace(pgid, "'", "''") & "'"

        ' Rows come in descending gid order, and the fields below are overwritten row by row in
        ' that order.
        rows = iXmlProvider.SelectRecords("apmodelg", whereSql, "gid desc")

        For Each row In rows
            _formtype = CStr(row("formtype"))
            _gid = CStr(row("gid"))
            _tbname = CStr(row("tbname"))
            ' A row is generated if it has at least one apfield record, or if it is a blank
            ' program ("b") or report ("r") even without fields. Otherwise only a message is
            ' added. A "b" row with codept "01" still writes nothing, because no formtype branch
            ' below matches it.
            If iXmlProvider.SelectRecords("apfield", "gid='" & Replace(_gid, "'", "''") & "'").Length > 0 _
            Or _formtype = "b" Or _formtype = "r" Then '空白程式與報表
                Generatemodelg()
            Else
                _returnmsg = _returnmsg & vbCrLf & _gid & "沒有選擇字段！"
            End If
            ' Set after the row is generated, so only rows processed later in the gid desc order
            ' see this table name.
            If _formtype = "g" Then
                _headtbname = _tbname
            End If
        Next
        Return _returnmsg
    End Function
    ''' <summary>
    ''' Writes the files for the current row according to _codept and then _formtype. Any exception
    ''' is reported in _returnmsg instead of being thrown, so GeneratePage goes on with the next
    ''' row.
    ''' </summary>
    Private Sub Generatemodelg()
        Dim fs As System.IO.FileStream
        Dim str As String
        Dim sw As System.IO.StreamWriter
        ' No trailing separator here; each file path adds "\" itself.
        Dim folder As String = _ServerMapPath & _pid
        ' Becomes True only when a branch actually writes files, and it controls the success
        ' message at the end.
        Dim flag As Boolean = False
        CtrlVBInit = ""

        Try
            ' The comparison ignores case, so "VB" or "vb" selects VBM and any other value selects
            ' CSM. If the setting is missing, ToLower on Nothing throws, the Catch below reports
            ' it, and no files are written for this row.
            If System.Configuration.ConfigurationManager.AppSettings("UseLanguage").ToLower = "vb" Then
                Language = "VBM"
            Else
                Language = "CSM"
            End If
            '(不須產生頁面)書建檔、編號項目目設定、年度資料歸檔
            Select Case _codept
                ' Only the form types bf, f, bg and g produce output for these codes. For codept
                ' "17", the bf and bg rows write nothing and the f rows use the dedicated _17
                ' templates.
                Case "01", "02", "06", "07", "09", "10", "11", "12", "13", "14", "16", "17", "18", "19"
                    If _formtype = "bf" Then
                        If _codept <> "17" Then
                            flag = True
                            ' FileMode.Create truncates an existing file, so regenerating
                            ' overwrites earlier output. The three files are always written in the
                            ' order aspx, code-behind, designer.
                            fs = New FileStream(folder & "\" & _gid & ".aspx", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormAspx)
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormVB("generate_BF_vb.aspx.vb.txt"))
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.designer.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateDesigner)
                            sw.Close()
                            fs.Close()
                        End If
                    ElseIf _formtype = "f" Then
                        flag = True
                        If _codept = "17" Then
                            fs = New FileStream(folder & "\" & _gid & ".aspx", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormAspx17("generate_F_17.aspx.txt"))
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormVB("generate_F_17.aspx.vb.txt"))
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.designer.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateDesigner)
                            sw.Close()
                            fs.Close()
                        Else
                            fs = New FileStream(folder & "\" & _gid & ".aspx", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormAspx)
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormVB("generate_F_vb.aspx.vb.txt"))
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.designer.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateDesigner)
                            sw.Close()
                            fs.Close()
                        End If

                    ElseIf _formtype = "bg" Then
                        If _codept <> "17" Then
                            flag = True
                            fs = New FileStream(folder & "\" & _gid & ".aspx", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormBG("generate_BG.aspx.txt"))
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormBG("generate_BG.aspx.vb.txt"))
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.designer.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateDesigner)
                            sw.Close()
                            fs.Close()
                        End If
                    ElseIf _formtype = "g" Then
                        flag = True
                        fs = New FileStream(folder & "\" & _gid & ".aspx", FileMode.Create, FileAccess.Write, FileShare.Write)
                        sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                        ' Codept "19" uses its own grid templates and skips the "noquery" check
                        ' done in the Else branch.
                        If _codept = "19" Then
                            str = GenerateEditGrid("generate_G_19.aspx.txt")
                            sw.Write(str)
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateFormGvb("generate_G_19.aspx.vb.txt"))
                            sw.Close()
                            fs.Close()

                            fs = New FileStream(folder & "\" & _gid & ".aspx.designer.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                            sw = New StreamWriter(fs, System.Text.Encoding.UTF8)
                            sw.Write(GenerateDesigner)
                            sw.Close()
                            fs.Close()
                        Else
                            ' GenerateFormG can return the marker "noquery". The .aspx stream was
                            ' already opened with FileMode.Create above, so in that case an empty
                            ' .aspx file is left and the other two files are not written.
                            str = GenerateFormG() '(系統配置)必須寫在大檔頭檔案
                            If str = "noquery" Then
                                sw.Close()
                                fs.Close()
                            Else
                                sw.Write(str)
                                sw.Close()
                                fs.Close()

                                fs = New FileStream(folder & "\" & _gid & ".aspx.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                                ' These writers, and those in the "05" and "03" branches, use
                                ' Encoding.Default, not the UTF-8 used in the branches above.
                                sw = New StreamWriter(fs, System.Text.Encoding.Default)
                                sw.Write(GenerateFormGvb("generate_G.aspx.vb.txt"))
                                sw.Close()
                                fs.Close()

                                fs = New FileStream(folder & "\" & _gid & ".aspx.designer.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                                sw = New StreamWriter(fs, System.Text.Encoding.Default)
                                sw.Write(GenerateDesigner)
                                sw.Close()
                                fs.Close()
                            End If
                        End If

                    End If
                Case "05" '正常結案一欄
                    ' No formtype check here: every row of a group with codept "05" gets the R
                    ' templates.
                    flag = True
                    fs = New FileStream(folder & "\" & _gid & ".aspx", FileMode.Create, FileAccess.Write, FileShare.Write)
                    sw = New StreamWriter(fs, System.Text.Encoding.Default)
                    sw.Write(GenerateFormBatch("generate_R.aspx.txt"))
                    sw.Close()
                    fs.Close()

                    fs = New FileStream(folder & "\" & _gid & ".aspx.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                    sw = New StreamWriter(fs, System.Text.Encoding.Default)
                    sw.Write(GenerateFormBatch("generate_R.aspx.vb.txt"))
                    sw.Close()
                    fs.Close()
                    fs = New FileStream(folder & "\" & _gid & ".aspx.designer.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                    sw = New StreamWriter(fs, System.Text.Encoding.Default)
                    sw.Write(GenerateDesigner)
                    sw.Close()
                    fs.Close()
                Case "03"
                    ' Like "05", this ignores _formtype and writes the batch templates for every
                    ' row.
                    flag = True
                    fs = New FileStream(folder & "\" & _gid & ".aspx", FileMode.Create, FileAccess.Write, FileShare.Write)
                    sw = New StreamWriter(fs, System.Text.Encoding.Default)
                    sw.Write(GenerateFormBatch("generate_batch.aspx.txt"))
                    sw.Close()
                    fs.Close()

                    fs = New FileStream(folder & "\" & _gid & ".aspx.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                    sw = New StreamWriter(fs, System.Text.Encoding.Default)
                    sw.Write(GenerateFormBatch("generate_batch.aspx.vb.txt"))
                    sw.Close()
                    fs.Close()

                    fs = New FileStream(folder & "\" & _gid & ".aspx.designer.vb", FileMode.Create, FileAccess.Write, FileShare.Write)
                    sw = New StreamWriter(fs, System.Text.Encoding.Default)
                    sw.Write(GenerateDesigner)
                    sw.Close()
                    fs.Close()
            End Select

            ' str is assigned only in the grid branches; elsewhere it stays Nothing, which VB's
            ' string comparison treats as not equal to "noquery". Exiting here skips the success
            ' message.
            If str = "noquery" Then
                _returnmsg = _returnmsg & vbCrLf & _gid & "沒有選擇查詢條件字段！"
                str = ""
                Exit Sub
            End If

            ' Remains False for unmatched codept or formtype combinations, so such rows add no
            ' message at all.
            If flag Then
                _returnmsg = _returnmsg & vbCrLf & "產生(" & _gid & ".aspx , " & _gid & ".aspx.vb),保存在" & folder & " 目錄下"
            End If

        Catch ex As Exception
            ' Streams left open by the failing step are closed here. Calling Close on a writer or
            ' stream that is already closed does nothing.
            _returnmsg = _returnmsg & vbCrLf & "有錯誤產生！" & ex.Message & vbCrLf
            If sw IsNot Nothing Then sw.Close()
            If fs IsNot Nothing Then fs.Close()
        End Try

    End Sub

End Class
