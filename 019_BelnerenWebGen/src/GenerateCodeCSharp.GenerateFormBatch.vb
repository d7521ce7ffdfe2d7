' Expands one code template into generated page source for the current form, reading the template
' line by line and replacing placeholder tokens with values from the class fields and from records
' in the apfieldquery, apmodelg and apfield tables. Each placeholder check runs in a fixed order
' on the same line, so text inserted by an earlier replacement is searched by the later checks.
' The query-condition table, control initialisation, SQL snippets, grid columns and hidden panel
' come from those records. The column step also collects script text in a variable that the
' {script_str} step later inserts, so a template must put {script_str} on or after the line
' holding </Columns>.
Imports System.Data.SqlClient
Imports System.Text
Imports System.IO
Imports System.Web.HttpContext

Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular

Partial Public Class GenerateCodeCSharp

    ''' <summary>
    ''' Returns the whole expanded template as one string, with every template line in its original
    ''' order; Filename is resolved under the generator's gen folder for the current Language.
    ''' </summary>
    Private Function GenerateFormBatch(ByVal Filename As String) As String
        Dim sb As New StringBuilder

        ' The template is opened read-only and shared for reading, and it is closed in the Finally
        ' block even when a record lookup or rethrown exception aborts the expansion.
        Dim file As New FileStream(_ServerMapPath & "gen\" & Language & "\" & Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim sr As New StreamReader(file, System.Text.Encoding.UTF8)
        ' update is reset for every line but never read afterwards.
        Dim curLine As String
        Dim update As Boolean
        ' Accumulates the msgval and msgvalhead script text of displayed grid fields while the
        ' </Columns> line is expanded; it stays empty until then and is emitted at {script_str}.
        Dim beforecontrol As String
        Dim aftercontrol As String
        beforecontrol = ""
        aftercontrol = ""

        Try
        ' Peek returns -1 at end of stream, so the loop ends after the last line and an empty file
        ' gives an empty result.
        While sr.Peek > -1
            curLine = sr.ReadLine
            update = False
            ' InStr returns the 1-based position, which is nonzero (true) whenever the token
            ' occurs.
            If InStr(curLine, "{namespace_pid}") Then
                ' Every line that gets a replacement also gets an extra line break here and again
                ' when appended below, so replaced lines are followed by a blank line.
                curLine = Replace(curLine, "{namespace_pid}", _pid) & vbCrLf
            End If
            If curLine.IndexOf("{ProgID}") > -1 Then
                curLine = Replace(curLine, "{ProgID}", _pgid) & vbCrLf
            End If

            If curLine.IndexOf("{DataSchema}") > -1 Then

                curLine = Replace(curLine, "{DataSchema}", _gid) & vbCrLf
            End If
            If curLine.IndexOf("{TableName}") > -1 Then

                curLine = Replace(curLine, "{TableName}", _tbname) & vbCrLf
            End If

            If curLine.IndexOf("{Directory}") > -1 Then
                ' {Directory} is filled with the same value as {namespace_pid}.
                curLine = Replace(curLine, "{Directory}", _pid) & vbCrLf
            End If

            If curLine.IndexOf("{QueryConditions}") > -1 Then
                Dim items As DataRow()
                ' Fields marked as query conditions, in porderg order; the filter text is built by
                ' quoting _gid directly.
                items = iXmlProvider.SelectRecords("apfieldquery", "gid='" & _gid & "' and Isquery='1'", "porderg")
                Dim item As String = ""
                For Each row As DataRow In items
                    ' Builds a comma list with a trailing comma, e.g. fids a and b give "a,b,"; no
                    ' matching fields give an empty string.
                    item += row("fid") + ","
                Next
                items = Nothing
                curLine = Replace(curLine, "{QueryConditions}", item) & vbCrLf
            End If
            If curLine.IndexOf("{Condition Table Row}") > -1 Then
                Dim item As String = ""
                Dim ci As String = ""
                Dim cr As String = ""
                Dim allrow As String = ""
                Dim row As Integer = 0
                Dim rowCount As Integer = 0
                Dim items As DataRow()
                ' Only condition fields shown in the query area are read here; the hidden ones are
                ' fetched by the second query further down.
                items = iXmlProvider.SelectRecords("apfieldquery", "gid='" & _gid & "' and Isquery='1' and isdisplayqr='1'", "porderg")

                For Each dataRowA As DataRow In items

                    If dataRowA("isdisplayqr") = "1" Then

                        ' Extra cell attributes describing the field; they are kept only when
                        ' _codept is "03" and are blanked otherwise.
                        Dim defs As String = " isPrimaryKey=0 AllowEmpty=""" + dataRowA("allownull") + """ ValueType=""" + dataRowA("displaytype") + """ ControlType=""" + dataRowA("codeft") + """  TitleName=""" + dataRowA("fname") + """ ControlID=""" + dataRowA("fid") + """ "

                        If _codept <> "03" Then
                            defs = ""
                        End If
                        Dim allownull As String = dataRowA("allownull").ToString
                        ' An allownull of "0" marks the control as required with
                        ' AllowNull='False'; any other value adds nothing.
                        If allownull = "0" Then
                            allownull = " AllowNull='False' "
                        Else
                            allownull = ""
                        End If
                        Dim CodeType As String = dataRowA("codeft").ToString
                        If CodeType = "01" Then
                            'text
                            cr += "<td >" + dataRowA("fname") + "</td>"

                            Dim tbType As String = "iTextBox"

                            ' Text inputs pick their control by fieldtype: date and month get
                            ' their own controls, string the plain one, and every other type,
                            ' including an empty one, gets the numeric text box.
                            If dataRowA("fieldtype") = "date" Then
                                tbType = "iTextBoxDate"
                            Else
                                If dataRowA("fieldtype") = "month" Then
                                    tbType = "iTextBoxMonth"
                                Else
                                    If dataRowA("fieldtype") = "string" Then
                                        tbType = "iTextBox"
                                    Else
                                        tbType = "iTextBoxNumeric"
                                    End If
                                End If
                            End If
                            cr += "<td " + defs + ">"
                            cr += "<belneren:" + tbType + " id='" + dataRowA("fid") + "' width='100px' runat='server' " + allownull + " Title=""" + dataRowA("fname") + """></belneren:" + tbType + ">"
                            cr += "</td>"

                        Else
                            If CodeType = "02" Then
                                'checkbox
                                cr += "<td >" + dataRowA("fname") + "</td>"
                                cr += "<td " + defs + "><belneren:iCheckBox id='" + dataRowA("fid") + "' name='" + dataRowA("fid") + "' text='" & dataRowA("fname") & "' runat='server'></belneren:iCheckBox></td>"
                            Else
                                If CodeType = "03" Then
                                    'dropdown
                                    cr += "<td>" + dataRowA("fname") + "</td>"
                                    cr += "<td " + defs + "><belneren:iDropDownList id='" + dataRowA("fid") + "' name='" + dataRowA("fid") + "' DataValueField='" & dataRowA("datavalued") & "' DataTextField='" & dataRowA("datatextd") & "' runat='server' " + allownull + " Title=""" + dataRowA("fname") + """></belneren:iDropDownList></td>"

                                Else

                                    If CodeType = "04" Then
                                        'RadioButtonList
                                        cr += "<td>" + dataRowA("fname") + "</td>"
                                        cr += "<td " + defs + "><belneren:iRadioButtonList id='" + dataRowA("fid") + "' name='" + dataRowA("fid") + "' DataValueField='" & dataRowA("datavalued") & "' DataTextField='" & dataRowA("datatextd") & "' RepeatDirection='Horizontal' runat='server'></belneren:iRadioButtonList></td>"
                                    Else
                                        If CodeType = "11" Then
                                            'select form
                                            cr += "<td>" + dataRowA("fname") + "</td>"

                                            cr += "<td " + defs + "><belneren:iSelectForm id='" + dataRowA("fid") + "' name='" + dataRowA("fid") + "' DataValueField='" & dataRowA("datavalued") & "' DataTextField='" & dataRowA("datatextd") & "' runat='server'></belneren:iSelectForm></td>"
                                        Else
                                            If CodeType = "12" Then
                                                cr += "<td>" + dataRowA("fname") + "</td>"
                                                cr += "<td " + defs + "><belneren:iDropdownInput  id='" + dataRowA("fid") + "' name='" + dataRowA("fid") + "' DataValueField='" & dataRowA("datavalued") & "' DataTextField='" & dataRowA("datatextd") & "' runat='server' DisplayType='" + dataRowA("displaytype") + "' " + allownull + " Title=""" + dataRowA("fname") + """></belneren:iDropdownInput></td>"
                                            Else
                                                If CodeType = "15" Then
                                                    cr += "<td>" + dataRowA("fname") + "</td>"
                                                    cr += "<td " + defs + "><belneren:iSelectDate id='" + dataRowA("fid") + "'  runat='server' " + allownull + " Title=""" + dataRowA("fname") + """></belneren:iSelectDate></td>"
                                                Else
                                                    ' An unrecognised codeft writes the plain text
                                                    ' codeft_fid into the row instead of markup, e.g.
                                                    ' "07_price", so it stays visible in the generated
                                                    ' output.
                                                    cr += dataRowA("codeft") + "_" + dataRowA("fid") + vbCrLf
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        cr += vbCrLf
                        ' row counts controls in the current table row and rowCount counts all
                        ' rows processed; each control occupies a label cell and an input cell, so
                        ' four controls make eight cells.
                        row = row + 1
                        rowCount = rowCount + 1
                        ' A table row is closed after every fourth control; e.g. six fields give
                        ' one row of four and then one of two, closed when rowCount reaches
                        ' items.Length.
                        If row = 4 Then
                            allrow += "<tr>" + vbCrLf + cr + "</tr>" + vbCrLf
                            cr = ""
                            row = 0
                        Else
                            ' Flushes the last partial row; when the count is an exact multiple of
                            ' four, the row = 4 branch has already closed it.
                            If rowCount = items.Length Then
                                allrow += "<tr>" + vbCrLf + cr + "</tr>" + vbCrLf
                                cr = ""
                                row = 0
                            End If
                        End If
                    Else
                        ci = ci + "<oish:iHtmlInputHidden id='" + dataRowA("fid") + "' name='" + dataRowA("fid") + "' width='60px'    runat='server'></oish:iHtmlInputHidden>" + vbCrLf

                    End If

                Next

                ' Hidden inputs are rebuilt only from the isdisplayqr='0' query below.
                ci = ""
                items = iXmlProvider.SelectRecords("apfieldquery", "gid='" & _gid & "' and Isquery='1' and isdisplayqr='0'", "porderg")

                For Each dataRow As DataRow In items
                    ci = ci + "<oish:iHtmlInputHidden id='" + dataRow("fid") + "' name='" + dataRow("fid") + "' width='60px'    runat='server'></oish:iHtmlInputHidden>" + vbCrLf
                Next
                items = Nothing

                If ci <> "" Then
                    ' The hidden inputs share one full-width row; colspan 8 matches the four
                    ' label-and-input pairs per row.
                    allrow = allrow + "<tr><td colspan=8>" + ci + "</td></tr>"
                End If

                curLine = Replace(curLine, "{Condition Table Row}", allrow) & vbCrLf

            End If
            If curLine.IndexOf("//{ControlInit}") > -1 Then

                Dim items As DataRow()
                items = iXmlProvider.SelectRecords("apfieldquery", "gid='" & _gid & "' and Isquery='1'", "porderg")
                Dim item As String = ""
                For Each row As DataRow In items
                    ' Each condition field contributes its own initialisation code from
                    ' ControlInitQuery, concatenated in porderg order.
                    item += ControlInitQuery(row)
                Next
                items = Nothing

                curLine = Replace(curLine, "//{ControlInit}", item) & vbCrLf
            End If

            If curLine.IndexOf("//{setcrsqlstr}") > -1 Then
                Dim item As String = ""
                Dim dataRowA As DataRow
                ' The model record for _gid supplies the SQL texts; when no record exists the
                ' placeholder is replaced with nothing.
                dataRowA = iXmlProvider.SelectSingleRecord("apmodelg", _gid)
                If Not dataRowA Is Nothing Then
                    Dim Sqlstr As String
                    Try

                        ' A failure while reading or converting qryfilter is swallowed, leaving
                        ' item empty so the placeholder simply disappears.
                        Sqlstr = GetRealSql(dataRowA("qryfilter").ToString)
                        ' The SQL is emitted as a C# verbatim string, e.g. SELECT a gives Sqlstr=
                        ' @"SELECT a";.
                        item = "Sqlstr= @""" + Sqlstr + """;"
                    Catch ex As Exception

                    End Try

                End If
                dataRowA = Nothing

                curLine = Replace(curLine, "//{setcrsqlstr}", item) & vbCrLf

            End If


            If curLine.IndexOf("//{querysqlstr}") > -1 Then
                Dim item As String = ""
                Dim dataRowA As DataRow
                dataRowA = iXmlProvider.SelectSingleRecord("apmodelg", _gid)
                If Not dataRowA Is Nothing Then
                    Dim Sqlstr As String
                    Try
                        ' The insertsql column supplies the query text; here it goes into a
                        ' regular C# string literal, not a verbatim one.
                        Sqlstr = GetRealSql(dataRowA("insertsql").ToString)
                        item = "QuerySqlstr=""" + Sqlstr + """;" & vbCrLf
                        ' The generated code runs the query, shows the No_Data_Found message and
                        ' clears Grid1 when nothing comes back, otherwise binds the result to
                        ' Grid1, and then disconnects.
                        item += "       BaseDataProvider db = DbSelector.GetDbClass();" & vbCrLf
                        item += "       DataView dv = db.GetDataView(QuerySqlstr);" & vbCrLf
                        item += "       if (dv.Count == 0)" & vbCrLf
                        item += "       {" & vbCrLf
                        item += "           btn.MsgBox(iMessage.GetString(""No_Data_Found""));//没有找到符合条件的资料" & vbCrLf
                        item += "           this.Grid1.DataSource = null;" & vbCrLf
                        item += "           this.Grid1.DataBind();" & vbCrLf
                        item += "       }" & vbCrLf
                        item += "       else" & vbCrLf
                        item += "       {" & vbCrLf
                        item += "           this.Grid1.DataSource = dv;" & vbCrLf
                        item += "           this.Grid1.DataBind();" & vbCrLf
                        item += "       }" & vbCrLf
                        item += "       db.Disconnect();" & vbCrLf

                    Catch ex As Exception
                        ' Unlike the {setcrsqlstr} step, failures here are rethrown, which ends
                        ' the whole expansion after the Finally block closes the file.
                        Throw
                    End Try

                End If
                dataRowA = Nothing

                curLine = Replace(curLine, "//{querysqlstr}", item) & vbCrLf

            End If

            If curLine.IndexOf("//{executesqlstr}") > -1 Then

                Dim item As String = ""
                Dim dataRowA As DataRow
                dataRowA = iXmlProvider.SelectSingleRecord("apmodelg", _gid)
                If Not dataRowA Is Nothing Then
                    Dim Sqlstr As String
                    Try
                        ' The deletesql column supplies the statement that the generated code
                        ' runs.
                        Sqlstr = GetRealSql(dataRowA("deletesql").ToString)
                        item = "ExecSqlstr=""" + Sqlstr + """;" & vbCrLf
                        ' The generated code skips execution when the SQL text is empty, and its
                        ' own catch block ignores errors from ExecuteScalar.
                        item += "       if(ExecSqlstr!= """")" & vbCrLf
                        item += "       {" & vbCrLf
                        item += "               BaseDataProvider dbA = DbSelector.GetDbClass();" & vbCrLf
                        item += "               try{" & vbCrLf
                        item += "                   dbA.ExecuteScalar(ExecSqlstr);" & vbCrLf
                        item += "               }" & vbCrLf
                        item += "               catch (Exception ex)" & vbCrLf
                        item += "               {" & vbCrLf
                        item += "               }" & vbCrLf
                        item += "           dbA.Disconnect();" & vbCrLf
                        item += "       }" & vbCrLf

                    Catch ex As Exception
                        Throw
                    End Try

                End If
                dataRowA = Nothing

                curLine = Replace(curLine, "//{executesqlstr}", item) & vbCrLf

            End If

            ' The closing column tag is the anchor: one bound field per apfield record, in porder
            ' order, is written in front of it, and the tag itself is written back after them.
            If curLine.IndexOf("</Columns>") > -1 Then
                Dim items As DataRow()
                items = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")
                Dim item As String = ""
                Dim pref As String
                Dim allownullg As String
                For Each dataRowA As DataRow In items

                    ' pref starts as the field's codeft and picks the ControlType below; an
                    ' identity field overrides it.
                    pref = dataRowA("codeft")
                    item = item + "<belneren:iBoundField DataValueField=""" + dataRowA("fid") + """ HeaderText=""" + dataRowA("fname") + """ "
                    item = item + " ControlID = """ + dataRowA("fid") + "_GridViewEdit" + """ "
                    allownullg = dataRowA("allownullg")
                    Dim PrimaryKey As Boolean = False
                    If PrimaryKey = True Then
                        item = item + " isPrimaryKey =true "
                        ' PrimaryKey is a local that stays False, so this branch and the red
                        ' header colour below are not reached.
                        allownullg = "0" 'yes
                    End If
                    If dataRowA("isdisplay") = "1" Then
                        item = item + " isdisplay =true "
                    Else
                        item = item + " isdisplay =false "
                    End If

                    ' changeby names another field whose change drives this column; an empty value
                    ' adds no attribute.
                    If dataRowA("changeby") <> "" Then
                        item = item + " ChangeByField =""" + dataRowA("changeby") + """ "
                    End If
                    If dataRowA("autopbg") = "1" Then
                        item = item + " AutoPostBack =true "
                    End If

                    ' A required column (allownullg "0") gets AllowEmpty=false and, further down,
                    ' a Blue header instead of DarkBlue.
                    If allownullg = "0" Then
                        item = item + " AllowEmpty =false "
                    End If
                    Dim FieldType As String = dataRowA("fieldtype")
                    ' Identity fields switch pref to "08", which matches no Case below and so
                    ' become Label columns; they are also marked iDentity and ReadOnly.
                    If FieldType = "idy" Then
                        pref = "08"
                        item = item + " iDentity =true "
                    End If

                    If dataRowA("isdisable") = "1" Or FieldType = "idy" Then
                        item = item + " ReadOnly =true "
                    End If
                    Select Case pref
                        Case "01" 'text
                            ' Numeric kinds get a numeric text box with precision and a display
                            ' format; idy never reaches this branch because its pref is already
                            ' "08".
                            If FieldType = "numeric" Or FieldType = "money" Or FieldType = "int" Or FieldType = "idy" Or FieldType = "intmoney" Then
                                item = item + " ControlType =""TextBoxNumeric"" "
                                item = item + " ItemType=""ItemIsNumeric"" "
                                Try
                                    ' A precision that cannot be converted to an integer leaves
                                    ' the Precision attribute out, while the format string below
                                    ' is still built from the raw value.
                                    item = item + " Precision=""" + CInt(dataRowA("precision")).ToString + """ "
                                Catch ex As Exception

                                End Try
                                item = item + " DataFormatString=""" + iFunctions.GetDataGridFormatString(dataRowA("precision"), dataRowA("separator")) + """ "
                            Else
                                If FieldType = "date" Then
                                    item = item + " ControlType =""TextBoxDate"" "
                                    item = item + " ItemType=""ItemIsDate"" "
                                Else
                                    If FieldType = "month" Then
                                        item = item + " ControlType =""TextBoxMonth"" "
                                        item = item + " ItemType=""ItemIsMonth"" "
                                    Else
                                        item = item + " ControlType =""TextBox"" "
                                        item = item + " ItemType=""ItemIsString"" "
                                    End If
                                End If
                            End If
                        Case "02" 'checkbox
                            item = item + " ControlType =""CheckBox"" "
                        Case "03" 'droplist
                            item = item + " ControlType =""DropDownList"" "
                        Case "05" 'area
                            item = item + " ControlType =""Area"" "
                        Case "12" 'dropdowninput
                            item = item + " ControlType =""DropDownInput"" "
                        Case "15" 'iSelectDate
                            item = item + " ControlType =""iSelectDate"" "
                        Case Else
                            item = item + " ControlType =""Label"" "

                    End Select

                    ' For fields taken from another table the displayed text column is named
                    ' ExTbName_datatextl, e.g. dept and name give dept_name.
                    If dataRowA("ExTbName") <> "" Then
                        Dim ExtablenameG As String = dataRowA("ExTbName")
                        item = item + " DataTextField=""" + ExtablenameG + "_" + dataRowA("datatextl") + """ "
                    End If
                    item = item + "><ItemStyle Wrap=""False"""
                    ' Numeric kinds, identity included, are right-aligned in the grid.
                    If FieldType = "numeric" Or FieldType = "money" Or FieldType = "int" Or FieldType = "idy" Or FieldType = "intmoney" Then

                        item = item + "  HorizontalAlign=""Right"" "

                    End If

                    item = item + "></ItemStyle>"
                    item = item + "<HeaderStyle font-bold=False "
                    If PrimaryKey = True Then

                        item = item + " foreColor=Red "
                    ElseIf allownullg = "0" Then
                        item = item + " foreColor=Blue "
                    Else
                        item = item + " foreColor=DarkBlue "
                    End If
                    item = item + "/>"

                    item = item + "</belneren:iBoundField >" + vbCrLf



                    ' Only displayed fields add their validation script text, message first and
                    ' header message second, for the later {script_str} step.
                    If dataRowA("isdisplay") = "1" Then
                        If dataRowA("msgval") <> "" Then
                            beforecontrol += dataRowA("msgval") + vbCrLf
                        End If
                        If dataRowA("msgvalhead") <> "" Then
                            beforecontrol += dataRowA("msgvalhead") + vbCrLf
                        End If
                    End If

                Next

                item = item + "</Columns>"
                ' Replaces the original tag with the generated fields plus a fresh closing tag, so
                ' the template's </Columns> is kept exactly once.
                curLine = Replace(curLine, "</Columns>", item) & vbCrLf
            End If

            If curLine.IndexOf("{Hidden_Panel}") > -1 Then
                Dim items As DataRow()
                ' Only fields that are both displayed and not disabled get a control from CtrlStr,
                ' one per line in porder order.
                items = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isdisplay='1' and isdisable='0'", "porder asc")
                Dim item As String = ""

                For Each dataRowA As DataRow In items
                    item = item & CtrlStr(dataRowA) & vbCrLf
                Next
                curLine = Replace(curLine, "{Hidden_Panel}", item) & vbCrLf
            End If

            If curLine.IndexOf("{script_str}") > -1 Then
                ' Inserts the script text collected while expanding </Columns>; if that tag has
                ' not yet been seen, an empty string is inserted.
                curLine = Replace(curLine, "{script_str}", beforecontrol) & vbCrLf
            End If
            ' Lines without placeholders are copied unchanged apart from a single appended line
            ' break.
            sb.Append(curLine + vbCrLf)
        End While

        Finally
            sr = Nothing
            ' Closing the FileStream here releases the template file; sr is only dereferenced, not
            ' closed itself.
            file.Close()
        End Try

        ' Reached only when the whole template expanded without an unhandled exception.
        Return sb.ToString
    End Function

End Class
