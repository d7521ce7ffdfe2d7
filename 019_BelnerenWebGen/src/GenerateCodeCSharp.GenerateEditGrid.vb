' Fills a code template for the current group by reading it line by line from the gen folder under
' _ServerMapPath and Language, replacing placeholders and returning the result as one string.
' Field settings come from "apfield" records for _gid, ordered by porder, and the table's schema
' is read only to find its primary key columns. Most placeholders are replaced where they stand,
' but any line holding "</asp:templatefield>" gets one iBoundField per field appended after it.
' That same pass gathers validation script text, which only a later "{script_string}" line can
' receive. If the template asks for query conditions and none exist, the whole output is dropped
' and "noquery" is returned.
Imports System
Imports System.IO
Imports System.Text
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Modular
Imports Belneren.Web.Business
Imports System.Data
Imports System.Web
Partial Public Class GenerateCodeCSharp
#Region "參數"
#End Region

#Region "編輯頁面模組"
    ''' <summary>
    ''' Returns either the generated text or the marker "noquery". FileName is a path relative to
    ''' gen\&lt;Language&gt;\ under the server map path.
    ''' </summary>
    Private Function GenerateEditGrid(ByVal FileName As String) As String
        ' The template is opened read-only with FileShare.Read, so other readers of the same
        ' template are not blocked while it is generated.
        Dim fs As New System.IO.FileStream(_ServerMapPath & "gen\" & Language & "\" & FileName, IO.FileMode.Open, IO.FileAccess.Read, FileShare.Read)
        Dim sr As New System.IO.StreamReader(fs, Encoding.UTF8)
        Dim str As New StringBuilder
        Dim LineStr As String = ""
        Dim ScriptStr As String = ""
        ' Only the schema is fetched, with no rows. The generator uses it solely through
        ' tb.PrimaryKey when building the grid columns.
        Dim bp As BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass()
        Dim tb As System.Data.DataTable = bp.GetDataTableSchemaOnly(Belneren.Web.DataAccess.ModularService.GetTableName(_gid))
        ' Peek returns -1 at end of stream, so every template line is processed exactly once, in
        ' order.
        While sr.Peek > -1
            LineStr = sr.ReadLine
            If InStr(LineStr, "{DataSchema}") <> 0 Then LineStr = Replace(LineStr, "{DataSchema}", _gid) & vbCrLf
            If InStr(LineStr, "{ProgID}") <> 0 Then LineStr = Replace(LineStr, "{ProgID}", _pgid) & vbCrLf
            If InStr(LineStr, "{TableName}") <> 0 Then LineStr = Replace(LineStr, "{TableName}", Belneren.Web.DataAccess.ModularService.GetTableName(_gid)) & vbCrLf
            If InStr(LineStr, "{Directory}") <> 0 Then
                LineStr = Replace(LineStr, "{Directory}", _pid) & vbCrLf
            End If
            ' Only fields flagged isquery='1' take part in the query conditions. An empty
            ' selection aborts generation before anything is returned.
            If InStr(LineStr, "{Condition Table Row}") <> 0 Then
                Dim dtr As DataRow() = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and isquery='1'", "porder asc")
                If dtr.Length = 0 Then
                    ' On the "noquery" path the table is disposed and the reader closed here,
                    ' because the cleanup at the end of the method is skipped.
                    tb.Dispose()
                    sr.Close()
                    Return "noquery"
                End If
                '查詢條件設置
                Dim ConditionTable As String = ""
                Dim ConditionRow As String = ""
                Dim ConditionColumn As String = ""
                Dim CIndex As Integer = 0
                For Each dr As DataRow In dtr
                    ' Fields with isdisplayqr "1" get a visible label cell and input cell. All
                    ' other query fields become hidden inputs collected in ConditionColumn, which
                    ' is appended after all visible rows.
                    If dr("isdisplayqr") = "1" Then
                        ' The codeft value picks the control type. An unlisted code adds no cells
                        ' but still counts in CIndex below, so it shifts where rows break.
                        Select Case dr("codeft").ToString
                            Case "01"
                                ' CodeQR "02" marks a range condition. The label is prefixed with
                                ' 起迄 and a second box is emitted whose id is the field id prefixed
                                ' with "end".
                                If dr("CodeQR") = "02" Then
                                    ConditionRow = ConditionRow + "<td>起迄" + dr("fname") + "</td>"
                                Else
                                    ConditionRow = ConditionRow + "<td>" + dr("fname") + "</td>"
                                End If
                                ConditionRow = ConditionRow & "<td>"
                                If dr("CodeQR") = "02" Then
                                    ConditionRow = ConditionRow + "<table border=0 cellspacing=0 cellpadding=0><tr><td><belneren:iTextBox id='" + dr("fid") + "' name='" + dr("fid") + "' style='width:100px;' runat='server'></belneren:iTextBox></td><td>" + "~</td><td><belneren:iTextBox id='end" + dr("fid") + "' name='end" + dr("fid") + "' style='width:100px;' runat='server'></belneren:iTextBox></td></tr></table>"
                                Else
                                    ConditionRow = ConditionRow + "<belneren:iTextBox id='" + dr("fid") + "' name='" + dr("fid") + "' style='width:100px;' runat='server'></belneren:iTextBox>"
                                End If
                                ConditionRow = ConditionRow & "</td>"
                            Case "02"
                                ConditionRow = ConditionRow + "<td>" + dr("fname") + "</td>"
                                ConditionRow = ConditionRow + "<td >" + _
                                "<belneren:iCheckBox id='" + dr("fid") + "' name='" + dr("fid") + "' text='" & dr("fname") & "' runat='server'></belneren:iCheckBox></td>"
                            Case "03"
                                ConditionRow = ConditionRow + "<td>" + dr("fname") + "</td>"
                                ConditionRow = ConditionRow + "<td >" + _
                                "<belneren:iDropDownList id='" + dr("fid") + "' name='" + dr("fid") + "' DataValueField='" & dr("datavalued") & "' DataTextField='" & dr("datatextd") & "' runat='server'></belneren:iDropDownList></td>"
                            Case "04"
                                ConditionRow = ConditionRow + "<td>" + dr("fname") + "</td>"
                                ConditionRow = ConditionRow + "<td >" + _
                                "<belneren:iRadioButtonList id='" + dr("fid") + "' name='" + dr("fid") + "' DataValueField='" & dr("datavalued") & "' DataTextField='" & dr("datatextd") & "' RepeatDirection='Horizontal' runat='server'></belneren:iRadioButtonList></td>"
                            Case "11"
                                ConditionRow = ConditionRow + "<td>" + dr("fname") + "</td>"
                                ConditionRow = ConditionRow + "<td >" + _
                                "<belneren:iSelectForm id='" + dr("fid") + "' name='" + dr("fid") + "' DataValueField='" & dr("datavalued") & "' DataTextField='" & dr("datatextd") & "' runat='server'></belneren:iSelectForm></td>"
                            Case "12"
                                ConditionRow = ConditionRow + "<td>" + dr("fname") + "</td>"
                                ConditionRow = ConditionRow + "<td >" + _
                                "<belneren:iDropdownInput id='" + dr("fid") + "' name='" + dr("fid") + "' DataValueField='" & dr("datavalued") & "' DataTextField='" & dr("datatextd") & "' runat='server' Displaytype='" + dr("displaytype") + "'></belneren:iDropdownInput></td>"
                            Case "15"
                                ' Date ranges follow the same "end" id rule as text ranges. The
                                ' pair is wrapped in a nowrap cell so both pickers stay on one
                                ' line.
                                If dr("CodeQR") = "02" Then
                                    ConditionRow = ConditionRow + "<td>起迄" + dr("fname") + "</td>"
                                    ConditionRow = ConditionRow + "<td nowrap><table border=0 cellspacing=0 cellpadding=0><tr><td><belneren:iSelectDate id='" + dr("fid") + "'  runat='server'></belneren:iSelectDate></td>" + _
                                    "<td>" + "~</td><td><belneren:iSelectDate id='end" + dr("fid") + "'  runat='server'></belneren:iSelectDate></td></tr></table></td>"
                                Else
                                    ConditionRow = ConditionRow + "<td>" + dr("fname") + "</td>"
                                    ConditionRow = ConditionRow + "<td >" + _
                                    "<belneren:iSelectDate id='" + dr("fid") + "'  runat='server'></belneren:iSelectDate></td>"
                                End If
                        End Select
                        ' Rows are built two fields at a time. Example with three visible fields:
                        ' field 1 (CIndex 1, odd) gets "<tr>" prepended; field 2 (even) closes
                        ' with "</tr>" and flushes to ConditionTable; field 3 (odd) starts a new
                        ' row.
                        CIndex = CIndex + 1
                        If CIndex Mod 2 <> 0 Then
                            ' Prepending works because ConditionRow is emptied after every even
                            ' field, so at this point it holds only the current field's cells.
                            ConditionRow = "<tr>" + ConditionRow
                        Else
                            ConditionRow = ConditionRow + "</tr>"
                            ConditionTable = ConditionTable + ConditionRow
                            ConditionRow = ""
                        End If
                    Else
                        ConditionColumn = ConditionColumn + "<oish:iHtmlInputHidden id='" + dr("fid") + "' name='" + dr("fid") + "' width='60px'    runat='server'></oish:iHtmlInputHidden>"
                    End If
                Next
                ' An odd final count leaves one row open, as field 3 in the example does. It is
                ' closed and flushed here with a single field pair.
                If CIndex Mod 2 <> 0 Then
                    ConditionRow = ConditionRow + "</tr>"
                    ConditionTable = ConditionTable + ConditionRow
                End If
                ConditionTable = ConditionTable + ConditionColumn
                LineStr = Replace(LineStr, "{Condition Table Row}", ConditionTable) & vbCrLf
            End If
            ' The hidden panel receives CtrlStr output for every field of the group, not only
            ' query fields, one per line in porder order.
            If (LineStr.IndexOf("{hidden_panel}") > -1) Then
                Dim dtr As DataRow() = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")
                Dim strctl As String = ""
                For Each dr As DataRow In dtr
                    strctl += CtrlStr(dr) & vbCrLf
                Next
                LineStr = Replace(LineStr, "{hidden_panel}", strctl) & vbCrLf
            End If
            ' The closing templatefield tag is kept as it is. The bound field markup goes after
            ' it, and every line containing the tag triggers another full set of columns and more
            ' ScriptStr text.
            If (LineStr.IndexOf("</asp:templatefield>") > -1) Then
                Dim dtr As DataRow() = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")
                Dim strctl As String = ""
                Dim codeftg As String
                For Each dr As DataRow In dtr
                    codeftg = dr("codeftg")
                    ' Each grid column binds and titles itself from the field id and name. Its
                    ' edit control id is the field id followed by "_GridViewEdit".
                    strctl += "<belneren:iBoundField DataValueField=""" + dr("fid") + """" + " HeaderText=""" + dr("fname") + """" + " "
                    strctl = strctl + " ControlID = """ + dr("fid") + "_GridViewEdit""" + " "
                    '防止輸入主鍵欄位且此欄位為非同步欄位的語法
                    Dim allownullg As String = dr("allownullg")
                    Dim ExTbName As String
                    Dim isPrimaryKey As Boolean = False
                    ' Primary key columns are matched by case-insensitive name comparison against
                    ' the schema.
                    For Each dc As DataColumn In tb.PrimaryKey
                        If dc.ColumnName.ToLower = dr("fid").ToString.ToLower Then
                            isPrimaryKey = True
                            Exit For
                        End If
                    Next
                    If isPrimaryKey = True Then
                        strctl = strctl & " isPrimaryKey =true "
                        ' A primary key is always treated as required, whatever allownullg holds,
                        ' so it gets AllowEmpty=false and the red header below.
                        allownullg = "0"
                    End If
                    If dr("isdisplay") = "1" Then
                        strctl = strctl & " isdisplay =true "
                    Else
                        strctl = strctl & " isdisplay =false "
                    End If
                    If dr("changebyg") <> "" Then
                        strctl = strctl + " ChangeByField =""" + dr("changebyg") + """ "
                    End If
                    If dr("autopbg") = "1" Then
                        strctl = strctl + " AutoPostBack =true "
                    End If
                    If allownullg = "0" Then
                        strctl = strctl & " AllowEmpty =false "
                    End If
                    Dim FieldType As String = CType(dr("fieldtype"), String)
                    ' Identity columns are forced to codeftg "08". That code has no Case of its
                    ' own, so it falls to Case Else and renders as a Label, and it is also marked
                    ' ReadOnly.
                    If FieldType = "idy" Then
                        codeftg = "08"
                        strctl = strctl + " iDentity =true "
                    End If
                    If dr("isdisable") = "1" Or FieldType = "idy" Then
                        strctl = strctl + " ReadOnly =true "
                    End If
                    Select Case codeftg
                        Case "01"
                            ' Numeric field types get a numeric textbox plus a display format
                            ' built from the field's precision and separator.
                            If FieldType = "numeric" Or FieldType = "money" Or FieldType = "int" Or FieldType = "idy" Or FieldType = "intmoney" Then
                                strctl = strctl & " ControlType =""TextBoxNumeric"" "
                                strctl = strctl & " ItemType=""ItemIsNumeric"" "
                                ' The Precision attribute is left out when dr("precision") cannot
                                ' be converted to an Integer. The exception is swallowed and
                                ' generation continues.
                                Try
                                    strctl = strctl + " Precision=""" + CType(dr("precision"), Integer).ToString + """ "
                                Catch ex As Exception

                                End Try

                                strctl = strctl + " DataFormatString=""" + iFunctions.GetDataGridFormatString(dr("precision"), dr("separator")) + """ "
                            ElseIf FieldType = "date" Then
                                strctl = strctl & " ControlType =""TextBoxDate"" "
                                strctl = strctl & " ItemType=""ItemIsDate"" "
                            ElseIf FieldType = "month" Then
                                strctl = strctl & " ControlType =""TextBoxMonth"" "
                                strctl = strctl & " ItemType=""ItemIsMonth"" "
                            Else
                                strctl = strctl & " ControlType =""TextBox"" "
                                strctl = strctl & " ItemType=""ItemIsString"" "
                            End If
                        Case "02"
                            strctl = strctl & " ControlType =""CheckBox"" "
                        Case "03"
                            strctl = strctl & " ControlType =""DropDownList"" "
                        Case "05"
                            strctl = strctl & " ControlType =""Area"" "
                        Case "12"
                            strctl = strctl & " ControlType =""DropDownInput"" "
                        Case "15"
                            strctl = strctl & " ControlType =""iSelectDate"" "
                        Case Else
                            strctl = strctl & " ControlType =""Label"" "
                    End Select
                    ' A lookup field shows a joined column named ExTbName + "_" + datatextl. For
                    ' example, "dept" and "name" give DataTextField "dept_name".
                    If dr("ExTbName") <> "" Then
                        ExTbName = dr("ExTbName")
                        strctl = strctl + " DataTextField=""" + ExTbName + "_" + dr("datatextl") + """ "
                    End If
                    strctl = strctl + "><ItemStyle Wrap=""False"""
                    ' Numeric types are right-aligned in the item style. This uses the same type
                    ' list as the numeric textbox check.
                    If FieldType = "numeric" Or FieldType = "money" Or FieldType = "int" Or FieldType = "idy" Or FieldType = "intmoney" Then
                        strctl = strctl + "  HorizontalAlign=""Right"" "
                    End If
                    strctl = strctl + "></ItemStyle>"
                    strctl = strctl + "<HeaderStyle font-bold=False "
                    If isPrimaryKey = True Then
                        strctl = strctl + " foreColor=Red "
                    ElseIf allownullg = "0" Then
                        strctl = strctl + " foreColor=Blue "
                    Else
                        strctl = strctl + " foreColor=DarkBlue "
                    End If
                    strctl = strctl + "/>"
                    strctl = strctl + "</belneren:iBoundField >" + vbNewLine
                    ' Validation script text is collected only for displayed fields with a
                    ' non-empty msgval, one entry per line.
                    If dr("isdisplay") = "1" And dr("msgval") <> "" Then
                        ScriptStr = ScriptStr + dr("msgval") + vbCrLf
                    End If
                Next
                ' The generated columns are placed on lines after the template's closing tag line.
                LineStr = LineStr & vbCrLf & strctl
                dtr = Nothing
            End If
            ' ScriptStr holds only what earlier lines produced. If "{script_string}" comes before
            ' the templatefield line, it is replaced with an empty or partial string.
            If LineStr.IndexOf("{script_string}") > -1 Then
                LineStr = Replace(LineStr, "{script_string}", ScriptStr)
            End If

            str.Append(LineStr & vbCrLf)
        End While
        ' Normal cleanup: the schema table is disposed and the file stream closed before the
        ' assembled text is returned.
        tb.Dispose()
        sr = Nothing
        fs.Close()
        Return str.ToString
    End Function
#End Region
End Class
