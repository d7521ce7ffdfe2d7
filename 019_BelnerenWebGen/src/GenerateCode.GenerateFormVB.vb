Imports Belneren.Web.HeaderBar
Imports Belneren.Web.Modular
Imports Belneren.Web.MoudleTree
Imports Belneren.Web.DataAccess
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Web
Imports System
Imports System.Text
Imports System.IO

Partial Public Class GenerateCode

    ''生成每个DataRow ,对应 html 和 vb 控件
    Private Function CtrlStr(ByVal dr As DataRow) As String


        ' Builds the markup for one field row. The outer switch on codeft picks the control kind.
        ' For codeft "01", the inner switch on fieldtype picks the text box variant and its
        ' NumericType or DateType attribute. An unmatched codeft or fieldtype, including "06",
        ' returns an empty string, but the field's init code is still appended at the end.
        Dim sb As String = ""
        Select Case dr("codeft").ToString
            Case "01" : Select Case dr("fieldtype").ToString
                    Case "string"
                        sb &= "<belneren:itextbox "
                        sb &= ShowCtrlBody(dr)
                        ' MaxLength takes the current value of len, the same value ShowCtrlBody
                        ' uses to choose the width, so len must already hold this row's length
                        ' when CtrlStr runs.
                        sb &= " MaxLength='" & len.ToString & "' ></belneren:itextbox>"

                    Case "numeric"
                        sb &= "<belneren:itextboxnumeric "
                        sb &= ShowCtrlBody(dr)
                        sb &= " ></belneren:itextboxnumeric>"
                    Case "int"
                        sb &= "<belneren:itextboxnumeric "
                        sb &= ShowCtrlBody(dr)
                        sb &= " NumericType='ItemIsInt' ></belneren:itextboxnumeric>"
                    Case "money"
                        sb &= "<belneren:itextboxnumeric "
                        sb &= ShowCtrlBody(dr)
                        sb &= "  NumericType='ItemIsMoney'></belneren:itextboxnumeric>"
                    Case "date"
                        sb &= "<belneren:itextboxdate "
                        sb &= ShowCtrlBody(dr)
                        sb &= " DateType='ItemIsDate'></belneren:itextboxdate>"
                    Case "ItemIsIntegerMoney"
                        sb &= "<belneren:itextboxnumeric "
                        sb &= ShowCtrlBody(dr)
                        sb &= "  NumericType='ItemIsIntegerMoney'></belneren:itextboxnumeric>"
                    ' "Idy" renders exactly like "int", as an integer-only numeric box.
                    Case "Idy" '计算公式
                        sb &= "<belneren:itextboxnumeric "
                        sb &= ShowCtrlBody(dr)
                        sb &= " NumericType='ItemIsInt' ></belneren:itextboxnumeric>"
                    Case "month" '月份
                        sb &= "<belneren:itextboxdate "
                        sb &= ShowCtrlBody(dr)
                        sb &= "  DateType='ItemIsMonth'></belneren:itextboxdate>"

                End Select
            Case "02" : sb &= "<belneren:icheckbox " & ShowCtrlBody(dr) & "></belneren:icheckbox>"
            Case "03"
                sb &= "<belneren:idropdownlist " & ShowCtrlBody(dr) & "></belneren:idropdownlist>"
            ' No space is needed after the tag name because ShowCtrlBody's result always begins
            ' with " runat".
            Case "04" : sb &= "<belneren:iradiobuttonlist" & ShowCtrlBody(dr) & "></belneren:iradiobuttonlist>"
            Case "05" : sb &= "<belneren:itextbox textmode='multiline' style='height:100px;width:500px;'" & ShowCtrlBody(dr) & "></belneren:itextbox>"
            Case "06" '文件上传

            Case "08" : sb &= "<belneren:ilabel " & ShowCtrlBody(dr) & "></belneren:ilabel>" '字符操作
            Case "09" : sb &= "<belneren:iListBox " & ShowCtrlBody(dr) & "></belneren:ilistbox>" '过程操作
            ' Codes "10", "13" and "14" all emit the same plain asp:button, so the markup alone
            ' does not tell them apart.
            Case "10" : sb &= "<asp:button  " & ShowCtrlBody(dr) & "></asp:button>" '文件操作
            Case "11" : sb &= "<belneren:iSelectForm " & ShowCtrlBody(dr) & "></belneren:iSelectForm>" '选择表单  2012-02-02
            Case "12" : sb &= "<belneren:iDropDownInput " & ShowCtrlBody(dr) & "></belneren:iDropDownInput>" '下拉自动匹配  2012-04-18
            Case "13" : sb &= "<asp:button  " & ShowCtrlBody(dr) & "></asp:button>" '工作流启动
            Case "14" : sb &= "<asp:button  " & ShowCtrlBody(dr) & "></asp:button>" '工作流启动取回
            Case "15" : sb &= "<belneren:iSelectDate " & ShowCtrlBody(dr) & "></belneren:iSelectDate>" '选择 年 月  

        End Select
        ' Besides returning markup, each call appends this field's init code to CtrlVBInit.
        ' GenerateFormVB later puts that text in place of '{Control Init}, so every CtrlStr call
        ' must run before the template is expanded.
        CtrlVBInit &= ControlInit(dr)
        Return sb

    End Function

    ''生成控件body
    Private Function ShowCtrlBody(ByVal dr As DataRow) As String

        ' Builds the attribute text shared by every control tag. When _codept is "19", or "17"
        ' with a "bg" form type, the id gets a suffix; for example, fid "qty" becomes id
        ' "qty_GridViewEdit". Because VB's And and Or do not short-circuit, GetFormType is called
        ' for every row whatever _codept is.
        Dim sb As String = ""
        If (_codept = "19" Or (_codept = "17" And DataAccess.ModularService.GetFormType(dr("gid")) = "bg")) Then
            sb = sb & " runat='server' id=""" + dr("fid") + "_GridViewEdit" + """"
        Else
            sb = sb & " runat='server' id=""" & dr("fid") & """"
        End If

        ' The flags rely on VB's loose conversion of DataRow values, and allownull=false is added
        ' only when the column is exactly "0".
        If dr("isdisable") = 1 Then sb &= " readonly ='true' "
        If dr("allownull") = "0" Then sb &= " allownull=false"
        If dr("autopb") = 1 Then sb &= " autopostback='true' "
        If dr("fieldtip") <> "" Then sb &= " tooltip=""" & dr("fieldtip") & """"

        ' Both binding attributes are written only when both names are non-empty, and they are
        ' written unquoted.
        If dr("datatextd") <> "" And dr("datavalued") <> "" Then
            sb &= " datatextfield=" & dr("datatextd") & " datavaluefield=" & dr("datavalued")
        End If


        ' Width comes from len: up to 30 gives 100px, 31 to 60 gives 300px, and anything larger
        ' gives 500px. For example, a len of 45 gives width='300px'.
        If len <= 30 Then
            sb &= " width='100px'"
        ElseIf len > 30 And len <= 60 Then
            sb &= " width='300px'"
        Else
            sb &= " width='500px'"
        End If
        Return sb
    End Function



    ''' <summary>
    ''' Expands a template read as UTF-8 from gen\&lt;Language&gt;\FileName under _ServerMapPath,
    ''' one line at a time. Placeholders are filled from state set earlier: {BodyFormID} depends on
    ''' _codept, {DataSchema} becomes _gid, '{Control Init} becomes CtrlVBInit, '{Create final
    ''' Autoid} becomes PostbackAutoID, and {GridSql} becomes generated query-building code. Returns
    ''' the whole expanded text.
    ''' </summary>
    Private Function GenerateFormVB(ByVal FileName As String) As String

        ''保持原有的 class 名称 ，方便调用
        Dim fs As New FileStream(_ServerMapPath & "gen\" & Language & "\" & FileName, FileMode.Open, FileAccess.Read, FileShare.Read)

        Dim sr As New StreamReader(fs, System.Text.Encoding.UTF8)
        Dim line As String
        Dim sb As New StringBuilder

        Try
        ' Peek returns -1 at end of stream, so every line, including the last, is processed.
        Do While sr.Peek() > -1
            line = sr.ReadLine()
            Dim bf As Boolean = False
            ' For _codept values other than 02, 07, 09 and 10, the line passes through with
            ' {BodyFormID} still in it.
            If InStr(line, "{BodyFormID}") <> 0 Then
                Select Case _codept
                    Case "02", "07"
                        ' A replaced line gets one vbNewLine here and another at Append, so each
                        ' substituted line is followed by a blank line.
                        line = Replace(line, "{BodyFormID}", "") & vbNewLine
                    Case "09", "10"
                        line = Replace(line, "{BodyFormID}", "btn.BodyFormID = ""bftable""") & vbNewLine
                    Case Else

                End Select
                bf = True

            End If
            If InStr(line, "{DataSchema}") <> 0 Then line = Replace(line, "{DataSchema}", _gid) & vbNewLine

            If InStr(line, "'{Control Init}") <> 0 Then
                line = Replace(line, "'{Control Init}", CtrlVBInit) & vbNewLine ''React-032-1
            End If
            If InStr(line, "'{Create final Autoid}") <> 0 Then ''生成保存以后的重定向地址
                line = Replace(line, "'{Create final Autoid}", PostbackAutoID) & vbNewLine
            End If

            ''生成查询语句
            If InStr(line, "{GridSql}") <> 0 Then
                Dim SelectSql As String
                Dim SqlStr As String
                ' For {GridSql}, the query is built against the table of the "bg" form of program
                ' _pgid: all of its columns plus one aliased column for each joined display field.
                Dim bdgid As String = DataAccess.ModularService.GetGid(_pgid, "bg")
                Dim tbname As String = DataAccess.ModularService.GetTableName(bdgid)
                SelectSql = " select " & tbname & ".*  "
                Dim WhereSql As String

                ' Only displayed fields that have both an external table and a display-text column
                ' contribute. Ordering by porder keeps the extra columns in field order.
                Dim dRows As DataRow() = iXmlProvider.SelectRecords("apfield", "gid='" & bdgid & "' and isDisplay='1' and extbname<>'' and datatextl<>''", "porder asc")
                For Each drrow As DataRow In dRows
                    Dim extab As String
                    ' An ExTbName of "dept as d" gives the alias "d", so the column becomes d.name
                    ' as d_name. Without " as ", the table name itself is used.
                    If InStr(drrow("ExTbName"), " as ") <> 0 Then
                        extab = Split(drrow("ExTbName"), " as ")(1)
                    Else
                        extab = drrow("ExTbName")
                    End If

                    SelectSql += "," & extab & "." & drrow("datatextl") & " as  " & extab & "_" & drrow("datatextl")
                    ' Parts of JoinConditions separated by "@@" are appended with a leading space.
                    ' A part containing "#s" is replaced whole by _userid, with no space. WhereSql
                    ' starts as Nothing, which VB's &= treats as an empty string.
                    Dim iSplit As String() = Split(drrow("JoinConditions"), "@@") ''连接条件
                    For Each sstr As String In iSplit
                        If InStr(sstr, "#s") <> 0 Then  ''指向自己
                            WhereSql &= _userid
                        Else
                            WhereSql &= " " & sstr
                        End If
                    Next
                Next
                Dim dso As BaseDataProvider = DbSelector.GetDbClass
                ' Key columns come from the schema of the _gid table, each qualified with tbname.
                ' A key ID yields tbname.ID='"+ Replace(Request.QueryString("ID"), "'", "''") + "'
                ' in the generated code, so the key value is read from the query string at run
                ' time with quotes doubled. A composite key is joined with " and ".
                Dim dttable As DataTable = dso.GetDataTableSchemaOnly(DataAccess.ModularService.GetTableName(_gid))
                Dim sqlsear As String = ""
                Dim dc As DataColumn
                For Each dc In dttable.PrimaryKey
                    If sqlsear <> "" Then sqlsear = sqlsear & " and "
                    sqlsear = sqlsear & tbname & "." & dc.ColumnName & "='""+ Replace(Request.QueryString(""" & dc.ColumnName & """), ""'"", ""''"") + """ & "'"
                Next
                dso.Disconnect()
                dttable.Dispose()
                ''生成VB代码
                SqlStr = ""
                ' Emits four VB statements that build SqlStr step by step: select list, from
                ' clause, join text, then the key filter.
                SqlStr &= "    SqlStr =""" & SelectSql & """" & vbNewLine
                SqlStr &= "    SqlStr+="" from " & tbname & """" & vbNewLine
                SqlStr &= "    SqlStr+=""" & WhereSql & """" & vbNewLine
                SqlStr &= "    SqlStr+="" where " & sqlsear & """"


                line = Replace(line, "{GridSql}", SqlStr) & vbNewLine
            End If
            sb.Append(line & vbNewLine)
        Loop
        Finally
            ' The Finally block closes the reader and the file even if a lookup throws during
            ' expansion.
            sr.Close()
            fs.Close()
        End Try
        sr = Nothing
        Return sb.ToString
    End Function

End Class
