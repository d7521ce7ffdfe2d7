Imports System.IO
Imports Belneren.Web.DataAccess

Partial Public Class GenerateCodeCSharp
    ''' <summary>
    ''' Root folder for all paths, joined by plain concatenation, so it has to end with a separator:
    ''' output goes to &lt;root&gt;&lt;pid&gt;\ and templates are read from
    ''' &lt;root&gt;gen\&lt;Language&gt;\.
    ''' </summary>
    Private _ServerMapPath As String
    ''' <summary>
    ''' _pid is both the output subfolder name and the namespace written into each page's Inherits
    ''' attribute as "&lt;pid&gt;.&lt;gid&gt;".
    ''' </summary>
    Public _pid As String
    Public _pgid As String
    Public _gid As String
    ''' <summary>
    ''' _formtype, _gid and _tbname are overwritten for each apmodelg row in GeneratePage's loop;
    ''' the generators read them as the current group instead of taking parameters.
    ''' </summary>
    Public _formtype As String
    Public _codept As String
    Public _tbname As String
    Public _userid As String
    ''' <summary>
    ''' Set on every Generatemodelg call to "VBM" or "CSM" and used only as the template subfolder
    ''' under gen\.
    ''' </summary>
    Public Language As String
    ''' <summary>
    ''' Report text grows by one CRLF-prefixed line per event and is not cleared by GeneratePage, so
    ''' reusing an instance prefixes the earlier run's report.
    ''' </summary>
    Public _returnmsg As String = ""   '產生到第幾個

    ''' <summary>
    ''' Must be assigned before GeneratePage, because both the output folder and the template folder
    ''' are derived from it.
    ''' </summary>
    Public WriteOnly Property ServerMapPath() As String
        Set(ByVal Value As String)
            _ServerMapPath = Value
        End Set
    End Property
    ''' <summary>
    ''' Generates the pages of every group under pgid into &lt;ServerMapPath&gt;&lt;pid&gt;\ as .aspx,
    ''' .aspx.cs and .aspx.designer.cs, as GenerateCode.GeneratePage does for VB, and returns the
    ''' accumulated report.
    ''' </summary>
    Public Function GeneratePage(ByVal pid As String, ByVal pgid As String, ByVal codept As String, ByVal userid As String) As String
        ' The arguments go into fields first because Generatemodelg and every generator read them
        ' from there.
        _pid = pid
        _pgid = pgid
        _userid = userid
        _codept = codept
        Dim rows() As DataRow
        Dim row As DataRow
        Try
            ' Only UnauthorizedAccessException becomes a report line; any other IO failure here
            ' propagates to the caller.
            If Not System.IO.Directory.Exists(_ServerMapPath & _pid & "\") Then
                System.IO.Directory.CreateDirectory(_ServerMapPath & _pid & "\")
            End If
        Catch e As UnauthorizedAccessException
            _returnmsg = "ASPNET沒有權限產生" & _ServerMapPath & "資料夾。"
            Return _returnmsg
        End Try

        ' Groups are visited in descending gid order, with quotes doubled in pgid, so a pgid of
        ' a'b is queried as pgid='a''b'.
        rows = iXmlProvider.SelectRecords("apmodelg", "pgid='" & Replace(pgid, "'", "''") & "'", "gid desc")
        For Each row In rows
            _formtype = CStr(row("formtype"))
            _gid = CStr(row("gid"))
            _tbname = CStr(row("tbname"))
            ' Because Or does not short-circuit, the apfield query runs even for blank ("b") and
            ' report ("r") groups, which are generated with or without fields; any other group
            ' without fields only gets a report line.
            If iXmlProvider.SelectRecords("apfield", "gid='" & Replace(_gid, "'", "''") & "'").Length > 0 _
            Or _formtype = "b" Or _formtype = "r" Then '空白程式與報表
                Generatemodelg()
            Else
                _returnmsg = _returnmsg & vbCrLf & _gid & "沒有選擇字段！"
            End If
            ' Assigned after generation, so the group being generated does not see its own table
            ' here; with several "g" rows the last one visited, the lowest gid, wins.
            If _formtype = "g" Then
                _headtbname = _tbname
            End If
        Next
        ' Every line was added with a leading CRLF, so a non-empty report starts with a line
        ' break.
        Return _returnmsg
    End Function

    ''' <summary>
    ''' Writes one file of the current group into its pid folder; FileMode.Create overwrites it.
    ''' </summary>
    Private Sub WriteFile(ByVal FileName As String, ByVal Text As String, ByVal Encoding As System.Text.Encoding)
        ' FileMode.Create truncates an existing file of the same name in the folder GeneratePage
        ' created.
        Dim fs As New FileStream(_ServerMapPath & _pid & "\" & FileName, FileMode.Create, FileAccess.Write, FileShare.Write)
        Dim sw As New StreamWriter(fs, Encoding)
        Try
            sw.Write(Text)
        Finally
            ' Closing the writer flushes its buffered, encoded text into fs before the stream is
            ' released, so the writer has to be closed first.
            sw.Close()
            fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the .aspx, .aspx.cs and .aspx.designer.cs files of the current group by the codept
    ''' and formtype rules of GenerateCode.Generatemodelg, each through this class's own generator.
    ''' </summary>
    Private Sub Generatemodelg()
        ' str stays Nothing unless the grid branch runs; VB compares Nothing as an empty string,
        ' so the "noquery" check below is then False.
        Dim str As String
        Dim flag As Boolean = False
        ' Cleared per group because CtrlStr appends every field's init code to this shared field.
        CtrlVBInit = ""

        Try
            ' If the UseLanguage key is absent, ToLower throws; the catch below turns that into an
            ' error line and no file of this group is written.
            If System.Configuration.ConfigurationManager.AppSettings("UseLanguage").ToLower = "vb" Then
                Language = "VBM"
            Else
                Language = "CSM"
            End If
            ' A codept not listed in any Case writes nothing and leaves flag False, so the group
            ' adds no report line at all.
            Select Case _codept
                Case "01", "02", "06", "07", "09", "10", "11", "12", "13", "14", "16", "17", "18", "19"
                    If _formtype = "bf" Then
                        ' A codept 17 detail form ("bf") writes no files.
                        If _codept <> "17" Then
                            flag = True
                            WriteFile(_gid & ".aspx", GenerateFormAspx, System.Text.Encoding.UTF8)
                            ' The template is read from gen\<Language>\; GenerateFormAspx runs
                            ' first and fills CtrlVBInit, which GenerateFormVB then rebuilds at
                            ' its //{Control Init} marker.
                            WriteFile(_gid & ".aspx.cs", GenerateFormVB("generate_BF_cs.aspx.cs.txt"), System.Text.Encoding.UTF8)
                            WriteFile(_gid & ".aspx.designer.cs", GenerateDesigner, System.Text.Encoding.UTF8)
                        End If
                    ElseIf _formtype = "f" Then
                        flag = True
                        ' This class has no form-with-edit-grid generator (GenerateFormAspx17), so a
                        ' codept 17 form is written like every other form.
                        WriteFile(_gid & ".aspx", GenerateFormAspx, System.Text.Encoding.UTF8)
                        WriteFile(_gid & ".aspx.cs", GenerateFormVB("generate_F_cs.aspx.cs.txt"), System.Text.Encoding.UTF8)
                        WriteFile(_gid & ".aspx.designer.cs", GenerateDesigner, System.Text.Encoding.UTF8)
                    ElseIf _formtype = "bg" Then
                        ' As with "bf", codept 17 writes nothing for a "bg" group.
                        If _codept <> "17" Then
                            flag = True
                            WriteFile(_gid & ".aspx", GenerateFormBG("generate_BG.aspx.txt"), System.Text.Encoding.UTF8)
                            WriteFile(_gid & ".aspx.cs", GenerateFormBG("generate_BG.aspx.cs.txt"), System.Text.Encoding.UTF8)
                            WriteFile(_gid & ".aspx.designer.cs", GenerateDesigner, System.Text.Encoding.UTF8)
                        End If
                    ElseIf _formtype = "g" Then
                        flag = True
                        ' Codept 19 grids use the edit-grid templates, and GenerateFormG is not
                        ' called, so str stays Nothing.
                        If _codept = "19" Then
                            WriteFile(_gid & ".aspx", GenerateEditGrid("generate_G_19.aspx.txt"), System.Text.Encoding.UTF8)
                            WriteFile(_gid & ".aspx.cs", GenerateFormGvb("generate_G_19.aspx.cs.txt"), System.Text.Encoding.UTF8)
                            WriteFile(_gid & ".aspx.designer.cs", GenerateDesigner, System.Text.Encoding.UTF8)
                        Else
                            ' GenerateFormG returns either the .aspx text or the marker "noquery".
                            str = GenerateFormG() '(系統配置)必須寫在大檔頭檔案
                            ' As in the VB twin, "noquery" leaves an empty .aspx and no code files.
                            If str = "noquery" Then
                                WriteFile(_gid & ".aspx", "", System.Text.Encoding.UTF8)
                            Else
                                WriteFile(_gid & ".aspx", str, System.Text.Encoding.UTF8)
                                ' Unlike the .aspx, the grid's code files are written in
                                ' Encoding.Default, the system ANSI code page, not UTF-8.
                                WriteFile(_gid & ".aspx.cs", GenerateFormGvb("generate_G.aspx.cs.txt"), System.Text.Encoding.Default)
                                WriteFile(_gid & ".aspx.designer.cs", GenerateDesigner, System.Text.Encoding.Default)
                            End If
                        End If
                    End If
                ' Codepts 05 and 03 ignore formtype: every group, whatever its type, gets
                ' batch-style files in Encoding.Default.
                Case "05" '正常結案一欄
                    flag = True
                    WriteFile(_gid & ".aspx", GenerateFormBatch("generate_R.aspx.txt"), System.Text.Encoding.Default)
                    WriteFile(_gid & ".aspx.cs", GenerateFormBatch("generate_R.aspx.cs.txt"), System.Text.Encoding.Default)
                    WriteFile(_gid & ".aspx.designer.cs", GenerateDesigner, System.Text.Encoding.Default)
                Case "03"
                    flag = True
                    WriteFile(_gid & ".aspx", GenerateFormBatch("generate_batch.aspx.txt"), System.Text.Encoding.Default)
                    WriteFile(_gid & ".aspx.cs", GenerateFormBatch("generate_batch.aspx.cs.txt"), System.Text.Encoding.Default)
                    WriteFile(_gid & ".aspx.designer.cs", GenerateDesigner, System.Text.Encoding.Default)
            End Select

            ' The no-query message replaces the success line: Exit Sub skips it even though flag
            ' was already set at the grid branch.
            If str = "noquery" Then
                _returnmsg = _returnmsg & vbCrLf & _gid & "沒有選擇查詢條件字段！"
                Exit Sub
            End If

            ' flag is set before the writes, but an exception in any write jumps to the catch, so
            ' the success line only follows a group whose writes all finished.
            If flag Then
                _returnmsg = _returnmsg & vbCrLf & "產生(" & _gid & ".aspx , " & _gid & ".aspx.cs),保存在" & _ServerMapPath & _pid & " 目錄下"
            End If

        Catch ex As Exception
            ' The failure is reported and GeneratePage's loop goes on with the next group; files
            ' already written for this group stay on disk.
            _returnmsg = _returnmsg & vbCrLf & "有錯誤產生！" & ex.Message & vbCrLf
        End Try

    End Sub

#Region "生成Form aspx文件"
    ''' <summary>
    ''' Builds the whole page: register directives, a toolbar chosen by formtype, then each
    ''' displayed field as a label cell plus a control cell inside a six-column table.
    ''' </summary>
    Private Function GenerateFormAspx() As String

        Dim aspx As New Text.StringBuilder
        Dim htmlbody As New Text.StringBuilder
        Dim i As Int32 = 0
        Dim PageLoadbody As Text.StringBuilder '页面主table
        Dim CtrlHtml As String
        Dim Span As String
        Dim dr As DataRow
        ' The table schema is used only to read each field's column MaxLength into len.
        Dim FstDt As BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass
        Dim tb As DataTable = FstDt.GetDataTableSchemaOnly(_tbname)
        Dim at As DataRow()
        ' Fields are laid out in porder order.
        at = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")

        aspx.Append("<%@ register tagprefix='belneren' namespace='Belneren.Web.UI.WebControls' assembly='Belneren.Web' %>" & vbCrLf)
        aspx.Append("<%@ register tagprefix='oish' namespace='Belneren.Web.UI.HtmlControls' assembly='Belneren.Web' %>" & vbCrLf)
        aspx.Append("<%@ Register Assembly=""Belneren.Web.Business"" Namespace=""Belneren.Web.Business"" TagPrefix=""Belneren"" %>" & vbCrLf)
        aspx.Append("<%@ register assembly=""System.Web.Extensions, Version=3.5.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35"" namespace=""System.Web.UI"" tagprefix=""asp"" %>" & vbCrLf)
        ' Inherits names the class "<pid>.<gid>" and Codebehind names "<gid>.aspx.cs", the file
        ' that Generatemodelg writes next to this page.
        aspx.Append("<%@ Page Language='C#' AutoEventWireup='true' Codebehind=" & _gid & ".aspx.cs Inherits=""" & _pid & "." & _gid & """%>" & vbCrLf)
        aspx.Append("<!DOCTYPE HTML PUBLIC '-//W3C//DTD HTML 4.0 Transitional//EN'>" & vbCrLf)
        aspx.Append("<html>" & vbCrLf & vbTab & "<head>" & vbCrLf & "<title>" & _gid & "</title>" & vbCrLf)

        ' Only "bf" and "f" get a stylesheet and a toolbar, the two formtypes for which
        ' Generatemodelg calls this method.
        If _formtype = "bf" Then
            aspx.Append("       <link href='../common/stylesbf.css' type='text/css' rel='stylesheet'>" & vbCrLf)
        ElseIf _formtype = "f" Then
            aspx.Append("       <link href='../common/styles.css' type='text/css' rel='stylesheet'>" & vbCrLf)
        End If

        ' Declares utf-8, the encoding in which Generatemodelg writes this form .aspx.
        aspx.Append("<meta http-equiv='Content-Type' content='text/html; charset=utf-8'>")
        aspx.Append("   </head>" & vbCrLf)
        aspx.Append("<body>" & vbCrLf)
        aspx.Append("<form id='Form1' method='post' runat='server'>" & vbCrLf)

        If _formtype = "bf" Then
            aspx.Append("<Belneren:sDetailFormToolBar id='btn' runat='server'  OnToolBarClick='btn_ToolBarClick' DataSchema=""" & _gid & """></Belneren:sDetailFormToolBar><br />" & vbCrLf)
        ElseIf _formtype = "f" Then
            aspx.Append("<Belneren:sMasterFormToolBar id='btn' runat='server'  OnToolBarClick='btn_ToolBarClick' DataSchema=""" & _gid & """></Belneren:sMasterFormToolBar><br />" & vbCrLf)
        End If
        htmlbody.Append("<Belneren:iPanel id='Panel1' runat='server'>" & vbCrLf)
        If _formtype = "bf" Then
            htmlbody.Append("<table class='table' id='bftable' bordercolor='#666666' border='1' style='border-color:#666666;border-width:1px;border-style:solid;font-size:10pt;border-collapse:collapse;'><tr>" & vbCrLf)
        Else
            htmlbody.Append("<table class='table' bordercolor='#666666' border='1' style='border-color:#666666;border-width:1px;border-style:solid;font-size:10pt;border-collapse:collapse;'><tr>" & vbCrLf)
        End If
        Dim j As Int32
        Dim HiddenStr As String = ""
        Dim Dvbody As String
        Dvbody = ""
        CtrlHtml = ""
        ' Each field is handled on one of two paths: isdisplay "1" is laid out in the table and
        ' isdisplay "0" becomes a hidden input. Any other value adds nothing to the page.
        For Each dr In at

            ' len is a class field that CtrlStr and ShowCtrlBody read, so it must be set before
            ' CtrlStr; fields missing from the table get 1, and non-string columns report
            ' DataColumn.MaxLength -1, so both end up 100px wide.
            len = 1
            If tb.Columns.Contains(dr.Item("fid")) Then
                len = tb.Columns.Item(dr.Item("fid")).maxlength
            End If

            If dr.Item("isdisplay") = "1" Then

                ' i counts the cells used in the current six-cell row; an exactly full row is
                ' closed only when the next visible field arrives.
                If i Mod 6 = 0 And i > 0 Then  '换行
                    i = 0
                    htmlbody.Append("</tr><tr>")
                End If

                ' A field needs one label cell plus colspan control cells. With i=2 and colspan 3,
                ' j=6 fits and i becomes 6. With i=4 and colspan 2, j=7, so two empty cells pad
                ' the row, a new row opens and i becomes 3.
                j = i + 1 + dr.Item("colspan")
                If j > 6 Then                         '判断是否超出范围
                    j = 6 - i                         '计算需要补空td的个数
                    For m As Int32 = 1 To j
                        htmlbody.Append("<td>" & "</td>")
                    Next
                    i = 1 + dr.Item("colspan")
                    htmlbody.Append("</tr><tr>")   '换行
                Else
                    i = j
                End If

                Span = " colspan='" & dr.Item("colspan") & "'"
                htmlbody.Append("<td>" & dr.Item("fname") & "</td>")
                htmlbody.Append("<td " & Span & ">" & vbCrLf)

                CtrlHtml = CtrlStr(dr)
                htmlbody.Append(CtrlHtml & vbCrLf)
                htmlbody.Append("</td>" & vbCrLf)
                ' Validator markup in msgval is collected and emitted after the panel, outside the
                ' table.
                If dr.Item("msgval") <> "" Then
                    Dvbody += dr.Item("msgval") + vbCrLf
                End If
            ElseIf dr.Item("isdisplay") = "0" Then
                HiddenStr += "<oish:iHtmlInputHidden  runat='server' id='" & dr.Item("fid") & "'/>" & vbCrLf
            End If
        Next

        ' Pads the last row to six cells, e.g. i=4 adds two empty cells; with i=0 nothing is
        ' added.
        If i > 0 Then                             '  最后一行多余 td 处理
            j = 6 - i
            For m As Int32 = 1 To j
                htmlbody.Append("<td>" & "</td>")
            Next
        End If

        htmlbody.Append("</tr></table>" & vbCrLf)
        htmlbody.Append(HiddenStr)
        htmlbody.Append("</belneren:ipanel>" & vbCrLf)

        If Dvbody <> "" Then
            htmlbody.Append(Dvbody)
        End If

        ' Append returns the same builder, so PageLoadbody and aspx are one object holding header
        ' and body.
        PageLoadbody = aspx.Append(htmlbody)

        PageLoadbody.Append("</form></body></html>")

        tb.Dispose()

        Return PageLoadbody.ToString
    End Function
    ''' <summary>
    ''' Maps the control code (codeft, or codeftg for codept 19) to a tag and also appends the
    ''' field's ControlInit code to CtrlVBInit as a side effect.
    ''' </summary>
    Private Function CtrlStr(ByVal dr As DataRow) As String
        Dim CtrlType As String   '控件类型
        Dim FieldType As String
        Dim CtrlHtml As String = ""
        CtrlType = dr.Item("codeft").ToString
        FieldType = dr.Item("fieldtype").ToString
        If _codept = "19" Then
            CtrlType = dr.Item("codeftg").ToString()
        End If
        Select Case CtrlType
            Case "01"
                ' Code "01" depends on fieldtype; only "string" gets MaxLength from len, and an
                ' unlisted fieldtype yields empty markup while ControlInit is still appended.
                Select Case FieldType
                    Case "string"
                        CtrlHtml += "<belneren:itextbox "
                        CtrlHtml += ShowCtrlBody(dr)
                        CtrlHtml += " MaxLength='" & len.ToString & "' ></belneren:itextbox>"
                    Case "numeric"
                        CtrlHtml += "<belneren:itextboxnumeric "
                        CtrlHtml += ShowCtrlBody(dr)
                        CtrlHtml += " ></belneren:itextboxnumeric>"
                    Case "int"
                        CtrlHtml += "<belneren:itextboxnumeric "
                        CtrlHtml += ShowCtrlBody(dr)
                        CtrlHtml += " NumericType='ItemIsInt' ></belneren:itextboxnumeric>"
                    Case "money"
                        CtrlHtml += "<belneren:itextboxnumeric "
                        CtrlHtml += ShowCtrlBody(dr)
                        CtrlHtml += "  NumericType='ItemIsMoney'></belneren:itextboxnumeric>"
                    Case "date"
                        CtrlHtml += "<belneren:itextboxdate "
                        CtrlHtml += ShowCtrlBody(dr)
                        CtrlHtml += " DateType='ItemIsDate'></belneren:itextboxdate>"
                    Case "ItemIsIntegerMoney"
                        CtrlHtml += "<belneren:itextboxnumeric "
                        CtrlHtml += ShowCtrlBody(dr)
                        CtrlHtml += "  NumericType='ItemIsIntegerMoney'></belneren:itextboxnumeric>"
                    Case "Idy"
                        CtrlHtml += "<belneren:itextboxnumeric "
                        CtrlHtml += ShowCtrlBody(dr)
                        CtrlHtml += " NumericType='ItemIsInt' ></belneren:itextboxnumeric>"
                    Case "month"
                        CtrlHtml += "<belneren:itextboxdate "
                        CtrlHtml += ShowCtrlBody(dr)
                        CtrlHtml += "  DateType='ItemIsMonth'></belneren:itextboxdate>"
                End Select
            Case "02"
                CtrlHtml += "<belneren:icheckbox "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></belneren:icheckbox>"
            Case "03"
                CtrlHtml += "<belneren:idropdownlist "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></belneren:idropdownlist>"
            Case "04"
                ' ShowCtrlBody's output begins with a space, so a tag name can be followed by it
                ' directly.
                CtrlHtml += "<belneren:iradiobuttonlist"
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></belneren:iradiobuttonlist>"
            Case "05"
                CtrlHtml += "<belneren:itextbox textmode='multiline' style='height:100px;width:500px;'"
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></belneren:itextbox>"
            ' Code "06" yields no markup, since VB Case blocks do not fall through to "08".
            Case "06"
            Case "08"
                CtrlHtml += "<belneren:ilabel "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></belneren:ilabel>"
            Case "09"
                CtrlHtml += "<belneren:iListBox "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></belneren:ilistbox>"
            Case "10"
                CtrlHtml += "<asp:button  "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></asp:button>"
            Case "11"
                CtrlHtml += "<belneren:iSelectForm "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></belneren:iSelectForm>"
            Case "12"
                CtrlHtml += "<belneren:iDropDownInput "
                CtrlHtml += ShowCtrlBody(dr)
                ' If the displaytype column is absent or holds DBNull, the exception is swallowed
                ' and the attribute is left out.
                Try
                    CtrlHtml &= " DisplayType='" + dr.Item("displaytype") + "' "
                Catch ex As Exception

                End Try
                CtrlHtml += "></belneren:iDropDownInput>"
            Case "13"
                CtrlHtml += "<asp:button  "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></asp:button>"
            Case "14"
                CtrlHtml += "<asp:button  "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></asp:button>"
            Case "15"
                CtrlHtml += "<belneren:iSelectDate "
                CtrlHtml += ShowCtrlBody(dr)
                CtrlHtml += "></belneren:iSelectDate>"
        End Select
        CtrlVBInit += ControlInit(dr)

        Return CtrlHtml
    End Function

    ''' <summary>
    ''' 形成Html
    ''' </summary>
    Private Function ShowCtrlBody(ByVal dr As DataRow) As String
        Dim ctrlbody As String = ""
        ' Grid edit controls get the suffix "_GridViewEdit", e.g. fid qty becomes id
        ' qty_GridViewEdit; the trailing """"c is a single quote-mark Char closing the attribute.
        If _codept = "19" Or (_codept = "17" And ModularService.GetFormType(dr("gid")) = "bg") Or _codept = "03" Then
            ctrlbody &= " runat='server' id=""" + dr("fid") + "_GridViewEdit" + """"c
        Else
            ctrlbody &= " runat='server' id=""" & dr("fid") & """"c
        End If

        ' Codept 19 reads the grid-specific columns ending in g and adds no Title; other codepts
        ' read the plain columns.
        If _codept = "19" Then
            If dr("isdisable") = 1 Then
                ctrlbody += " readonly ='true' "
            End If
            If dr("allownullg") = "0" Then
                ctrlbody += " allownull=false"
            End If
            If dr("autopbg") = 1 Then
                ctrlbody += " autopostback='true' "
            End If
            If dr("datatextdg") <> "" And dr("datavaluedg") <> "" Then
                ctrlbody &= " datatextfield=" & dr("datatextdg") & " datavaluefield=" & dr("datavaluedg")
            End If
        Else
            ctrlbody &= " Title =""" + dr("fname") + """"c + " "
            If dr("isdisable") = 1 Then
                ctrlbody += " readonly ='true' "
            End If
            If dr("allownull") = "0" Then
                ctrlbody += " allownull=false"
            End If
            If dr("autopb") = 1 Then
                ctrlbody += " autopostback='true' "
            End If
            ' Both the text and the value field names must be non-empty; they are written without
            ' quotes.
            If dr("datatextd") <> "" And dr("datavalued") <> "" Then
                ctrlbody &= " datatextfield=" & dr("datatextd") & " datavaluefield=" & dr("datavalued")
            End If
        End If

        ' Width follows len: 30 or less gives 100px, 31 to 60 gives 300px (e.g. 40), and more
        ' gives 500px.
        If len <= 30 Then
            ctrlbody += " width='100px'"
        ElseIf len > 30 And len <= 60 Then
            ctrlbody += " width='300px'"
        Else
            ctrlbody += " width='500px'"
        End If

        Return ctrlbody
    End Function
#End Region

#Region " 生成数据库操作VB文件 "
    ''' <summary>
    ''' Copies a template line by line from gen\&lt;Language&gt;\FileName and replaces the known
    ''' placeholders in each line. A line that had a placeholder gets an extra CRLF and is therefore
    ''' followed by a blank line.
    ''' </summary>
    Private Function GenerateFormVB(ByVal FileName As String) As String
        Dim strFile As String
        Dim objWriter As New Text.StringBuilder
        Dim objReader As FileStream
        Dim flag As Boolean
        Dim templine As String
        Dim fileStreamReader As StreamReader
        Dim dr As DataRow
        Dim at As DataRow()

        '控件初始赋值
        Dim ctrlHtml As String
        Dim col As Int32
        Dim str As String
        '控件初始赋值
        '数据SQL
        Dim ExDataSql As String
        Dim JoinSql As String
        Dim gid As String
        Dim SqlStr As String
        Dim TbName As String
        Dim ClassName As String
        Dim Sql As String
        Dim Str1 As String()
        Dim FidRow As DataRow
        Dim dt As BaseDataProvider
        Dim Tb As DataTable
        Dim PKarowid As DataRow()  '获取主键名串
        Dim partid_pk As String

        Dim PrimcKey As DataColumn
        '数据SQL
        objReader = New FileStream(_ServerMapPath & "gen\" & Language & "\" & FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        fileStreamReader = New StreamReader(objReader, System.Text.Encoding.UTF8)

        ' Peek returns -1 at end of stream, which ends the loop.
        Do While fileStreamReader.Peek > -1
            templine = fileStreamReader.ReadLine   '行数据
            flag = False
            'namespace_pid
            If InStr(templine, "{namespace_pid}") Then
                templine = Replace(templine, "{namespace_pid}", _pid) & vbCrLf
            End If
            '{BodyFormID}
            If InStr(templine, "//{BodyFormID}") <> 0 Then
                ' For any codept other than these four, the //{BodyFormID} marker stays in the
                ' line unchanged.
                Select Case _codept
                    Case "02", "07"
                        templine = Replace(templine, "//{BodyFormID}", "") & vbCrLf '浮动窗体
                    Case "09", "10"
                        templine = Replace(templine, "//{BodyFormID}", "btn.BodyFormID = ""bftable"";") & vbCrLf '详细编辑
                End Select
                flag = True
            End If
            '工具栏isDisplay
            If InStr(templine, "{btn_isDisplay}") <> 0 Then
                ' Codepts not listed leave {btn_isDisplay} in the output as literal text.
                Select Case _codept
                    Case "02", "07", "01"  '选择
                        templine = Replace(templine, "{btn_isDisplay}", "true") & vbCrLf
                    Case "09", "10", "14", "19", "11", "17"  '新增
                        templine = Replace(templine, "{btn_isDisplay}", "false") & vbCrLf
                End Select
            End If
            If InStr(templine, "{DataSchema}") <> 0 Then
                templine = Replace(templine, "{DataSchema}", _gid) & vbCrLf
            End If
            '将控件写入主区域
            If InStr(templine, "//{Control Init}") <> 0 Then
                ' Rebuilt from every apfield row of the group, hidden ones included, replacing
                ' what CtrlStr accumulated while the .aspx was built.
                CtrlVBInit = ""
                at = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")

                For Each dr In at
                    CtrlVBInit += ControlInit(dr)
                Next
                templine = Replace(templine, "//{Control Init}", CtrlVBInit) & vbCrLf
            End If
            ' Create final Autoid
            If InStr(templine, "//{Create final Autoid}") <> 0 Then
                ' The marker is replaced by the text of the PostbackAutoID field.
                templine = Replace(templine, "//{Create final Autoid}", PostbackAutoID) & vbCrLf
            End If
            ' The grid query comes from the page group's "bg" group, gid and table, not from the
            ' current group; only fields that are displayed and have both a lookup table and a
            ' text column contribute.
            If InStr(templine, "{GridSql}") <> 0 Then '页面的数据源
                gid = ModularService.GetGid(_pgid, "bg")
                TbName = ModularService.GetTableName(gid)
                ExDataSql = " select " & TbName & ".*  "
                at = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" & gid & "' and isDisplay='1' and extbname<>'' and datatextl<>''", "porder asc")

                For Each FidRow In at
                    ' An alias after " as " names the joined table, e.g. ExTbName "dept as d" with
                    ' datatextl name adds ",d.name as  d_name".
                    If InStr(FidRow.Item("ExTbName"), " as ") Then
                        ClassName = Split(FidRow.Item("ExTbName"), " as ")(1)
                    Else
                        ClassName = FidRow.Item("ExTbName")
                    End If
                    ExDataSql += "," & ClassName & "." & FidRow.Item("datatextl") & " as  " & ClassName & "_" & FidRow.Item("datatextl")
                    ' Join pieces are separated by "@@"; a piece containing "#s" is replaced by
                    ' the user id with no leading space, so "a.uid=@@#s" with user bob gives "
                    ' a.uid=bob".
                    Str1 = Split(FidRow.Item("JoinConditions"), "@@")
                    For Each Sql In Str1
                        If InStr(Sql, "#s") <> 0 Then
                            JoinSql += _userid
                        Else
                            JoinSql = JoinSql & " " & Sql
                        End If
                    Next
                Next
                '生成条件
                dt = Belneren.Web.DataAccess.DbSelector.GetDbClass
                ' Key columns come from the current group's table but are prefixed with the bg
                ' table name. Several keys are joined with " and "; a table without a key leaves
                ' nothing after "where".
                Tb = dt.GetDataTableSchemaOnly(ModularService.GetTableName(_gid))
                partid_pk = ""
                For Each PrimcKey In Tb.PrimaryKey
                    If partid_pk <> "" Then
                        partid_pk += " and "
                    End If
                    ' Each key becomes a C# expression reading the query string of the same name,
                    ' with null read as "" and quotes doubled, e.g. orders.id='"+
                    ' (Request.QueryString["id"] ?? "").Replace("'", "''") + "'.
                    partid_pk += TbName & "." & PrimcKey.ColumnName & "='""+ (Request.QueryString[""" & PrimcKey.ColumnName & """] ?? """").Replace(""'"", ""''"") + ""'"
                Next
                dt.Disconnect()
                Tb.Dispose()
                '生成条件
                SqlStr = ""
                ' Emits four C# statements that build SqlStr in the generated page: select list,
                ' from, joins, then the where clause.
                SqlStr &= "    SqlStr =""" & ExDataSql & """;" & vbCrLf
                SqlStr &= "    SqlStr+="" from " & TbName & """;" & vbCrLf
                SqlStr &= "    SqlStr+=""" & JoinSql & """;" & vbCrLf
                SqlStr &= "    SqlStr+="" where " & partid_pk & """;"
                templine = Replace(templine, "{GridSql}", SqlStr) & vbCrLf
            End If
            ' Each template line keeps its own line break, since ReadLine strips the original one.
            objWriter.Append(templine & vbCrLf)
        Loop

        fileStreamReader = Nothing
        objReader.Close()
        Return objWriter.ToString
    End Function
#End Region
    ''' <summary>
    ''' Set by GenerateFormAspx for each field just before CtrlStr, which passes it on to
    ''' ShowCtrlBody for MaxLength and width.
    ''' </summary>
    Private len As Int32
    ''' <summary>
    ''' Holds the control init code for the current group; it is cleared per group and again at the
    ''' //{Control Init} marker.
    ''' </summary>
    Private CtrlVBInit As String
    Private PostbackAutoID As String

End Class
