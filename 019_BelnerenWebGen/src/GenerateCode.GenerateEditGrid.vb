' Builds generated page source by reading a template file from the gen folder under
' _ServerMapPath, in the subfolder named by Language, one line at a time. Each line is checked for
' placeholders, which are replaced or expanded, and the result is collected in a StringBuilder and
' returned. Simple tokens take the instance fields _gid, _pgid and _pid or the table name looked
' up from _gid. Query-form rows, hidden controls and grid columns are built from the "apfield"
' records selected for _gid in porder order. The table's primary key comes from a schema-only
' DataTable fetched once before the loop. If the template asks for query rows but no field is
' marked as a query field, the method returns the marker "noquery" instead of code.
Imports System.Text
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports Belneren.Web.Common
Imports System.Web.Hosting
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Imports System.Web.Configuration

Partial Public Class GenerateCode


    ''' <summary>
    ''' Returns either the fully expanded template text or the string "noquery". The caller must set
    ''' _ServerMapPath, Language, _gid, _pgid and _pid first, because every path and substitution
    ''' reads them.
    ''' </summary>
    Private Function GenerateEditGrid(ByVal FileName As String) As String
        ' FileShare.Read lets other readers open the same template at the same time. The Finally
        ' block closes the stream on every exit, including exceptions. Closing a FileStream that
        ' is already closed is allowed, so the earlier Close calls do not conflict with it.
        Dim _fs As New FileStream(_ServerMapPath + "gen\" + Language + "\" + FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        Try
        Dim _streamreader As New StreamReader(_fs, System.Text.Encoding.UTF8)
        Dim _strcode As New StringBuilder
        Dim _line As String = ""
        Dim ba As BaseDataProvider = DbSelector.GetDbClass()
        ' Only the column layout is fetched, never any rows. It is used further down solely to
        ' test which fields belong to the primary key.
        Dim dtSchema As DataTable = ba.GetDataTableSchemaOnly(ModularService.GetTableName(_gid))
        ' Peek returns -1 once the end of the stream is reached, so every template line is read
        ' exactly once.
        While _streamreader.Peek > -1
            _line = _streamreader.ReadLine

            ' InStr returns 0 when the token is absent, which converts to False. Each substitution
            ' adds vbCrLf, and the Append at the end of the loop adds another, so every
            ' substituted line is followed by an extra blank line.
            If InStr(_line, "{DataSchema}") Then
                _line = Replace(_line, "{DataSchema}", Me._gid) + vbCrLf
            End If

            '模組的根目錄路徑
            If InStr(_line, "{ProgID}") Then
                _line = Replace(_line, "{ProgID}", Me._pgid) + vbCrLf
            End If

            '表名
            If InStr(_line, "{TableName}") Then
                _line = Replace(_line, "{TableName}", ModularService.GetTableName(Me._gid)) + vbCrLf
            End If

            '目錄名
            If InStr(_line, "{Directory}") Then
                _line = Replace(_line, "{Directory}", _pid) + vbCrLf
            End If

            ' Expands into the query form: the fields of this group with isquery='1', laid out two
            ' per table row.
            If InStr(_line, "{Condition Table Row}") Then
                ' Builds the filter by quoting _gid directly into the expression string.
                Dim dv_group As DataRow() = iXmlProvider.SelectRecords("apfield", "gid='" & Me._gid & "' and isquery='1'", "porder asc")
                ' The stream and schema are released before this early return. The Finally block
                ' then closes the stream a second time, which is harmless.
                If dv_group.Length = 0 Then
                    dtSchema.Dispose()
                    _fs.Close()
                    Return "noquery"
                End If

                Dim strNamesText As String = ""
                Dim tr As String = ""
                Dim strtheaderinfo As String = ""

                ' icount counts only displayed fields and decides row breaks. For three displayed
                ' fields, the first gives icount 1 and gets "<tr>" prefixed. The second gives 2,
                ' gets "</tr>" appended and flushes the row. The third gives 3 and opens a new
                ' row, which is closed after the loop.
                Dim icount As Integer = 0
                For Each drrow As DataRow In dv_group
                    ' Fields with isdisplayqr other than "1" become hidden inputs. They are
                    ' collected separately and placed after all visible rows.
                    If drrow("isdisplayqr") = "1" Then
                        ' Any codeft value not listed here adds no cells, but it still advances
                        ' icount and so still takes up half a row.
                        Select Case drrow("codeft").ToString
                            Case "01"
                                ' CodeQR "02" marks a range query. The label gets a range prefix,
                                ' and a second text box is emitted whose id and name are the fid
                                ' prefixed with "end".
                                If drrow("CodeQR") = "02" Then
                                    tr += "<td>起迄" + drrow("fname") + "</td>"
                                Else
                                    tr += "<td>" + drrow("fname") + "</td>"
                                End If
                                tr += "<td>"
                                If drrow("CodeQR") = "02" Then
                                    tr += "<belneren:iTextBox id='" + drrow("fid") + "' name='" + drrow("fid") + "' style='width:100px;' runat='server'></belneren:iTextBox>"
                                    tr += "~<belneren:iTextBox id='end" + drrow("fid") + "' name='end" + drrow("fid") + "' style='width:100px;' runat='server'></belneren:iTextBox>"
                                Else
                                    tr += "<belneren:iTextBox id='" + drrow("fid") + "' name='" + drrow("fid") + "' style='width:100px;' runat='server'></belneren:iTextBox>"
                                End If
                                tr += "</td>"
                            Case "02"
                                tr += "<td>" + drrow("fname") + "</td>"
                                tr += "<td ><belneren:iCheckBox id='" + drrow("fid") + "' name='" + drrow("fid") + "' text='" & drrow("fname") & "' runat='server'></belneren:iCheckBox></td>"
                            Case "03"
                                tr += "<td>" + drrow("fname") + "</td>"
                                tr += "<td ><belneren:iDropDownList id='" + drrow("fid") + "' name='" + drrow("fid") + "' DataValueField='" & drrow("datavalued") & "' DataTextField='" & drrow("datatextd") & "' runat='server'></belneren:iDropDownList></td>"
                            Case "04"
                                tr += "<td>" + drrow("fname") + "</td>"
                                tr += "<td ><belneren:iRadioButtonList id='" + drrow("fid") + "' name='" + drrow("fid") + "' DataValueField='" & drrow("datavalued") & "' DataTextField='" & drrow("datatextd") & "' RepeatDirection='Horizontal' runat='server'></belneren:iRadioButtonList></td>"
                            Case "11"
                                tr += "<td>" + drrow("fname") + "</td>"
                                tr += "<td ><belneren:iSelectForm id='" + drrow("fid") + "' name='" + drrow("fid") + "' DataValueField='" & drrow("datavalued") & "' DataTextField='" & drrow("datatextd") & "' runat='server'></belneren:iSelectForm></td>"
                            Case "12"
                                tr += "<td>" + drrow("fname") + "</td>"
                                tr += "<td ><belneren:iDropdownInput id='" + drrow("fid") + "' name='" + drrow("fid") + "' DataValueField='" & drrow("datavalued") & "' DataTextField='" & drrow("datatextd") & "' runat='server'></belneren:iDropdownInput></td>"
                        End Select

                        icount += 1
                        If icount Mod 2 <> 0 Then
                            ' tr holds only this field's cells at this point, because it is
                            ' cleared after each flushed pair, so prefixing opens a fresh row.
                            tr = "<tr>" & tr
                        Else
                            tr += "</tr>"
                            strNamesText += tr
                            tr = ""
                        End If
                    Else
                        strtheaderinfo += "<oish:iHtmlInputHidden id='" + drrow("fid") + "' name='" + drrow("fid") + "' width='60px' " + "   runat='server'></oish:iHtmlInputHidden>"
                    End If
                Next
                ' An odd count means the last row holds a single field and has not been closed
                ' yet.
                If icount Mod 2 <> 0 Then
                    tr += "</tr>"
                    strNamesText += tr
                End If
                strNamesText += strtheaderinfo
                _line = Replace(_line, "{Condition Table Row}", strNamesText) + vbCrLf
            End If


            '增加其他隱藏的表單控件
            If _line.IndexOf("{hidden_panel}") > -1 Then
                ' Unlike the query form, the hidden panel covers every field of the group. Each
                ' field's markup comes from CtrlStr.
                Dim dv_all As DataRow() = iXmlProvider.SelectRecords("apfield", "gid='" & Me._gid & "'", "porder asc")
                Dim hiddenhtml As String = ""
                For Each drrow As DataRow In dv_all
                    hiddenhtml += CtrlStr(drrow) + vbCrLf
                Next
                _line = Replace(_line, "{hidden_panel}", hiddenhtml) + vbCrLf
            End If

            ' The match is case-sensitive, so the template must contain the closing tag in
            ' lowercase. The generated columns are appended after this line, not inserted inside
            ' it.
            If _line.IndexOf("</asp:templatefield>") > -1 Then
                Dim dv_group As DataRow() = iXmlProvider.SelectRecords("apfield", "gid='" & Me._gid & "'", "porder asc")
                Dim bodystring As String = ""
                For Each drrow As DataRow In dv_group

                    ' code can be overridden to "08" for identity columns, and that value then
                    ' falls through to the Label control type.
                    Dim code As String = drrow("codeft")
                    bodystring += "<belneren:iBoundField DataValueField=" + Chr(34) + drrow("fid") + Chr(34) + " HeaderText=" + Chr(34) + drrow("fname") + Chr(34) + " "
                    bodystring += " ControlID = " + Chr(34) + drrow("fid") + "_GridViewEdit" + Chr(34) + " "
                    ' Primary-key fields are forced to "0", so they always get AllowEmpty=false
                    ' whatever the record says.
                    Dim allownullg As String = drrow("allownullg")

                    '''''''''取出主键的判断'''''''''''''''''''''''''''''''''''''''''''''''
                    Dim IsPrimaryKey As Boolean = False
                    For Each primaryKey As DataColumn In dtSchema.PrimaryKey
                        ' The comparison is made case-insensitive by lowering both the schema
                        ' column name and the fid.
                        If primaryKey.ColumnName.ToLower = drrow("fid").ToString.ToLower Then
                            IsPrimaryKey = True
                            Exit For
                        End If
                    Next
                    If IsPrimaryKey Then
                        bodystring += " isPrimaryKey =true "
                        allownullg = "0"
                    End If
                    '''''''''取出主键的判断'''''''''''''''''''''''''''''''''''''''''''''''


                    '''''''''isdisplay'''''''''''''''''''''''''''''''''''''''''''''''
                    If drrow("isdisplay") = "1" Then
                        bodystring += " isdisplay =true "
                    Else
                        bodystring += " isdisplay =false "
                    End If
                    '''''''''isdisplay'''''''''''''''''''''''''''''''''''''''''''''''

                    '''''''''changeby'''''''''''''''''''''''''''''''''''''''''''''''
                    If drrow("changeby") <> "" Then
                        bodystring += " ChangeByField =" + Chr(34) + drrow("changeby") + Chr(34) + " "
                    End If
                    '''''''''changeby'''''''''''''''''''''''''''''''''''''''''''''''

                    '''''''''autopbg'''''''''''''''''''''''''''''''''''''''''''''''
                    If drrow("autopbg") = "1" Then
                        bodystring += " AutoPostBack =true "
                    End If
                    '''''''''autopbg'''''''''''''''''''''''''''''''''''''''''''''''


                    '''''''''allownull'''''''''''''''''''''''''''''''''''''''''''''''
                    If allownullg = "0" Then
                        bodystring += " AllowEmpty =false "
                    End If
                    '''''''''allownull'''''''''''''''''''''''''''''''''''''''''''''''


                    '''''''''fieldtype'''''''''''''''''''''''''''''''''''''''''''''''
                    Dim fieldtype As String = drrow("fieldtype")
                    ' Identity fields are marked iDentity, switched to code "08" (a Label) and
                    ' made ReadOnly below.
                    If fieldtype = "idy" Then
                        code = "08"
                        bodystring += " iDentity =true "
                    End If
                    ' Or is not short-circuiting, so both sides are evaluated. Either one alone is
                    ' enough to add ReadOnly.
                    If drrow("isdisable") = "1" Or fieldtype = "idy" Then
                        bodystring += " ReadOnly =true "
                    End If
                    '''''''''fieldtype'''''''''''''''''''''''''''''''''''''''''''''''

                    Select Case code
                        Case "01"
                            ' Numeric-like field types get the numeric text box. date and month
                            ' get their own text boxes, and every other type gets a plain TextBox.
                            If fieldtype = "numeric" Or fieldtype = "money" Or fieldtype = "int" Or fieldtype = "idy" Or fieldtype = "intmoney" Then
                                bodystring += " ControlType =" + Chr(34) + "TextBoxNumeric" + Chr(34) + " "
                            ElseIf fieldtype = "date" Then
                                bodystring += " ControlType =" + Chr(34) + "TextBoxDate" + Chr(34) + " "
                            ElseIf fieldtype = "month" Then
                                bodystring += " ControlType =" + Chr(34) + "TextBoxMonth" + Chr(34) + " "
                            Else
                                bodystring += " ControlType =" + Chr(34) + "TextBox" + Chr(34) + " "
                            End If
                        Case "02"
                            bodystring += " ControlType =" + Chr(34) + "CheckBox" + Chr(34) + " "
                        Case "03"
                            bodystring += " ControlType =" + Chr(34) + "DropDownList" + Chr(34) + " "
                        Case "05"
                            bodystring += " ControlType =" + Chr(34) + "Area" + Chr(34) + " "
                        Case "12"
                            bodystring += " ControlType =" + Chr(34) + "DropDownInput" + Chr(34) + " "
                        Case "15"
                            bodystring += " ControlType =" + Chr(34) + "iSelectDate" + Chr(34) + " "
                        Case Else
                            bodystring += " ControlType =" + Chr(34) + "Label" + Chr(34) + " "
                    End Select



                    '''''''''DataTextField'''''''''''''''''''''''''''''''''''''''''''''''
                    If drrow("ExTbName") <> "" Then
                        Dim ExTbName As String = drrow("ExTbName")
                        bodystring += " DataTextField=" + Chr(34) + drrow("datatextl") + Chr(34) + " "
                    End If
                    '''''''''DataTextField'''''''''''''''''''''''''''''''''''''''''''''''


                    bodystring += "><ItemStyle Wrap=" + Chr(34) + "False" + Chr(34) + "></ItemStyle>"


                    ' Header colour marks the column's role. Primary keys show red, required
                    ' fields (allownullg "0") show Blue, and all others show DarkBlue.
                    bodystring += "<HeaderStyle font-bold=False "
                    If IsPrimaryKey Then
                        bodystring += " foreColor=Red "
                    Else
                        If allownullg = "0" Then
                            bodystring += " foreColor=Blue "
                        Else
                            bodystring += " foreColor=DarkBlue "
                        End If
                    End If
                    bodystring += "/>"


                    bodystring += "</belneren:iBoundField >" + vbCrLf
                Next

                ' The template line is kept and all generated columns follow it, joined to it with
                ' an extra line break.
                _line = _line + vbCrLf + bodystring
                dv_group = Nothing
            End If

            _strcode.Append(_line + vbCrLf)
        End While
        ' Normal exit: the schema is released and the stream is closed before returning. The
        ' Finally block then closes the stream again.
        dtSchema.Dispose()
        _streamreader = Nothing
        _fs.Close()
        Return _strcode.ToString
        Finally
            _fs.Close()
        End Try
    End Function

End Class
