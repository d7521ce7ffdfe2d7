Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Belneren.Web.DataAccess
Imports System.IO
Imports System.Text


Partial Public Class GenerateCodeCSharp

#Region "生成編碼"


    ''' <summary>
    ''' Reads a C# code-behind template from gen\&lt;Language&gt;\ under the mapped server path,
    ''' line by line. It fills placeholders from the group's field records in "apfield" and returns
    ''' the generated source. FileName defaults to the list-page template, so other templates can be
    ''' passed in.
    ''' </summary>
    Private Function GenerateFormGvb(Optional ByVal FileName As String = "generate_G.aspx.cs.txt") As String
        Dim Fs As System.IO.FileStream = New System.IO.FileStream(_ServerMapPath & "gen\" & Language & "\" & FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(Fs, System.Text.Encoding.Default)
        Dim sb As New System.Text.StringBuilder
        Dim dv As New System.Data.DataView
        ' tbname is the table name resolved for _gid; it qualifies every column in the generated
        ' SELECT and WHERE text.
        Dim tbname As String = ModularService.GetTableName(_gid)
        Dim code As String = "" '指顯示查詢條件的生成語句
        ' Only the schema of the table is loaded, and only its PrimaryKey columns are read further
        ' down, to build the hpstr expression.
        Dim xmlp As BaseDataProvider = DbSelector.GetDbClass()
        Dim ds As DataTable = xmlp.GetDataTableSchemaOnly(_tbname)
        Dim xmlp2 As iXmlProvider = New iXmlProvider
        Dim tmprows() As DataRow
        ' Peek returns -1 at end of stream, which ends the loop; every line, replaced or not,
        ' reaches sb at the bottom.
        While sr.Peek() > -1
            Dim sline As String = sr.ReadLine
            Dim row As DataRow
            ' Several placeholders may sit on one line; each check runs on the result of the
            ' previous replacement, in this order.
            If InStr(sline, "{namespace_pid}") <> 0 Then '開始替換語句
                sline = Replace(sline, "{namespace_pid}", _pid) & vbCrLf
            End If
            If InStr(sline, "{DataSchema}") <> 0 Then '開始替換語句
                sline = Replace(sline, "{DataSchema}", _gid) & vbCrLf
            End If
            If InStr(sline, "{ProgID}") <> 0 Then '開始替換語句
                sline = Replace(sline, "{ProgID}", _pgid) & vbCrLf
            End If
            If InStr(sline, "{btn_isDisplay}") <> 0 Then '開始替換語句
                ' Codes not listed in either case leave "{btn_isDisplay}" unreplaced in the
                ' output.
                Select Case _codept
                    Case "02", "07", "01", "09"
                        sline = Replace(sline, "{btn_isDisplay}", "true") & vbCrLf
                    Case "09", "10", "14", "19", "11", "17"
                        sline = Replace(sline, "{btn_isDisplay}", "false") & vbCrLf
                End Select
            End If
            ' ControlInit output is appended to CtrlVBInit for every query field, ordered by
            ' porder. The accumulated text then replaces the marker.
            If InStr(sline, "//{Control Init}") <> 0 Then '開始替換語句

                tmprows = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isquery='1'", "porder asc")
                For Each row In tmprows
                    If row("Isquery") = "1" Then
                        CtrlVBInit += ControlInit(row)
                    End If
                Next
                sline = Replace(sline, "//{Control Init}", CtrlVBInit) & vbCrLf
            End If
            If InStr(sline, "{GridSql}") <> 0 Then
                Dim code2 As String = ""
                ''''''''''''''''''''''''''''''''''''''''''''''生成語句'''''''''''''''''''''''''''''''''''''''''''''''

                Dim selstr As String = ""
                Dim joinstr As String

                selstr = " select " & tbname & ".*  "
                joinstr = ""
                tmprows = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isDisplay='1' and extbname<>''", "porder asc")
                For Each row In tmprows
                    Dim tbjname As String
                    ' When ExTbName holds "table as alias", only the alias is kept, because the
                    ' joined columns must be qualified by it. For example, "dept as d" gives "d".
                    If InStr(row("ExTbName"), " as ") <> 0 Then
                        tbjname = Split(row("ExTbName"), " as ")(1)
                    Else
                        tbjname = row("ExTbName")
                    End If


                    ' Each joined column is aliased as prefix, underscore, datatextl. For example,
                    ' alias "d" and datatextl "name" give "d.name as d_name".
                    selstr += "," & tbjname & "." & row("datatextl") & " as " & tbjname & "_" & row("datatextl")

                    ' JoinConditions is split on "@@". A piece containing "#s" is replaced as a
                    ' whole by _userid with no leading space; every other piece is added after a
                    ' space.
                    Dim jcs() As String = Split(row("JoinConditions"), "@@")
                    For Each jc As String In jcs
                        If InStr(jc, "#s") <> 0 Then
                            joinstr += _userid
                        Else
                            joinstr += " " & jc
                        End If
                    Next
                Next

                Dim wherestr2 As String = ""'''驗證為條件的sql
                Dim histr As String = ""
                Dim key As String = ""
                ' key becomes a comma-separated list of quoted column names, for example
                ' "'id','code'", used in the IN filter below.
                For Each col As DataColumn In ds.PrimaryKey
                    If key = "" Then
                        key += "'" & col.ColumnName & "'"
                    Else
                        key += ",'" & col.ColumnName & "'"
                    End If
                Next


                tmprows = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and fid in (" & key & ")", "porder asc")


                ' The string-concatenation operator differs by database. Oracle, AS400 and
                ' PostgreSQL use "||"; SQL Server, and any type not listed, keeps "+".
                Dim joinstr1 = "+"
                Select Case DbSelector.DataBaseType
                    Case DbSelector.DBType.Oracle, DbSelector.DBType.AS400, DbSelector.DBType.PgSql
                        joinstr1 = "||"
                    Case DbSelector.DBType.SQLServer
                        joinstr1 = "+"
                End Select


                ' String and date key columns are concatenated directly; other types are cast to
                ' varchar first so they can be joined into the text.
                For Each row In tmprows
                    If row("FieldType") = "string" Or row("FieldType") = "date" Then
                        histr += joinstr1 & "'&" & row("Fid") & "='" & joinstr1 & tbname & "." & row("Fid")
                    Else
                        histr += joinstr1 & "'&" & row("Fid") & "='" & joinstr1 & " cast(" & tbname & "." & row("Fid") & " as varchar)"
                    End If
                Next
                ' On SQL Server with numeric key id and string key code on table emp, histr is
                ' "+'&id='+ cast(emp.id as varchar)+'&code='+emp.code". Substring(3) drops the
                ' leading "+'&", giving ",'id='+ cast(emp.id as varchar)+'&code='+emp.code as
                ' hpstr ".
                If histr <> "" Then histr = ",'" + histr.Substring(3, histr.Length - 3) + " as hpstr "

                Dim wheresql As String = ""
                Dim wheresql2 As String = ""
                code = ""
                Dim wherestr3 As String = "" '//為顯示控件定義變量
                Dim wherestr4 As String = "" '//為隱藏控件定義變量
                ' havehiddencode makes sure the HideCondition declaration is emitted once, and
                ' only when at least one query field is hidden.
                Dim havehiddencode As Boolean = False '是否已經有隱藏控件的變量註釋

                ' WhereCondition is always declared in the generated code, even when no visible
                ' condition follows.
                wherestr3 = "        String WhereCondition = """";//為顯示條件定義變量" & vbCrLf
                tmprows = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isquery='1'", "porder asc")

                ' Visible query fields become runtime conditions on WhereCondition. Hidden ones
                ' get value-assignment code plus an equality condition on HideCondition. Each
                ' condition ends with " and ", which is trimmed later.
                For Each row In tmprows
                    If row("isdisplayqr") = "1" Then
                        Select Case row("codeft").ToString
                            Case "01", "15"
                                Select Case row("CodeQR").ToString
                                    Case "01", "15"
                                        If row("fieldtype") = "string" Or row("fieldtype") = "date" Then
                                            wheresql += "        //根據" & row("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                            wheresql += "        if(" & row("fid") & ".iValue!=""""){" & vbCrLf
                                            ' The generated C# doubles apostrophes in the entered
                                            ' value before quoting it. For fid "name" on table
                                            ' emp, it emits WhereCondition+="emp.name='" +
                                            ' name.iValue.Replace("'", "''") + "' and ";
                                            wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & "='""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf
                                            wheresql += "        }" & vbCrLf
                                            wheresql += "              "
                                        Else
                                            wheresql += "        //根據" & row("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                            wheresql += "        if(" & row("fid") & ".iValue!=""""){" & vbCrLf
                                            wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & "='""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"") " & " + " & """' and "";" & vbCrLf
                                            wheresql += "        }" & vbCrLf
                                        End If
                                    ' A range uses the start control fid and the end control
                                    ' "end"+fid. Only an end value gives "<=", only a start value
                                    ' gives ">=", both give "between", and neither adds nothing.
                                    Case "02" 'between 
                                        If row("fieldtype") = "string" Or row("fieldtype") = "date" Then
                                            wheresql += "        //根據" & row("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                            wheresql += "        if(end" & row("fid") & ".iValue" & "!=""""" & " && " & row("fid") & ".iValue" & "==""""){" & vbCrLf
                                            wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & " <= '""" & " + " & "end" & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf

                                            wheresql += "        } else if(end" & row("fid") & ".iValue" & "==""""" & " && " & row("fid") & ".iValue" & "!=""""){ " & vbCrLf
                                            wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & " >= '""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf

                                            wheresql += "        } else if(end" & row("fid") & ".iValue" & "!=""""" & " && " & row("fid") & ".iValue" & "!=""""){ " & vbCrLf
                                            wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & " between '""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and '""" & " + " & "end" & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf

                                            wheresql += "        } " & vbCrLf & vbCrLf
                                        Else
                                            wheresql += "        //根據" & row("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                            wheresql += "        if(end" & row("fid") & ".iValue" & "!=""""" & " && " & row("fid") & ".iValue" & "==""""){ " & vbCrLf
                                            wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & " <= '""" & " + " & "end" & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf

                                            wheresql += "        } else if(end" & row("fid") & ".iValue" & "==""""" & " && " & row("fid") & ".iValue" & "!=""""){ " & vbCrLf
                                            wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & " >= '""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf

                                            wheresql += "        } else if(end" & row("fid") & ".iValue" & "!=""""" & " && " & row("fid") & ".iValue" & "!=""""){ " & vbCrLf
                                            wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & " between '""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and '""" & " + " & "end" & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf

                                            wheresql += "        }" & vbCrLf

                                        End If
                                    ' CodeQR "08" emits a contains match, wrapping the entered
                                    ' value in % wildcards.
                                    Case "08"
                                        wheresql += "        //根據" & row("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                        wheresql += "        if(" & row("fid") & ".iValue!=""""){ " & vbCrLf
                                        wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & " like '%""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """%' and "";" & vbCrLf

                                        wheresql += "         }" & vbCrLf
                                        wheresql += "         WhereCondition+=WhereCondition;" & vbCrLf
                                End Select

                            Case Else
                                ' Of the remaining control codes, only 02, 03, 04, 11 and 12
                                ' produce an equality condition. Any other code is skipped and
                                ' adds no WHERE text.
                                If Not row("codeft").ToString = "02" And Not row("codeft").ToString = "03" And Not row("codeft").ToString = "04" And Not row("codeft").ToString = "11" And Not row("codeft").ToString = "12" Then
                                    Continue For
                                End If

                                wheresql += "        //根據" & row("fid") & ".iValue的值寫不同的條件" & vbCrLf
                                If row("fieldtype") = "string" Or row("fieldtype") = "date" Then
                                    wheresql += "        if(" & row("fid") & ".iValue!=""""){" & vbCrLf
                                    wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & "='""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf

                                    wheresql += "        }" & vbCrLf
                                Else
                                    wheresql += "        if(" & row("fid") & ".iValue!=""""){" & vbCrLf
                                    wheresql += "               WhereCondition+=""" & tbname & "." & row("fid") & "='""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"") " & " + " & """' and "";" & vbCrLf

                                    wheresql += "        }" & vbCrLf
                                End If
                        End Select
                    Else
                        If havehiddencode = False Then
                            wherestr4 += "//為隱藏條件定義變量" + vbCrLf
                            wherestr4 += "        String HideCondition=""""" & ";" & vbCrLf
                            havehiddencode = True
                        End If
                        ' codesvalue is the hidden control's id, which also prefixes the helper
                        ' variables generated for it.
                        Dim codesvalue As String = row("fid") + "" '隱藏控件的NamdTemp+iValue

                        ' CodeDF picks how the hidden control gets its value. Code "01" reads a
                        ' user-profile item, named by definedf or else by fid. Code "02" copies
                        ' another control's value. Codes "03" to "05" take the current date, month
                        ' or year. Code "dc" assigns the constant in definedf.
                        Select Case row("CodeDF").ToString
                            Case "01"
                                If (row("definedf") = "") Then
                                    code = "        " & codesvalue & ".iValue = UserProfile.get_Items(""" + row("fid") + """);" + vbCrLf
                                Else
                                    code = "        " & codesvalue & ".iValue = UserProfile.get_Items(""" + row("definedf") + """);" + vbCrLf
                                End If

                            Case "02"
                                code = "        " & codesvalue & ".iValue = " + row("definedf") + ".iValue;" + vbCrLf
                            Case "03"
                                code = "        " & codesvalue & ".iValue =iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);" + vbCrLf
                            Case "04"
                                code = "        " & codesvalue & ".iValue =iDateFunctions.thisMonth();" + vbCrLf
                            Case "05"
                                code = "        " & codesvalue & ".iValue =iDateFunctions.thisYear();" + vbCrLf

                            Case "dc"
                                code = "        " & codesvalue & ".iValue = """ & row("definedf") & """;" & vbCrLf
                            ' For "ds", definedf is a SQL statement. The generated code runs it
                            ' and assigns the first column of the first row, if there is one, then
                            ' closes the reader and disconnects.
                            Case "ds"
                                code = "        String " & codesvalue & "DefineSQL;" + vbCrLf
                                code += "        BaseDataProvider " & codesvalue & "DB =DbSelector.GetDbClass();" + vbCrLf
                                code += "        " & codesvalue & "DefineSQL = """ & TrueSqlString(CStr(row("definedf"))) & """;" + vbCrLf
                                code += "        IDataReader " & codesvalue & "Reader =" & codesvalue & "DB.GetDataReader(" & codesvalue & "DefineSQL);" + vbCrLf
                                code += "        if(" & codesvalue & "Reader.Read()){ " + vbCrLf
                                code += "             " & codesvalue & ".iValue = Convert.ToString(" & codesvalue & "Reader[0]);" + vbCrLf
                                code += "         }" + vbCrLf
                                code += "        " & codesvalue & "Reader.Close();" & vbCrLf & "        " & codesvalue & "DB.Disconnect();" & vbCrLf
                            ' For "dh", definedf is read as "hid,fid". The first part sets Hid,
                            ' and the second names the field whose value becomes inDate.
                            Case "dh"
                                code = " iAutoID " & codesvalue & "_Autoid = new iAutoID();" & vbCrLf
                                code += "				" & codesvalue & "_Autoid.Hid=""" & Split(row("definedf"), ",")(0) & """;" + vbCrLf
                                code += "				" & codesvalue & "_Autoid.Pgid=btn.ProgramID;" + vbCrLf
                                ' If the second part cannot be taken or looked up, for example
                                ' when definedf has no comma, the catch emits today's date for
                                ' inDate instead.
                                Try
                                    Dim drs() As DataRow = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and fid='" & Split(row("definedf"), ",")(1) & "'")
                                    If drs.Length > 0 Then
                                        code &= "				" & codesvalue & "_Autoid.inDate=" + drs(0)("fid") + ".iValue;" + vbCrLf
                                    End If
                                    drs = Nothing
                                Catch ex As System.Exception
                                    code += "				" & codesvalue & "_Autoid.inDate=iDateFunctions.Today();" + vbCrLf
                                End Try

                                code += "				" & codesvalue & ".iValue = iAutoID.GetAutoID(" & codesvalue & "_Autoid).AutoID;" + vbCrLf
                        End Select
                        ' Each hidden field's assignment is emitted before any condition uses it,
                        ' because wherestr2 is placed ahead of wheresql2 in code2.
                        wherestr2 += "//給隱藏控件" + row("fid") + "賦值" + vbCrLf
                        wherestr2 += code + vbCrLf
                        ' Hidden fields always filter on equality with their assigned value,
                        ' whatever their type.
                        wheresql2 += "        HideCondition+=""" & tbname & "." & row("fid") & "='""" & " + " & row("fid") & ".iValue.Replace(""'"", ""''"")" & " + " & """' and "";" & vbCrLf
                    End If
                Next
                Dim wherestrqr As String = ""
                ' Substring(0, Length - 5) removes the trailing " and ", which is five characters.
                ' When hidden conditions exist, the visible part keeps its trailing " and " so it
                ' joins directly onto HideCondition. With neither kind of condition,
                ' WhereCondition stays empty.
                If wheresql <> "" And wheresql2 = "" Then
                    wherestrqr += "        if(WhereCondition!=""""){ " + vbCrLf
                    wherestrqr += "              WhereCondition=""" & " where """ & "+WhereCondition.Substring(0,WhereCondition.Length  - 5);" + vbCrLf
                    wherestrqr += "        }" + vbCrLf
                ElseIf wheresql2 <> "" Then
                    wherestrqr += "        HideCondition=HideCondition.Substring(0,HideCondition.Length - 5);" + vbCrLf
                    wherestrqr += "        if(WhereCondition!=""""){ " + vbCrLf
                    wherestrqr += "              WhereCondition=""" & " where """ & "+WhereCondition+ HideCondition;" + vbCrLf
                    wherestrqr += "        } else {" + vbCrLf
                    wherestrqr += "              WhereCondition=""" & " where """ & "+HideCondition;" + vbCrLf
                    wherestrqr += "        }" + vbCrLf
                End If

                ' The generated statement is SELECT, then the key link string, then FROM with the
                ' joins, and the runtime WHERE is appended last.
                selstr = "         SqlStr =""" & selstr & histr & " from " & tbname & joinstr & " ""+WhereCondition;"
                ' The order matters for the generated C#. Variable declarations and hidden-value
                ' assignments must come before the conditions that read them, and the WHERE
                ' assembly must come before SqlStr uses it.
                code2 = wherestr3 + wheresql + wherestr4 + wherestr2 + wheresql2 + wherestrqr + selstr + vbCrLf


                '生成語句：
                sline = Replace(sline, "{GridSql}", code2) & vbCrLf
            End If
            ' Replaced lines already end with vbCrLf, so they are followed by an extra blank line
            ' in the output.
            sb.Append(sline & vbCrLf) '追加新的一行到語句後面

        End While
        tmprows = Nothing
        ds = Nothing
        ' The reader is closed before the stream, and the filled text is returned only after the
        ' template file is released.
        sr.Close()
        Fs.Close()
        Return sb.ToString
    End Function

#End Region


End Class
