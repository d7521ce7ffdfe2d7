Imports System.IO
Imports System.Data
Imports System.Text

Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess

Imports Belneren.Web.UI.WebControls
Imports System.Web

Partial Public Class GenerateCode

    '2014/02/21


    Private Function ControlInit(ByVal dr As DataRow) As String
        ' Returns VB source text that initializes one control described by the apfield row dr:
        ' first the data binding chosen by codeft, then an initial value chosen by CodeDF. The
        ' text is pasted into generated page code, so every control reference in it uses fid.
        Dim PreCmd As String
        Dim TempCmd As String
        Dim SqlCmd As String
        '2014/02/26
        Dim ControlCmd As StringBuilder = New StringBuilder
        Dim fid As String
        Dim defineDF As String
        Dim ExTbName As String
        Dim DataTextD As String
        Dim DataValueD As String
        Dim CodeDF As String
        '2014/03/06
        Dim IsBlankD As String
        '2014/07/10 
        Dim FieldType As String
        Dim DDLConditions As String
        '2014/02/26
        If (_codept = "19" And ModularService.GetFormType(dr("gid")) = "g") Or (_codept = "17" And ModularService.GetFormType(dr("gid")) = "bg") Then '單頭如果是table構成,單身資料顯示的時候使用gridview,1個行錄一筆資料
            ' Code type 19 with a form of type g, or code type 17 with a form of type bg, targets
            ' the grid-edit copy of the control, so fid "qty" becomes "qty_GridViewEdit"; the
            ' session key and XmlGrid FieldID below still use the bare dr("fid").
            fid = dr("fid") + "_GridViewEdit"
        Else
            fid = dr("fid") + ""
        End If
        defineDF = dr("DefineDF")
        ExTbName = dr("ExTbName")
        DataTextD = dr("DataTextD")
        DataValueD = dr("DataValueD")
        ' CodeDF is trimmed so padded values still match the cases of the second Select.
        CodeDF = Trim(dr("CodeDF"))
        IsBlankD = dr("IsBlankD")
        '2014/07/10
        FieldType = dr("Fieldtype")
        DDLConditions = dr("DDLConditions")
        '2014/03/19
        '增加下拉式選單依外部檔案屬性
        '2014/07/10
        '增加下拉式列表使用Xml組態判斷
        Select Case dr("codeft").ToString()
            ' Codes 03 and 09 bind a list control. A DDLConditions value starting with xml:: in
            ' any case has its five-character prefix removed and is embedded as is, as a filter
            ' for iXmlProvider.GetDataView over the ExTbName source; any other value is treated as
            ' SQL and passed through TrueSqlString.
            Case "03", "09"

                ControlCmd.Append("'定義控件的SQL語句" + vbCrLf)
                ControlCmd.Append("Dim " + fid + "_DDLSqlStr as string" + vbCrLf)
                '2015/02/24
                '增加XML DDL取值方式
                If Microsoft.VisualBasic.Left(DDLConditions, 5).ToLower = "xml::" Then
                    ControlCmd.Append(fid + "_DDLSqlStr =" + Chr(34) + DDLConditions.Substring(5) + Chr(34) + vbCrLf)
                Else
                    ControlCmd.Append(fid + "_DDLSqlStr =" + Chr(34) + TrueSqlString(DDLConditions) + Chr(34) + vbCrLf)
                End If

                Dim demo As String
                Dim typeAdd As String
                demo = IsBlankD
                ' Only an IsBlankD of exactly "1" passes True as the blank-item flag; anything
                ' else, including empty, passes False.
                If demo = "1" Then
                    typeAdd = "True "
                Else
                    typeAdd = "False"
                End If
                Dim xitemtype As String
                ' Only "string" and "date" map to their own item types; every other FieldType,
                ' including empty, is bound as numeric.
                If FieldType = "string" Then
                    xitemtype = "iItemType.ItemIsString"
                ElseIf FieldType = "date" Then
                    xitemtype = "iItemType.ItemIsDate"
                Else
                    xitemtype = "iItemType.ItemIsNumeric"

                End If
                ControlCmd.Append("'產生" + fid + "控件" + vbCrLf)
                ' The xml:: branch passes just the view and the blank flag, while the SQL branch
                ' also passes the item type.
                If Microsoft.VisualBasic.Left(DDLConditions, 5).ToLower = "xml::" Then
                    ControlCmd.Append(fid + ".DataBind(DataAccess.iXmlProvider.GetDataView(" + Chr(34) + ExTbName + Chr(34) + ", " + fid + "_DDLSqlStr)," + typeAdd + ")" + vbCrLf + vbCrLf)
                Else
                    ControlCmd.Append(fid + ".DataBind(" + fid + "_DDLSqlStr, " + typeAdd + "," + xitemtype + ") " + vbCrLf + vbCrLf)
                End If


            ' Code 04 follows the same xml:: or SQL split as the list case, but the generated
            ' DataBind call takes no blank flag or item type.
            Case "04"

                ControlCmd.Append("'定義控件的SQL語句" + vbCrLf)
                ControlCmd.Append("Dim " + fid + "_RBLSqlStr as string" + vbCrLf)
                '2015/02/24
                '增加XML DDL取值方式
                If Microsoft.VisualBasic.Left(DDLConditions, 5).ToLower = "xml::" Then
                    ControlCmd.Append(fid + "_RBLSqlStr =" + Chr(34) + DDLConditions.Substring(5) + Chr(34) + vbCrLf)
                Else
                    ControlCmd.Append(fid + "_RBLSqlStr = """ + TrueSqlString(DDLConditions) + """" + vbCrLf)
                End If
                ControlCmd.Append("'產生" + fid + "控件" + vbCrLf)
                If Microsoft.VisualBasic.Left(DDLConditions, 5).ToLower = "xml::" Then
                    ControlCmd.Append(fid + ".DataBind(DataAccess.iXmlProvider.GetDataView(" + Chr(34) + ExTbName + Chr(34) + ", " + fid + "_RBLSqlStr)" + vbCrLf + vbCrLf)
                Else
                    ControlCmd.Append(fid + ".DataBind(" + fid + "_RBLSqlStr)" + vbCrLf + vbCrLf)
                End If


            ' Code 12 sets DataSchema to the form id gid, and FieldID uses the bare dr("fid") even
            ' when fid carries the grid-edit suffix.
            Case "12"
                '定義 XmlGrid的控件Schema信息
                ControlCmd.Append(fid + ".DataSchema=" & Chr(34) & dr("gid") & Chr(34) & vbCrLf)
                ControlCmd.Append(fid + ".FieldID=" & Chr(34) & dr("fid") & Chr(34) & vbCrLf)
        End Select

        ' TempCmd stays empty for code 02 and for any unlisted CodeDF, and then no assignment is
        ' emitted.
        TempCmd = ""
        Select Case CodeDF
            Case "01" '取傳入參數
                ' With no DefineDF the session key is the field id itself; otherwise DefineDF
                ' names the key.
                If defineDF = "" Then
                    '20130816增加從session中取值
                    TempCmd = fid + ".iValue = Session(" + Chr(34) + dr("fid") + Chr(34) + ")" + vbCrLf
                Else
                    TempCmd = fid + ".iValue = Session(""" + defineDF + """)" + vbCrLf
                End If
            Case "02" '取當前用戶
            Case "03" '取當前日期
                ' Codes 03, 04 and 05 assign today, this month or this year from iDateFunctions.
                TempCmd = fid + ".iValue = iDateFunctions.ToDay" + vbCrLf
            Case "04" '取當前月份
                TempCmd = fid + ".iValue = iDateFunctions.thisMonth" + vbCrLf
            Case "05" '取當前年份
                TempCmd = fid + ".iValue = iDateFunctions.thisYear" + vbCrLf
            Case "dc" '自定義代碼
                ' DefineDF is emitted unquoted, as a VB expression.
                TempCmd = fid + ".iValue = " + defineDF + vbCrLf
            Case "ds" '自定義SQL語句
                ' Emits code that runs DefineDF, after TrueSqlString, as a scalar query on a new
                ' provider. It assigns iValue only when the result is not DBNull, then disposes
                ' the provider; e.g. DefineDF "select max(no) from t" gives fid_DefineSQL =
                ' "select max(no) from t".
                TempCmd = "Dim " + fid + "_DefineSQL as String" & vbCrLf
                TempCmd = TempCmd + "Dim " + fid + "_DB As DataAccess.BaseDataProvider = DataAccess.DbSelector.GetDbClass" & vbCrLf
                TempCmd = TempCmd + fid + "_DefineSQL = """ & TrueSqlString(defineDF) & """" & vbCrLf
                TempCmd = TempCmd + "Dim " + fid + "_Value as object=" + fid + "_DB.ExecuteScalar(" + fid + "_DefineSQL)" + vbCrLf
                TempCmd = TempCmd + " if not (isdbnull(" + fid + "_Value)) then " & vbCrLf
                TempCmd = TempCmd + fid + ".iValue = " + fid + "_Value" + vbCrLf
                TempCmd = TempCmd & " end if " & vbCrLf
                TempCmd = TempCmd + fid + "_Value=nothing" & vbCrLf
                TempCmd = TempCmd + fid + "_DB.dispose()" & vbCrLf
                '在sql指令中，自動將#r轉換成iValue，不再需要手動轉換
            Case "dh" '自動編號賦值
                ' PostbackAutoID is reset to this field's declaration line and then gets the same
                ' GetAutoID call with True as a second argument. It therefore holds the postback
                ' variant for the latest dh field only, while TempCmd gets the call without the
                ' flag.
                TempCmd = " Dim " + fid + "_Autoid As New iAutoID()" & vbCrLf
                '2014/02/21
                PostbackAutoID = TempCmd
                TempCmd = TempCmd + fid + ".iValue = " + fid + "_Autoid.GetAutoID(" & Chr(34) & defineDF & Chr(34) & ")" & vbCrLf
                Me.PostbackAutoID = PostbackAutoID & fid + ".iValue = " + fid + "_Autoid.GetAutoID(" & Chr(34) & defineDF & Chr(34) & ",True)" & vbCrLf
        End Select

        ' Each non-empty assignment gets a header comment and is followed by a blank line.
        If TempCmd <> "" Then
            ControlCmd.Append("'給控件" + fid + "賦值" + vbCrLf)
            ControlCmd.Append(TempCmd + vbCrLf)
        End If

        Return ControlCmd.ToString()

    End Function


    ''' <summary>
    ''' Turns a template SQL string into the body of a VB string literal; callers wrap the result in
    ''' quotes. The whole text is lowercased first, literals included, then split on "@@", and
    ''' placeholder segments become concatenated VB expressions.
    ''' </summary>
    Private Function TrueSqlString(ByVal FakeSqlStr As String) As String
        Dim s, TrueSqlStr As String

        FakeSqlStr = LCase(FakeSqlStr)

        ' Example: "where no='@@custno#r@@'" splits into "where no='", "custno#r" and "'". For
        ' other code types this yields where no='" & Replace(custno.iValue, "'", "''") & "', where
        ' the caller's quotes close and reopen around the expression.
        Dim Strs() = Split(FakeSqlStr, "@@") '將原SQL語句以@@分斷
        For Each s In Strs
            '20150325
            '修正
            '當Request的屬性設定為int,其內容為空或NULL 無法執行問題
            If InStr(s, "#r") > 0 Then ''/* 判斷是否屬于request變量      判斷是否屬于r屬性*/
                ' A segment containing #r is a request placeholder, and this test comes before #s.
                ' For code types 17 and 19 such segments are dropped, so the text on either side
                ' is joined directly.
                If _codept = "17" Then ' 單頭表單表單顯示
                    TrueSqlStr = TrueSqlStr + ""
                ElseIf _codept = "19" Then
                    TrueSqlStr = TrueSqlStr + ""
                Else
                    ' The control name is the trimmed text before the first #, and single quotes
                    ' in its value are doubled for the SQL literal.
                    TrueSqlStr = TrueSqlStr + """ & Replace(" + Trim(Split(s, "#")(0)) + ".iValue, ""'"", ""''"") & """
                End If
            ElseIf InStr(s, "#s") <> 0 Then '尋找#符號
                ' A #s segment is replaced by _userid, spliced in as a VB expression between a
                ' closing and a reopening quote.
                TrueSqlStr = TrueSqlStr + """ & " + _userid + " & """
            Else
                TrueSqlStr = TrueSqlStr + s
            End If
        Next

        Return TrueSqlStr

    End Function

    ''' <summary>
    ''' Reads the head/detail template Filename from gen\&lt;Language&gt;\ and fills its
    ''' placeholders from the apfield records of _gid and from the schemas of the detail table
    ''' _tbname and the head table _headtbname. A filled line ends with a line break and gets
    ''' another on append, so it is followed by a blank line.
    ''' </summary>
    Private Function GenerateFormBG(ByVal Filename As String) As String
        '處理單頭單身GridControl功能

        Dim xmlp As iXmlProvider
        Dim dt, hdt As DataTable
        Dim Dr() As DataRow
        Dim Dr1, dr2, dr3, dr4 As DataRow
        ' The stream opens before the Try, so a missing template throws before any provider is
        ' acquired.
        Dim fin As New FileStream(_ServerMapPath & "gen\" & Language & "\" & Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim sr As New StreamReader(fin, System.Text.Encoding.Default) '讀入文檔
        Dim output As New StringBuilder
        Dim str As String
        Dim fname, isjh, FGridField, guiytflt As String
        Dim FDetailSql, fvaluetype, fdatatext, ldatatext, AccountSign As String
        Dim isDisplay, btn_isDisplay As String
        Dim checkFgAdd, hpstr, tbvstr, hpwhere As String
        Dim s1, s2, s3, s4, s5, s6 As String
        Dim ColName As String
        Dim ColType As String
        Dim HPSTP As String
        Dim PF As String
        Dim db As BaseDataProvider
        Dim hdb As BaseDataProvider
        Dim HSql As String
        Dim j As Integer
        Dim dc, dc1 As DataColumn
        Dim dis As StreamReader
        Dim disStr As String

        Try
        db = DbSelector.GetDbClass
        ' Only the schema is loaded, and only its primary key is used, to build the hyperlink
        ' query string below.
        dt = db.GetDataTableSchemaOnly(_tbname)
        xmlp = New iXmlProvider

        While sr.Peek > -1 '從檔頭讀至檔尾
            str = sr.ReadLine '一行一行的讀
            If (InStr(str, "{DataSchema}") <> 0) Then
                str = Replace(str, "{DataSchema}", _gid) + vbCrLf
            End If
            '2014/02/17
            '修正產生的FORM所要讀取的資料表問題
            If (InStr(str, "{ProgID}") <> 0) Then
                str = Replace(str, "{ProgID}", Me._pgid) + vbCrLf
            End If
            '2014.01.16
            If (InStr(str, "{Directory}") <> 0) Then
                PF = Me._pid
                str = Replace(str, "{Directory}", PF) + vbCrLf
            End If
            ' Code types 02 and 07 get True and 09 and 10 get False; for any other code type the
            ' placeholder is left in the line unchanged.
            If (InStr(str, "{btn_isDisplay}") <> 0) Then
                Select Case Me._codept
                    Case "02", "07"  '明細查詢表單,明細修改表單
                        str = Replace(str, "{btn_isDisplay}", "True") + vbCrLf
                    Case "09", "10"  '打印單據表單
                        str = Replace(str, "{btn_isDisplay}", "False") + vbCrLf
                End Select
            End If

            ' The template line is a pattern copied once per hyperlink field in porder order, with
            ' the field id and name substituted. Bound columns for displayed non-hyperlink fields
            ' are appended after the copies; with no hyperlink fields only the bound columns
            ' remain.
            If (InStr(str, "{HyperDataTextField}") <> 0) Then
                s1 = ""
                s2 = ""
                Dr = iXmlProvider.SelectRecords("apfield", "gid='" & Me._gid & "' and ishplink='1'", "porder asc")
                For Each Dr1 In Dr
                    s1 = Replace(str, "{HyperDataTextField}", Dr1("fid"))
                    s1 = Replace(s1, "{HyperHeaderText}", Dr1("fname")) + vbCrLf
                    s2 = s2 + s1 + vbCrLf
                Next
                str = s2

                s3 = ""
                Dr = iXmlProvider.SelectRecords("apfield", "gid='" & Me._gid & "' and ishplink<>'1' and isDisplay='1'", "porder asc")
                For Each Dr1 In Dr
                    ' A field from an external table binds to <ExTbName>_<datatextl>, the alias
                    ' produced by the {GridSql} select, e.g. "dept" and "name" give "dept_name".
                    If Dr1("ExTbName") = "" Then
                        s3 += "<asp:BoundColumn DataField=" + Chr(34) + Dr1("fid") + Chr(34) + " HeaderText=" + Chr(34) + Dr1("fname") + Chr(34) + "><ItemStyle Wrap=" + Chr(34) + "False" + Chr(34) + "></ItemStyle></asp:BoundColumn>" + vbCrLf
                    Else
                        PF = Dr1("ExTbName")
                        s3 += "<asp:BoundColumn DataField=" + Chr(34) + PF + "_" + Dr1("datatextl") + Chr(34) + " HeaderText=" + Chr(34) + Dr1("fname") + Chr(34) + "><ItemStyle Wrap=" + Chr(34) + "False" + Chr(34) + "></ItemStyle></asp:BoundColumn>" + vbCrLf
                    End If
                Next
                str = str + s3

            End If

            ' Builds generated code that assigns SqlStr in five parts: detail columns plus joined
            ' display columns, the hpstr link column, the from clause, the join text, and a where
            ' clause on the head keys.
            If (InStr(str, "{GridSql}") <> 0) Then
                tbvstr = Me._tbname
                FDetailSql = " select " + tbvstr + ".*  "
                Dr = iXmlProvider.SelectRecords("apfield", "gid='" & Me._gid & "' and isDisplay='1' and extbname<>''", "porder asc")
                Dim s As String
                Dim k As Integer
                For Each dr4 In Dr '20091023添加字段別名查詢 列表顯示為空的問題
                    ' When ExTbName carries an alias, as in "dept as d", the alias d prefixes both
                    ' the column and its result name, giving ",d.name as  d_name".
                    If InStr(dr4("ExTbName"), " as ") <> 0 Then
                        PF = Split(dr4("ExTbName"), " as ")(1)
                    Else
                        PF = dr4("ExTbName")
                    End If
                    FDetailSql += "," + PF + "." & dr4("datatextl") & " as  " & PF & "_" & dr4("datatextl")

                    ' HSql is never reset, so join conditions of all joined fields accumulate in
                    ' porder order. A #s segment adds _userid with no space, and every other
                    ' segment is added after one space.
                    Dim strs() = Split(dr4("JoinConditions"), "@@") '將原SQL語句以@@分斷
                    For k = 0 To UBound(strs)
                        s = strs(k) '讀入每一段文本
                        If InStr(s, "#s") <> 0 Then
                            HSql = HSql + _userid
                        Else
                            HSql = HSql + " " + s
                        End If
                    Next
                Next

                HPSTP = ""
                hpstr = ""
                ' hpstr becomes a quoted list of the detail table's primary key names, e.g.
                ' 'id','no', for the fid in (...) filter.
                For Each dc In dt.PrimaryKey
                    If hpstr = "" Then
                        hpstr = hpstr + "'" + dc.ColumnName + "'"
                    Else
                        hpstr = hpstr + ",'" + dc.ColumnName + "'"
                    End If
                Next

                If (hpstr <> "") Then
                    Dr = iXmlProvider.SelectRecords("apfield", "gid='" & Me._gid & "' and fid in (" & hpstr & ")", "porder asc")
                    For Each dr2 In Dr
                        ' String and date keys are concatenated directly, and other types are cast
                        ' to varchar. For keys id (string) and no (numeric) on table t, HPSTP is
                        ' +'&id='+t.id+'&no='+ cast(t.no as varchar).
                        If dr2("FieldType") = "string" Or dr2("FieldType") = "date" Then
                            HPSTP += "+'&" & dr2("Fid") & "='+" & tbvstr & "." & dr2("Fid")
                        Else
                            HPSTP += "+'&" & dr2("Fid") & "='+ cast(" & tbvstr & "." & dr2("Fid") & " as varchar)"
                        End If
                    Next

                    If HPSTP <> "" Then
                        ' Dropping the first three characters removes the leading +'&, and the ,'
                        ' prefix reopens the literal, giving ,'id='+t.id+... as hpstr, a
                        ' query-string column for the hyperlinks.
                        HPSTP = ",'" & HPSTP.Substring(3, HPSTP.Length - 3) & " as hpstr "
                    End If
                End If

                hdb = DbSelector.GetDbClass
                hdt = hdb.GetDataTableSchemaOnly(Me._headtbname)

                hpwhere = ""
                ' Each head-table key becomes a condition comparing that column with the
                ' same-named QueryString value, quotes doubled, joined with and. E.g. key hno
                ' gives hno='" + Replace(Request.QueryString("hno"), "'", "''") + "'.
                For Each dc1 In hdt.PrimaryKey  '取出表單頭表的主鍵信息
                    If hpwhere <> "" Then
                        hpwhere = hpwhere & " and "
                    End If
                    hpwhere = hpwhere + dc1.ColumnName + "='""+ Replace(Request.QueryString(""" + dc1.ColumnName + """), ""'"", ""''"") + """ + "'"
                Next
                ' The head provider is released here inside the Try; Finally releases only the
                ' detail provider.
                hdb.Disconnect()
                hdt.Dispose()
                s6 = ""
                s6 = s6 + "    SqlStr =""" + FDetailSql + """" + vbCrLf
                s6 = s6 + "    SqlStr+=""" + HPSTP + """" + vbCrLf
                s6 = s6 + "    SqlStr+="" from " + tbvstr + """" + vbCrLf
                s6 = s6 + "    SqlStr+=""" + HSql + """" + vbCrLf
                s6 = s6 + "    SqlStr+="" where " & hpwhere & """"
                str = Replace(str, "{GridSql}", s6) + vbCrLf
            End If
            ' Every line, filled or not, is appended with a trailing line break.
            output.Append(str + vbCrLf)

        End While

        Dr = Nothing
        dt = Nothing
        Finally
        ' db is still Nothing if GetDbClass throws, hence the check before disconnecting; the
        ' reader and stream are closed either way.
        If db IsNot Nothing Then db.Disconnect()
        sr.Close()
        sr = Nothing
        fin.Close()
        End Try

        Return output.ToString

    End Function


End Class
