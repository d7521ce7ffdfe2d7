' Generates ASP.NET page source text by reading a template file from the gen folder under
' _ServerMapPath for the current Language and replacing placeholder tokens line by line.
' GenerateFormG fills the query-form template. It looks up the apfield records for _gid through
' iXmlProvider and builds from them the condition input rows, the hidden fields and the grid
' columns. GenerateFormRpt fills a template named by the caller and replaces only the program and
' directory tokens. Both read _ServerMapPath, Language, _pgid and _pid, so these must be set
' before either is called, and both return the whole output as one string.
Imports System.Data
Imports System.IO
Imports System.Web

Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls.iHtmlEditor

Partial Public Class GenerateCodeCSharp

    ''' <summary>
    ''' Returns the filled generate_G template, or the literal "noquery" when _gid has no query
    ''' fields, so callers must check for that value before using the result as page text.
    ''' </summary>
    Private Function GenerateFormG() As String
        Dim filename As String = _ServerMapPath + "gen\" + Language + "\generate_G.aspx.txt"
        Dim fstemp As New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        ' Encoding.Default is the system ANSI code page, so the template must be saved in that
        ' encoding for the Chinese label text to survive.
        Dim sr As New IO.StreamReader(fstemp, System.Text.Encoding.[Default])
        Dim tmpstr As String
        Dim stn As New Text.StringBuilder
        Dim ix As New iXmlProvider
        Dim datatmp2 As DataRow()

        ' Peek returns -1 only at the end of the stream, so each template line is read once.
        While sr.Peek() > -1
            tmpstr = sr.ReadLine

            ' Each token check runs on the result of the previous replacement, so one line may
            ' carry several tokens.
            If InStr(tmpstr, "{DataSchema}") <> 0 Then
                tmpstr = Replace(tmpstr, "{DataSchema}", _gid) + vbCrLf
            End If

            If InStr(tmpstr, "{ProgID}") <> 0 Then
                tmpstr = Replace(tmpstr, "{ProgID}", _pgid) + vbCrLf
            End If

            If InStr(tmpstr, "{btn_isDisplay}") <> 0 Then
                ' "09" appears in both cases, and Select Case takes the first match, so "09" gives
                ' "true". Codes not listed leave the token in the output unchanged.
                Select Case _codept
                    Case "02", "07", "01", "09"
                        tmpstr = Replace(tmpstr, "{btn_isDisplay}", "true") + vbCrLf
                    Case "09", "10", "14", "19", "11", "17"
                        tmpstr = Replace(tmpstr, "{btn_isDisplay}", "false") + vbCrLf
                    Case Else

                End Select
            End If

            If InStr(tmpstr, "{Directory}") <> 0 Then
                tmpstr = Replace(tmpstr, "{Directory}", _pid) + vbCrLf
            End If


            If InStr(tmpstr, "{Condition Table Row}") <> 0 Then
                ' The filter is a select expression, so single quotes in _gid are doubled to keep
                ' the quoted literal intact.
                Dim dr As System.Data.DataRow() = ix.SelectRecords("apfield", "gid='" + Replace(_gid, "'", "''") + "' and isquery='1'", "porder asc")
                ' With no query fields the stream is closed and the method returns at once, so the
                ' rest of the template is never processed.
                If dr.Length = 0 Then
                    fstemp.Close()
                    Return "noquery"
                End If
                Dim row As String = ""
                Dim content As String = ""
                Dim hidcontent As String = ""
                Dim n As Integer = 0
                For Each r As DataRow In dr
                    ' Query fields whose isdisplayqr is not "1" get no visible row and become
                    ' hidden inputs instead.
                    If r("isdisplayqr") = "1" Then
                        content = ""
                        ' A codeft value not listed leaves content empty, so an empty "<tr></tr>"
                        ' row is still emitted.
                        Select Case r("codeft").ToString
                            Case "01" 'Textbox
                                ' CodeQR "02" marks a range query: the label gets the 起迄 prefix
                                ' and two controls are rendered.
                                If r("CodeQR") = "02" Then
                                    content += "<td>起迄" + r("fname") + "</td>"
                                Else
                                    content += "<td>" + r("fname") + "</td>"
                                End If
                                content += "<td>"
                                Dim belnerenComponent As String = "iTextBox"
                                ' The fieldtype picks the text box variant: date, month and string
                                ' have their own controls, and any other type falls back to the
                                ' numeric box.
                                If r("fieldtype") = "date" Then
                                    belnerenComponent = "iTextBoxDate"
                                ElseIf r("fieldtype") = "month" Then
                                    belnerenComponent = "iTextBoxMonth"
                                ElseIf r("fieldtype") = "string" Then
                                    belnerenComponent = "iTextBox"
                                Else
                                    belnerenComponent = "iTextBoxNumeric"
                                End If

                                If r("CodeQR") = "02" Then
                                    ' The range end control takes the id "end" plus fid. For
                                    ' example, fid "sdate" yields controls "sdate" and "endsdate",
                                    ' and the page code must use the same naming.
                                    content += "<table border=0 cellspacing=0 cellpadding=0><tr><td><belneren:" + belnerenComponent + " id='" + r("fid") + "' width='100px' runat=server></belneren:" + belnerenComponent + "></td><td>"
                                    content += "~</td><td><belneren:" + belnerenComponent + " id='end" + r("fid") + "' width='100px' runat=server></belneren:" + belnerenComponent + "></td></tr></table>"
                                Else
                                    content += "<belneren:" + belnerenComponent + " id='" + r("fid") + "' name='" + r("fid") + "' style='width:100px;' runat='server'></belneren:" + belnerenComponent + ">"
                                End If
                                content += "</td>"
                            Case "02" 'checkbox
                                content += "<td>" + r("fname") + "</td>"
                                content += "<td ><belneren:iCheckBox id='" + r("fid") + "' name='" + r("fid") + "' text='" & r("fname") & "' runat='server'></belneren:iCheckBox></td>"

                            Case "03" 'dropdownlist
                                content += "<td>" + r("fname") + "</td>"
                                content += "<td ><belneren:iDropDownList id='" + r("fid") + "' name='" + r("fid") + "' DataValueField='" & r("datavalued") & "' DataTextField='" & r("datatextd") & "' runat='server'></belneren:iDropDownList></td>"

                            Case "04" 'radio
                                content += "<td>" + r("fname") + "</td>"
                                content += "<td ><belneren:iRadioButtonList id='" + r("fid") + "' name='" + r("fid") + "' DataValueField='" & r("datavalued") & "' DataTextField='" & r("datatextd") & "' RepeatDirection='Horizontal' runat='server'></belneren:iRadioButtonList></td>"

                            Case "11" 'select
                                content += "<td>" + r("fname") + "</td>"
                                content += "<td ><belneren:iSelectForm id='" + r("fid") + "' name='" + r("fid") + "' DataValueField='" & r("datavalued") & "' DataTextField='" & r("datatextd") & "' runat='server'></belneren:iSelectForm></td>"
                            Case "12"
                                content += "<td>" + r("fname") + "</td>"
                                content += "<td ><belneren:iDropdownInput id='" + r("fid") + "' name='" + r("fid") + "' DataValueField='" & r("datavalued") & "' DataTextField='" & r("datatextd") & "' runat='server'></belneren:iDropdownInput></td>"

                            Case "15" 'date
                                If r("CodeQR") = "02" Then

                                    content += "<td>起迄" + r("fname") + "</td>"
                                    content += "<td nowrap><table border=0 cellspacing=0 cellpadding=0><tr><td><belneren:iSelectDate id='" + r("fid") + "'  runat='server'></belneren:iSelectDate></td><td>~</td><td><belneren:iSelectDate id='end" + r("fid") + "'  runat='server'></belneren:iSelectDate></td></tr></table></td>"
                                Else

                                    content += "<td>" + r("fname") + "</td>"
                                    content += "<td ><belneren:iSelectDate id='" + r("fid") + "'  runat='server'></belneren:iSelectDate></td>"
                                End If
                        End Select
                        ' n counts the visible rows as they are built.
                        n = n + 1
                        row += "<tr>" + content + "</tr>" + vbCrLf
                    Else
                        hidcontent += "<oish:iHtmlInputHidden id='" + r("fid") + "' name='" + r("fid") + "' width='60px'    runat='server'></oish:iHtmlInputHidden>"
                    End If

                Next

                ' All hidden inputs are gathered into one final row spanning both columns, and
                ' this row is added even when empty.
                row += "<tr><td colspan=2>" + hidcontent + "</td></tr>"
                tmpstr = Replace(tmpstr, "{Condition Table Row}", row) + vbCrLf

            End If

            If InStr(tmpstr, "{headform}") <> 0 Then
                If _codept = "17" Or _codept = "14" Then
                    tmpstr = Replace(tmpstr, "{headform}", "formframe") + vbCrLf
                Else
                    tmpstr = Replace(tmpstr, "{headform}", "headform") + vbCrLf
                End If
            End If

            ' The template line containing this token is a pattern. It is copied once for each
            ' hyperlink field, and the plain grid columns are added after the copies.
            If InStr(tmpstr, "{HyperDataTextField}") <> 0 Then
                Dim hyper As String
                Dim hyperstr As String
                Dim tmpdr As DataRow
                Dim tmpbindfield As String
                Dim tmpItem As DataRow
                Dim cexTbName As String

                datatmp2 = ix.SelectRecords("apfield", "gid='" + Replace(_gid, "'", "''") + "' and ishplink='1'", "porder asc")
                For Each tmpdr In datatmp2
                    ' {HyperDataTextField} takes the field id and {HyperHeaderText} takes the
                    ' display name.
                    tmpbindfield = Replace(tmpstr, "{HyperDataTextField}", CStr(tmpdr("fid")))
                    tmpbindfield = Replace(tmpbindfield, "{HyperHeaderText}", CStr(tmpdr("fname"))) + vbCrLf
                    ' hyperstr starts as Nothing, and VB string concatenation treats Nothing as
                    ' empty, so the first append works.
                    hyperstr += tmpbindfield + vbCrLf
                Next

                ' The original pattern line is replaced by its copies. With no hyperlink fields,
                ' tmpstr becomes Nothing and only the plain columns follow.
                tmpstr = hyperstr

                ' The non-hyperlink fields marked for display become grid columns, in porder
                ' order.
                datatmp2 = ix.SelectRecords("apfield", "gid='" + Replace(_gid, "'", "''") + "' and ishplink<>'1' and isDisplay='1'", "porder asc")
                For Each tmpItem In datatmp2
                    ' Fields of type "idy" become an identity column with no data binding.
                    If tmpItem("fieldtype") = "idy" Then
                        'identity column
                        hyper += "<belneren:iDentityColumn HeaderText=" + CHR(34) + tmpItem("fname") + chr(34) + "></belneren:iDentityColumn>" + vbCrLf
                    Else
                        If tmpItem("ExTbName") = "" Then
                            hyper += "<asp:BoundColumn DataField=" + CHR(34) + tmpItem("fid") + CHR(34) + " HeaderText=" + CHR(34) + tmpItem("fname") + CHR(34) + "><ItemStyle Wrap=" + CHR(34) + "False" + CHR(34) + "></ItemStyle></asp:BoundColumn>" + vbCrLf
                        Else
                            cexTbName = tmpItem("ExTbName")
                            ' A field from another table binds to ExTbName, an underscore and
                            ' datatextl. For example, "dept" and "name" give DataField
                            ' "dept_name".
                            hyper += "<asp:BoundColumn DataField=" + CHR(34) + cexTbName + "_" + tmpItem("datatextl") + CHR(34) + " HeaderText=" + CHR(34) + tmpItem("fname") + CHR(34) + "><ItemStyle Wrap=" + CHR(34) + "False" + CHR(34) + "></ItemStyle></asp:BoundColumn>" + vbCrLf
                        End If
                    End If
                Next
                tmpstr = tmpstr + hyper

            End If


            stn.Append(tmpstr + vbCrLf)
        End While

        ' The reader is dropped and the underlying stream is closed here, so the template file's
        ' handle is released.
        datatmp2 = Nothing
        sr = Nothing
        fstemp.Close()

        Return stn.ToString
    End Function

    ''' <summary>
    ''' Unlike GenerateFormG, there is no field lookup and no early return; every line of the named
    ''' template is copied with only program and directory tokens filled.
    ''' </summary>
    Private Function GenerateFormRpt(ByVal Filename As String) As String
        Dim fstemp As New IO.FileStream(_ServerMapPath + "gen\" + Language + "\" + Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
        Dim sr As New IO.StreamReader(fstemp, System.Text.Encoding.[Default])
        Dim tmpstr As String
        Dim stn As New Text.StringBuilder
        Dim ox As Boolean
        While sr.Peek() > -1
            tmpstr = sr.ReadLine
            ox = False
            ' A line with {ProgID} is appended at once with both {ProgID} and {Directory}
            ' replaced. The ox flag keeps it from being appended again below.
            If InStr(tmpstr, "{ProgID}") <> 0 Then
                stn.Append(Replace(Replace(tmpstr, "{ProgID}", _pgid), "{Directory}", _pid) + vbCrLf)
                ox = True
            End If

            ' For lines already appended through the {ProgID} branch, this replacement result is
            ' discarded.
            If InStr(tmpstr, "{Directory}") <> 0 Then
                tmpstr = Replace(tmpstr, "{Directory}", _pid) + vbCrLf
            End If

            If ox = False Then
                stn.Append(tmpstr + vbCrLf)
            End If

        End While
        sr = Nothing
        fstemp.Close()
        Return stn.ToString
    End Function

End Class
