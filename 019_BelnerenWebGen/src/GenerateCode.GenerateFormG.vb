' Generates page source by reading template files from a per-language "gen" folder under the
' server path and replacing brace placeholders with values from the class's shared fields (_gid,
' _pgid, _pid, _codept). GenerateFormG also reads field metadata rows from the "apfield" records
' through iXmlProvider to build query-condition table rows, hyperlink lines and grid columns.
' GenerateFormRpt and GenerateFormBatch only substitute the program ID and directory. Each
' function reads its template line by line, appends every line plus CRLF to a StringBuilder,
' closes the file and returns the text.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Text
Imports System.IO
Imports Belneren.Web.DataAccess
Imports System.Web.HttpContext


Partial Public Class GenerateCode

#Region "Generate formG.inc"
    ''' <summary>
    ''' Genrate form head inc
    ''' </summary>
    ''' <returns>output　string</returns>
    Private Function GenerateFormG() As String
        Dim HFilename As String = "generate_G.aspx.txt"
        Dim FileStream As New FileStream(_ServerMapPath & "gen\" & Language & "\" & HFilename, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim strLine As String
        Dim endline As String
        Dim boundline As String
        Dim dar As DataRow()

        ' Encoding.Default reads the template in the system's ANSI code page, so templates must be
        ' saved in that encoding.
        Dim StreamReader As New StreamReader(FileStream, System.Text.Encoding.Default)
        Dim sb As New StringBuilder
        Dim xml As New iXmlProvider

        ' Peek returns -1 only at end of stream, so the loop processes every template line,
        ' including the last.
        While StreamReader.Peek > -1

            strLine = StreamReader.ReadLine
            If InStr(strLine, "{DataSchema}") Then
                strLine = Replace(strLine, "{DataSchema}", _gid) & vbCrLf
            End If
            If InStr(strLine, "{ProgID}") Then
                strLine = Replace(strLine, "{ProgID}", _pgid) & vbCrLf
            End If

            ' Program types 14, 11, 17 and 19 render the button hidden ("False"); every other
            ' _codept, including empty, gets "True".
            If InStr(strLine, "{btn_isDisplay}") Then
                Select Case _codept
                    Case "14", "11", "17", "19"
                        strLine = Replace(strLine, "{btn_isDisplay}", "False") & vbCrLf
                    Case Else
                        strLine = Replace(strLine, "{btn_isDisplay}", "True") & vbCrLf
                End Select
            End If

            If InStr(strLine, "{Directory}") Then
                strLine = Replace(strLine, "{Directory}", _pid) & vbCrLf
            End If

            If InStr(strLine, "{Condition Table Row}") Then
                ' Single quotes in _gid are doubled so the value stays one literal in the filter
                ' expression. Only fields flagged as query fields are taken, ordered by porder.
                dar = iXmlProvider.SelectRecords("apfield", "gid='" & Replace(_gid, "'", "''") & "' and isquery='1'", "porder asc")
                ' With no query fields the function returns the "noquery" marker instead of page
                ' text, closing the file first.
                If dar.Length = 0 Then
                    FileStream.Close()
                    Return "noquery"
                End If
                Dim ctr, headctr, footctr As String
                Dim orow As DataRow
                Dim cod As Integer
                ctr = ""
                headctr = ""
                footctr = ""
                cod = 0
                ' Fields flagged isdisplayqr='1' each become a visible table row; all others
                ' become hidden inputs collected in footctr.
                For Each orow In dar
                    If orow.Item("isdisplayqr") = "1" Then
                        headctr = ""
                        ' codeft picks the input control: 01 text box, 02 check box, 03 drop-down
                        ' list, 04 radio list, 11 select form, 12 drop-down input, 15 date
                        ' selector. Any other code leaves headctr empty, producing an empty
                        ' "<tr></tr>".
                        Select Case orow.Item("codeft").ToString
                            Case "01"
                                If orow.Item("CodeQR") = "02" Then
                                    headctr = headctr + "<td>起迄" + orow("fname") + "</td>"
                                Else
                                    headctr = headctr + "<td>" + orow("fname") + "</td>"
                                End If
                                headctr = headctr + "<td>"
                                Dim oinput As String
                                oinput = "iTextBox"
                                ' "date", "month" and "string" map to their own text boxes; any
                                ' other fieldtype, including an unknown one, gets the numeric box.
                                If orow.Item("fieldtype") = "date" Then
                                    oinput = "iTextBoxDate"
                                ElseIf orow.Item("fieldtype") = "month" Then
                                    oinput = "iTextBoxMonth"
                                ElseIf orow.Item("fieldtype") = "string" Then
                                    oinput = "iTextBox"
                                Else
                                    oinput = "iTextBoxNumeric"
                                End If
                                If orow.Item("CodeQR") = "02" Then

                                    ' The range's second input reuses the field id with an "end"
                                    ' prefix; for fid "amt" the ids are "amt" and "endamt".
                                    headctr = headctr + "<" + "belneren:" + oinput + " id='" + orow.Item("fid") + "' width='100px' runat=server></belneren:" + oinput + ">"
                                    headctr = headctr + "~<" + "belneren:" + oinput + " id='end" + orow.Item("fid") + "' width='100px' runat=server></belneren:" + oinput + ">"
                                Else
                                    headctr = headctr + "<" + "belneren:" + oinput + " id='" + orow.Item("fid") + "' name='" + orow.Item("fid") + "' style='width:100px;' runat='server'></belneren:" + oinput + ">"
                                End If
                                headctr = headctr + "</td>"
                            Case "02"
                                headctr = headctr + "<td>" + orow("fname") + "</td>"
                                headctr = headctr + "<td >" + "<" + "belneren:iCheckBox id='" + orow.Item("fid") + "' name='" + orow.Item("fid") + "' text='" + orow.Item("fname") + "' runat='server'></belneren:iCheckBox></td>"
                            Case "03"
                                headctr = headctr + "<td>" + orow("fname") + "</td>"
                                headctr = headctr + "<td >" + "<" + "belneren:iDropDownList id='" + orow.Item("fid") + "' name='" + orow.Item("fid") + "' DataValueField='" + orow.Item("datavalued") + "' DataTextField='" + orow.Item("datatextd") + "' runat='server'></belneren:iDropDownList></td>"

                            Case "04"
                                headctr = headctr + "<td>" + orow("fname") + "</td>"
                                headctr = headctr + "<td >" + "<" + "belneren:iRadioButtonList id='" + orow.Item("fid") + "' name='" + orow.Item("fid") + "' DataValueField='" + orow.Item("datavalued") + "' DataTextField='" + orow.Item("datatextd") + "' RepeatDirection='Horizontal' runat='server'></belneren:iRadioButtonList></td>"
                            Case "11"
                                headctr = headctr + "<td>" + orow("fname") + "</td>"
                                headctr = headctr + "<td >" + "<" + "belneren:iSelectForm id='" + orow.Item("fid") + "' name='" + orow.Item("fid") + "' DataValueField='" + orow.Item("datavalued") + "' DataTextField='" + orow.Item("datatextd") + "' runat='server'></belneren:iSelectForm></td>"
                            Case "12"
                                headctr = headctr + "<td>" + orow("fname") + "</td>"
                                headctr = headctr + "<td >" + "<" + "belneren:iDropdownInput id='" + orow.Item("fid") + "' name='" + orow.Item("fid") + "' DataValueField='" + orow.Item("datavalued") + "' DataTextField='" + orow.Item("datatextd") + "' runat='server'></belneren:iDropdownInput></td>"
                            Case "15"
                                headctr = headctr + "<td>" + orow("fname") + "</td>"
                                headctr = headctr + "<td >" + "<" + "belneren:iSelectDate id='" + orow.Item("fid") + "'  runat='server'></belneren:iSelectDate></td>"

                        End Select

                        cod = cod + 1
                        ctr = ctr + "<tr>" + headctr + "</tr>"

                    Else
                        footctr = footctr + "<oish:iHtmlInputHidden id='" + orow.Item("fid") + "' name='" + orow.Item("fid") + "' width='60px'    runat='server'></oish:iHtmlInputHidden>"
                    End If
                Next

                ' The hidden inputs share one final row spanning both columns; this row is added
                ' even when there are no hidden fields.
                ctr = ctr + "<tr><td colspan=2>" + footctr + "</td></tr>"
                ' The whole set of generated rows replaces the placeholder on the single template
                ' line that holds it.
                strLine = Replace(strLine, "{Condition Table Row}", ctr) & vbCrLf
            End If


            If InStr(strLine, "{headform}") Then
                ' Program types 17 and 14 use "formframe" as the form name; all others use
                ' "headform".
                If _codept = "17" Or _codept = "14" Then
                    strLine = Replace(strLine, "{headform}", "formframe") & vbCrLf
                Else
                    strLine = Replace(strLine, "{headform}", "headform") & vbCrLf
                End If
            End If

            If InStr(strLine, "{HyperDataTextField}") Then
                ' For each hyperlink field the template line is copied with its fid and fname
                ' filled in, and the copies are accumulated in endline. With no such fields
                ' endline stays Nothing, and the line is emitted as just a line break.
                dar = iXmlProvider.SelectRecords("apfield", "gid='" & Replace(_gid, "'", "''") & "' and ishplink='1'", "porder asc")
                Dim orow As DataRow
                For Each orow In dar
                    Dim sline As String
                    sline = Replace(strLine, "{HyperDataTextField}", orow.Item("fid"))
                    sline = Replace(sline, "{HyperHeaderText}", orow.Item("fname")) & vbCrLf
                    endline = endline + sline + vbCrLf
                Next
                strLine = endline
                Dim datarowf As DataRow
                Dim strl As String

                ' Displayed fields that are not hyperlinks become grid columns appended after the
                ' hyperlink lines, in porder order.
                dar = iXmlProvider.SelectRecords("apfield", "gid='" & Replace(_gid, "'", "''") & "' and ishplink<>'1' and isDisplay='1'", "porder asc")
                For Each datarowf In dar
                    ' Fields of type "idy" become identity columns that carry only a header.
                    If datarowf.Item("fieldtype") = "idy" Then
                        boundline = boundline + "<belneren:iDentityColumn HeaderText=""" + datarowf.Item("fname") + """></belneren:iDentityColumn>" & vbCrLf
                    Else
                        ' Without an external table the column binds to fid. Otherwise it binds to
                        ' ExTbName & "_" & datatextl, so ExTbName "dept" with datatextl "name"
                        ' binds "dept_name".
                        If datarowf.Item("ExTbName") = "" Then
                            boundline = boundline + "<asp:BoundColumn DataField=""" + datarowf("fid") + """ HeaderText=""" + datarowf.Item("fname") + """" + ">" + "<ItemStyle Wrap=""" + "False" + """" + "></ItemStyle></asp:BoundColumn>" & vbCrLf
                        Else
                            strl = datarowf("ExTbName")
                            boundline = boundline + "<asp:BoundColumn DataField=""" + strl + "_" + datarowf("datatextl") + """ HeaderText=""" + datarowf.Item("fname") + """" + ">" + "<ItemStyle Wrap=""" + "False" + """" + "></ItemStyle></asp:BoundColumn>" & vbCrLf
                        End If
                    End If
                Next
                strLine = strLine + boundline
            End If

            ' Every line, substituted or not, is written with a trailing CRLF.
            sb.Append(strLine & vbCrLf)
        End While
        dar = Nothing
        StreamReader = Nothing
        FileStream.Close()
        Return sb.ToString
    End Function
#End Region

#Region "Generate formRpt.aspx"
    ''' <summary>
    ''' Uses the same template-reading pattern with a caller-supplied file name, substituting only
    ''' {Directory} and {ProgID}.
    ''' </summary>
    Private Function GenerateFormRpt(ByVal Filename As String) As String
        Dim FileStream As New FileStream(_ServerMapPath & "gen\" & Language & "\" & Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim StreamReader As New StreamReader(FileStream, System.Text.Encoding.Default)
        Dim sb As New StringBuilder
        Dim strLine As String
        Dim Appended As Boolean

        While StreamReader.Peek > -1
            strLine = StreamReader.ReadLine
            Appended = False

            ' {Directory} is replaced first, so a line holding both placeholders reaches the
            ' {ProgID} check with the directory already filled in.
            If InStr(strLine, "{Directory}") Then
                strLine = Replace(strLine, "{Directory}", _pid) & vbCrLf
            End If

            If InStr(strLine, "{ProgID}") Then
                sb.Append(Replace(strLine, "{ProgID}", _pgid) & vbCrLf)
                Appended = True
            End If

            If Appended = False Then
                sb.Append(strLine & vbCrLf)
            End If
        End While
        StreamReader = Nothing
        FileStream.Close()
        Return sb.ToString
    End Function

#End Region

#Region "Generate formBatch.aspx"
    ''' <summary>
    ''' Uses the same template-reading pattern as GenerateFormRpt, but replaces {ProgID} before
    ''' {Directory}. Both placeholders may appear on the same line.
    ''' </summary>
    Private Function GenerateFormBatch(ByVal Filename As String) As String
        Dim FileStream As New FileStream(_ServerMapPath & "gen\" & Language & "\" & Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim StreamReader As New StreamReader(FileStream, System.Text.Encoding.Default)
        Dim sb As New StringBuilder
        Dim strLine As String
        Dim Appended As Boolean

        While StreamReader.Peek > -1
            strLine = StreamReader.ReadLine
            Appended = False
            If strLine.IndexOf("{ProgID}") > -1 Then
                strLine = Replace(strLine, "{ProgID}", _pgid) & vbCrLf
            End If
            If strLine.IndexOf("{Directory}") > -1 Then
                strLine = Replace(strLine, "{Directory}", _pid) & vbCrLf
            End If
            ' Each line is appended once. Substituted lines already end in CRLF, so they are
            ' followed by a blank line.
            sb.Append(strLine & vbCrLf)
        End While
        StreamReader = Nothing
        FileStream.Close()
        Return sb.ToString

    End Function
#End Region

End Class
