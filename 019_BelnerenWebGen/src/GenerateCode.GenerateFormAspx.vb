' Builds ASP.NET form page markup from field metadata: GenerateFormAspx17 fills a per-language
' template file line by line, while GenerateFormAspx writes a whole page from scratch. Both read
' field rows from the "apfield" records through iXmlProvider in porder order, along with a
' schema-only DataTable from the database provider. They lay visible fields out in a six-column
' table and emit fields whose isdisplay is "0" as hidden inputs. Each field's maxlength is stored
' in len just before its CtrlStr output is appended. The instance values _gid, _pgid, _pid,
' _tbname and _formtype must be set before either method runs.
Imports Belneren.Web.DataAccess
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Partial Public Class GenerateCode
#Region "--form生成器"

#Region "NewForm"


#Region "GenerateAspx5.0"
    ''' <summary>
    ''' Reads the named template and copies it line by line into the result, expanding placeholders
    ''' and markers as it goes; lines without a marker pass through unchanged.
    ''' </summary>
    Private Function GenerateFormAspx17(ByVal FileName As String) As String
        ' The template path is _ServerMapPath plus gen\, the current Language folder and FileName,
        ' opened read-only with read sharing.
        Dim fsAspx As FileStream = _
          New FileStream( _
          _ServerMapPath & "gen\" & Language & "\" & FileName, _
          FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim srAspx As StreamReader = New StreamReader(fsAspx, System.Text.Encoding.UTF8)
        Dim fileString As New StringBuilder()
        Dim line As String
        ' The schema table is for the table behind GetGid(_pgid, "bg"), and it serves every
        ' section below, including form_table, whose field rows come from _gid instead.
        Dim providerAccess As BaseDataProvider = DbSelector.GetDbClass()
        Dim dtAccess As DataTable = _
        providerAccess.GetDataTableSchemaOnly( _
        ModularService.GetTableName(ModularService.GetGid(Me._pgid, "bg")))
        Dim tcs1 As Integer
        Dim tcs2 As Integer
        Dim rows As DataRow()
        Dim HtmlInputHidden As String
        Dim r As DataRow
        Do While srAspx.Peek > -1
            line = srAspx.ReadLine

            ' InStr returns the 1-based position or 0, so a nonzero result means the token is
            ' present; every substituted line gains a line break on top of the one added when it
            ' is appended.
            If InStr(line, "{DataSchema}") Then
                line = Replace(line, "{DataSchema}", Me._gid) & vbNewLine
            End If

            If InStr(line, "{ProgID}") Then
                line = Replace(line, "{ProgID}", Me._pgid) & vbNewLine
            End If

            If InStr(line, "{Directory}") Then
                line = Replace(line, "{Directory}", Me._pid) & vbNewLine
            End If

            If InStr(line, "{TableName}") Then
                line = Replace(line, "{TableName}", ModularService.GetTableName(ModularService.GetGid(Me._pgid, "bg"))) & vbNewLine
            End If

            ' Detection looks for the bare word while the replacement targets the braced
            ' {form_table}, so a line mentioning form_table without braces still triggers the
            ' table build and keeps its text.
            If line.IndexOf("form_table") > -1 Then
                rows = iXmlProvider.SelectRecords("apfield", "gid='" & Me._gid & "'", "porder asc")
                Dim ColCount As Integer = 0
                Dim s As New System.Text.StringBuilder
                s.Append("<table id='FormTable' TableName=""" & ModularService.GetTableName(Me._gid) & """ DataSchema=""" & Me._gid & """ class='table' bordercolor='#666666' border='1' align='Left' style='border-color:#666666;border-width:1px;border-style:solid;font-size:10pt;border-collapse:collapse;'><tr>")
                Dim maxlength As Integer

                For Each r In rows
                    ' Defaults to 1 when the schema has no column with this fid; otherwise the
                    ' database column's MaxLength is used.
                    maxlength = 1
                    If dtAccess.Columns.Contains(r("fid")) Then
                        maxlength = dtAccess.Columns.Item(r("fid")).maxlength
                    End If
                    len = maxlength
                    ' Marked "1" when the fid matches a primary-key column of the schema table,
                    ' compared case-insensitively.
                    Dim isKey As String = "0"
                    For Each dc As DataColumn In dtAccess.PrimaryKey
                        If dc.ColumnName.ToLower = r("fid").ToString().ToLower Then
                            isKey = "1"
                            Exit For
                        End If
                    Next

                    ' Rows with isdisplay "1" become table cells and "0" becomes hidden inputs;
                    ' any other value produces no output.
                    If r("isdisplay") = "1" Then
                        ' Each row holds six grid units, and a field uses one label cell plus
                        ' colspan value cells; a full row (ColCount 6) closes before the next
                        ' field.
                        If ColCount Mod 6 = 0 And ColCount > 0 Then
                            ColCount = 0
                            s.Append("</tr><tr>")
                        End If
                        ' Example: ColCount 4 and colspan 2 give tcs2 = 7, which exceeds 6, so 2
                        ' empty cells pad the row, a new row opens and ColCount becomes 3.
                        tcs2 = ColCount + 1 + r("colspan")

                        If tcs2 > 6 Then
                            tcs2 = 6 - ColCount
                            For tcs1 = 1 To tcs2
                                s.Append("<td>")
                                s.Append("</td>")
                            Next
                            ' The field's own label and value cells start the new row, so the
                            ' count restarts at its width.
                            ColCount = 1 + r("colspan")
                            s.Append("</tr><tr>")
                        Else
                            ColCount = tcs2
                        End If

                        Dim strColSpan As String = " colspan='" & r("colspan") & "'"

                        s.Append("<td>")
                        s.Append(r("fname"))
                        s.Append("</td>")
                        Dim allownull As String = r("allownull")
                        ' The value cell carries isPrimaryKey, AllowEmpty, ControlType, TitleName
                        ' and ControlID attributes copied from the field row and schema.
                        s.Append("<td " & strColSpan & "   isPrimaryKey=""" & isKey & """" & " AllowEmpty=""" & allownull & """" & " ControlType=""" & r("codeft") & """" & "  TitleName=""" & r("fname") & """" & " ControlID=""" & r("fid") & """" & ">" & vbNewLine)
                        s.Append(CtrlStr(r) & vbNewLine)
                        s.Append("</td>" & vbNewLine)
                    ElseIf r("isdisplay") = "0" Then
                        ' Hidden fields collect here and are placed after the table closes,
                        ' outside its cells.
                        HtmlInputHidden &= "<oish:iHtmlInputHidden  runat='server' id='" & _
                                        r("fid") & "'   isPrimaryKey=""" & isKey & """" & "/>" & vbNewLine
                    End If
                Next
                ' This path adds no padding cells to a partly filled last row, unlike
                ' GenerateFormAspx.
                s.Append("</tr></table>")
                s.Append(HtmlInputHidden)
                line = Replace(line, "{form_table}", s.ToString()) & vbNewLine
                s = Nothing
            End If

            If line.IndexOf("hidden_panel") > -1 Then
                ' Emits every field of the "bg" form, visible or not, as plain control markup with
                ' no table layout.
                rows = iXmlProvider.SelectRecords("apfield", "gid='" & ModularService.GetGid(Me._pgid, "bg") & "'", "porder asc")
                Dim pfields As String = ""
                For Each pfield As DataRow In rows
                    len = 1
                    If dtAccess.Columns.Contains(pfield("fid")) Then len = dtAccess.Columns.Item(pfield("fid")).maxlength
                    pfields &= CtrlStr(pfield) & vbNewLine
                Next
                line = Replace(line, "{hidden_panel}", pfields) & vbNewLine
            End If

            If line.IndexOf("parent_request") > -1 Then
                ' One hidden iTextBox per key link ties a body field to its parent field; the IDs
                ' take the form bodykey_ParentKey.
                rows = iXmlProvider.SelectRecords("apkey", "gid='" & ModularService.GetGid(Me._pgid, "bg") & "'")   '显示和编辑页的关键字才能过滤
                Dim pfields As String = ""
                For Each pfield As DataRow In rows
                    pfields &= "<Belneren:iTextBox runat=server id=""" & pfield("bodykey") & "_ParentKey""" & " iField=""" & pfield("bodykey") & """" & " iParentField=""" & pfield("parentkey") & """" & "></Belneren:iTextBox> "
                Next
                rows = Nothing

                line = Replace(line, "{parent_request}", pfields) & vbNewLine

            End If

            ' The marker line is kept, and the generated grid columns are appended after it rather
            ' than replacing it.
            If line.IndexOf("</asp:templatefield>") > -1 Then
                rows = iXmlProvider.SelectRecords("apfield", "gid='" & ModularService.GetGid(Me._pgid, "bg") & "'", "porder asc")
                Dim r3 As DataRow()
                Dim pfields As String = ""
                For Each pfield As DataRow In rows
                    r3 = iXmlProvider.SelectRecords("apkey", "gid='" & ModularService.GetGid(Me._pgid, "bg") & "' and bodykey='" & pfield("fid") & "'")
                    ' Fields listed as a bodykey in apkey are skipped, because they are filled
                    ' from the parent through parent_request.
                    If r3.Length = 0 Then
                        Dim ctrl_type As String = pfield("codeft")

                        pfields &= "<belneren:iBoundField DataValueField=""" & pfield("fid") & """" & " HeaderText=""" & pfield("fname") & """" & " "
                        pfields &= " ControlID = """ & pfield("fid") & "_GridViewEdit""" & " "

                        Dim allownullg As String = pfield("allownullg")

                        Dim isKey As Boolean = False
                        For Each dc As DataColumn In dtAccess.PrimaryKey
                            If dc.ColumnName.ToLower = pfield("fid").ToString().ToLower Then
                                isKey = True
                                Exit For
                            End If
                        Next
                        ' A primary key is always treated as required, so it also receives
                        ' AllowEmpty=false below and a red header.
                        If isKey Then
                            pfields &= " isPrimaryKey =true "
                            allownullg = "0"
                        End If

                        If pfield("isdisplay") = "1" Then
                            pfields &= " isdisplay =true "
                        Else
                            pfields &= " isdisplay =false "
                        End If

                        If pfield("changeby") <> "" Then
                            pfields &= " ChangeByField =""" & pfield("changeby") & """" & " "
                        End If

                        If pfield("autopbg") = "1" Then
                            pfields &= " AutoPostBack =true "
                        End If

                        ' Only required fields get an explicit AllowEmpty; nullable fields omit
                        ' the attribute.
                        If allownullg = "0" Then
                            pfields &= " AllowEmpty =false "
                        End If


                        Dim ft As String = pfield("fieldtype")
                        ' Example: fieldtype "idy" sets ctrl_type to "08", which matches no case
                        ' below and falls to Label, and the field is also marked iDentity and
                        ' ReadOnly.
                        If ft = "idy" Then '含种子字段的文本
                            ctrl_type = "08"
                            pfields &= " iDentity =true "
                        End If

                        If pfield("isdisable") = "1" Or ft = "idy" Then
                            pfields &= " ReadOnly =true "
                        End If

                        ' Maps codeft codes to grid control types, and for code "01" the fieldtype
                        ' further picks a numeric, date, month or plain text box.
                        Select Case ctrl_type
                            Case "01" '文本
                                If ft = "numeric" Or ft = "money" Or ft = "int" Or ft = "idy" Or ft = "intmoney" Then
                                    pfields &= " ControlType =""TextBoxNumeric"" "
                                ElseIf ft = "date" Then
                                    pfields &= " ControlType =""TextBoxDate"" "
                                ElseIf ft = "month" Then
                                    pfields &= " ControlType =""TextBoxMonth"" "
                                Else
                                    pfields &= " ControlType =""TextBox"" "
                                End If
                            Case "02"
                                pfields &= " ControlType =""CheckBox"" "
                            Case "03"
                                pfields &= " ControlType =""DropDownList"" "
                            Case "05"
                                pfields &= " ControlType =""Area"" "
                            Case "12"
                                pfields &= " ControlType =""DropDownInput"" "
                            Case "15"
                                pfields &= " ControlType =""iSelectDate"" "
                            ' Any code not listed, including "08" from identity fields, renders as
                            ' a Label.
                            Case Else
                                pfields &= " ControlType =""Label"" "
                        End Select

                        If pfield("ExTbName") <> "" Then
                            Dim ExTbName As String = pfield("ExTbName")
                            ' Only fields with a lookup table name get a DataTextField, taken from
                            ' datatextl.
                            pfields &= " DataTextField=""" & pfield("datatextl") & """" & " "
                        End If

                        pfields &= "><ItemStyle Wrap=""False""></ItemStyle>"
                        pfields &= "<HeaderStyle font-bold=False "

                        ' Header colours follow priority: red for a key, blue for a required
                        ' field, dark blue otherwise.
                        If isKey Then
                            pfields &= " foreColor=Red "
                        ElseIf allownullg = "0" Then
                            pfields &= " foreColor=Blue "
                        Else
                            pfields &= " foreColor=DarkBlue "
                        End If

                        pfields &= "/>"

                        pfields &= "</belneren:iBoundField >" & vbNewLine
                    End If
                Next

                ' The column definitions follow the marker line, so they land after the existing
                ' template column in the source order.
                line = line & vbNewLine & pfields
                rows = Nothing
            End If
            ' Every line, changed or not, is appended with a line break, so the output keeps the
            ' template's line order.
            fileString.Append(line & vbNewLine)
        Loop
        ' The schema table and file stream are released only after the last template line has been
        ' processed.
        dtAccess.Dispose()
        srAspx = Nothing
        fsAspx.Close()

        Return fileString.ToString()

    End Function


#End Region

#End Region
#Region "BaseForm"
    ''' <summary>
    ''' Writes a complete page directly, with register directives, the page directive, head, toolbar
    ''' and a panel holding the field table, without using any template file.
    ''' </summary>
    Private Function GenerateFormAspx() As String

        Dim ColCount As Integer
        Dim r As DataRow
        Dim dt As DataTable
        Dim rows As DataRow()
        Dim HtmlInputHidden As String
        Dim tcs2 As Integer
        Dim fileString As New StringBuilder()
        Dim rowsString As New StringBuilder()
        ColCount = 0
        Dim provider As BaseDataProvider = DbSelector.GetDbClass()
        ' Uses _tbname for the schema, whereas GenerateFormAspx17 derives its table name from
        ' _pgid.
        dt = provider.GetDataTableSchemaOnly(_tbname)
        rows = iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "'", "porder asc")

        fileString.Append("<%@ register tagprefix='belneren' namespace='Belneren.Web.UI.WebControls' assembly='Belneren.Web' %>" & vbNewLine)
        fileString.Append("<%@ register tagprefix='oish' namespace='Belneren.Web.UI.HtmlControls' assembly='Belneren.Web' %>" & vbNewLine)
        fileString.Append("<%@ Register Assembly=""Belneren.Web.Business"" Namespace=""Belneren.Web.Business"" TagPrefix=""Belneren"" %>" & vbNewLine)
        ' The Codebehind file and the inherited class are both named from _gid, with the class
        ' placed under the _pid namespace.
        fileString.Append("<%@ Page Language='vb' AutoEventWireup='false' Codebehind=" & _
         _gid & ".aspx.vb Inherits=" & _pid & "." & _gid & "%>" & vbNewLine)
        fileString.Append("<!DOCTYPE HTML PUBLIC '-//W3C//DTD HTML 4.0 Transitional//EN'>" & vbNewLine)
        fileString.Append("<html>" & vbNewLine & vbTab & "<head>" & vbNewLine & "<title>" & _gid & "</title>" & vbNewLine)
        ' _formtype "bf" selects stylesbf.css and "f" selects styles.css; any other value writes
        ' no stylesheet link.
        If _formtype = "bf" Then
            fileString.Append("       <link href='../common/stylesbf.css' type='text/css' rel='stylesheet'>" & vbNewLine)
        ElseIf _formtype = "f" Then
            fileString.Append("       <link href='../common/styles.css' type='text/css' rel='stylesheet'>" & vbNewLine)
        End If

        fileString.Append("   </head>" & vbNewLine)
        fileString.Append("<body>" & vbNewLine)
        fileString.Append("<form id='Form1' method='post' runat='server'>" & vbNewLine)
        ' The toolbar follows the same choice, detail for "bf" and master for "f", with none for
        ' other form types.
        If _formtype = "bf" Then
            fileString.Append("<Belneren:sDetailFormToolBar id='btn' runat='server' ></Belneren:sDetailFormToolBar><br />" & vbNewLine)
        ElseIf _formtype = "f" Then
            fileString.Append("<Belneren:sMasterFormToolBar id='btn' runat='server' ></Belneren:sMasterFormToolBar><br />" & vbNewLine)
        End If


        rowsString.Append("<Belneren:iPanel id='panel1' runat='server'>" & vbNewLine)
        rowsString.Append("<table class='table' bordercolor='#666666' border='1' align='Center' style='border-color:#666666;border-width:1px;border-style:solid;font-size:10pt;border-collapse:collapse;'><tr>" & vbNewLine)
        HtmlInputHidden = ""
        For Each r In rows
            len = 1
            ' Defaults len to 1 unless the schema has a column with this fid, in which case its
            ' MaxLength is used.
            If dt.Columns.Contains(r("fid")) Then
                len = dt.Columns.Item(r("fid")).maxlength
            End If

            If r("isdisplay") = "1" Then
                ' Applies the same six-unit row layout as the template path, but the value cells
                ' here carry only colspan, with no key or control attributes.
                If ColCount Mod 6 = 0 And ColCount > 0 Then
                    ColCount = 0
                    rowsString.Append("</tr><tr>")
                End If

                tcs2 = ColCount + 1 + r("colspan")

                ' Example: ColCount 3 and colspan 3 give tcs2 = 7, so 3 empty cells fill the row
                ' and the field opens the next row with ColCount 4.
                If tcs2 > 6 Then
                    tcs2 = 6 - ColCount
                    For tcs1 As Integer = 1 To tcs2
                        rowsString.Append("<td>")
                        rowsString.Append("</td>")
                    Next
                    ColCount = 1 + r("colspan")
                    rowsString.Append("</tr><tr>")
                Else
                    ColCount = tcs2
                End If

                Dim strColSpan As String = " colspan='" & r("colspan") & "'"

                rowsString.Append("<td>")
                rowsString.Append(r("fname"))
                rowsString.Append("</td>")

                rowsString.Append("<td " & strColSpan & ">" & vbNewLine)
                rowsString.Append(CtrlStr(r) & vbNewLine)
                rowsString.Append("</td>" & vbNewLine)

            ElseIf r("isdisplay") = "0" Then
                ' Hidden inputs here carry only the fid as their id, with no isPrimaryKey
                ' attribute.
                HtmlInputHidden &= "<oish:iHtmlInputHidden  runat='server' id='" & _
                                r("fid") & "'/>" & vbNewLine
            End If
        Next

        ' Pads a partly filled last row up to six cells; when ColCount is exactly 6, tcs2 is 0 and
        ' the loop adds nothing.
        If ColCount > 0 Then
            tcs2 = 6 - ColCount
            For tcs1 As Integer = 1 To tcs2
                rowsString.Append("<td>")
                rowsString.Append("</td>")
            Next
        End If

        rowsString.Append("</tr></table>" & vbNewLine)
        ' Hidden inputs sit inside the panel but after the table.
        rowsString.Append(HtmlInputHidden)
        rowsString.Append("</belneren:ipanel>" & vbNewLine)
        fileString.Append(rowsString)
        fileString.Append("</form></body></html>")

        dt.Dispose()
        Return fileString.ToString()

    End Function

#End Region

#End Region

End Class
