Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls

''' <summary>
''' Shared helpers that turn template strings from configuration into concrete text for a
''' data-driven web UI: URL query strings and inline style expressions filled from a repeater row,
''' SQL text filled from field values or the user profile, a read-only table echoing query inputs,
''' numeric display format strings, and client-script registration. GenerateQueryInputTable reads
''' field metadata and, for lookup-type fields, calls getControlText, which builds its SQL through
''' GetRealSql. No state is kept between calls.
''' </summary>
Public Class iFunctions
    Public Shared Function GetNextLevelLink(ByVal NextLevelLink As String, ByVal item As RepeaterItem, ByVal FieldAndValues As Collections.Specialized.NameValueCollection) As String
        GetNextLevelLink = ""
        ' Each "&"-separated pair whose value ends in a two-character tag is rewritten: @Q takes
        ' the value from FieldAndValues, @T from the row's DataItem, @S from UserProfile, and @C
        ' keeps the literal name. Only @Q and @T values are URL-encoded. For example, "id=code@T"
        ' with a row code of "A 1" yields "id=A+1&". Untagged pairs pass through, and every result
        ' ends with "RenderMode=link".
        For Each s As String In Split(NextLevelLink, "&")
            If s.IndexOf("@") > -1 And s.IndexOf("=") > -1 Then
                Dim ss() As String = Split(s, "=")
                Dim Obj As Object
                If ss(1).EndsWith("@Q") Then
                    GetNextLevelLink &= ss(0) & "=" & System.Web.HttpUtility.UrlEncode(FieldAndValues(Left(ss(1), Len(ss(1)) - 2))) & "&"
                ElseIf ss(1).EndsWith("@T") Then
                    Obj = item.DataItem(Left(ss(1), Len(ss(1)) - 2))
                    ' A DBNull column becomes an empty string instead of the text of DBNull.
                    GetNextLevelLink &= ss(0) & "=" & System.Web.HttpUtility.UrlEncode(CStr(IIf(IsDBNull(Obj), "", Obj))) & "&"
                ElseIf ss(1).EndsWith("@C") Then
                    GetNextLevelLink &= ss(0) & "=" & Left(ss(1), Len(ss(1)) - 2) & "&"
                ElseIf ss(1).EndsWith("@S") Then
                    GetNextLevelLink &= ss(0) & "=" & UserProfile.Items(Left(ss(1), Len(ss(1)) - 2)) & "&"
                Else
                    GetNextLevelLink &= s & "&"
                End If
            Else
                GetNextLevelLink &= s & "&"
            End If
        Next
        GetNextLevelLink &= "RenderMode=link"
    End Function
    Public Shared Function GetExpression(ByVal dataStyles As String, ByVal item As RepeaterItem) As String
        ' Rewriting happens only when the style contains "expression(" in any letter case;
        ' otherwise the input is returned unchanged.
        If LCase(dataStyles).IndexOf("expression(") > -1 Then
            Dim DataStylesTemp() As String = Split(dataStyles, "@@")
            GetExpression = ""
            Dim Obj As Object
            For Each s As String In DataStylesTemp
                ' Pieces between "@@" markers ending in "#r" or "#R" are replaced by that row
                ' column. For example, "color:expression(@@Status#r@@)" with Status "red" gives
                ' "color:expression(red)".
                If LCase(s).EndsWith("#r") Then
                    Obj = item.DataItem(Left(s, Len(s) - 2))
                    GetExpression &= IIf(IsDBNull(Obj), "", Obj)
                Else
                    GetExpression &= s
                End If
            Next
        Else
            GetExpression = dataStyles
        End If
    End Function
    Public Shared Function GetRealSql(ByVal SqlString As String, ByVal FieldAndValues As Collections.Specialized.NameValueCollection) As String
        GetRealSql = ""
        ' For each "@@"-delimited segment, the name is the text before the first "#". "#r" inserts
        ' a field value with single quotes doubled; "#s" inserts a profile item with no quoting;
        ' other segments are copied. For example, "id='@@Id#r@@'" with Id "O'B" gives "id='O''B'".
        For Each s As String In Split(SqlString, "@@")
            If s.ToLower.EndsWith("#r") Then
                GetRealSql &= Replace(FieldAndValues(s.Split("#")(0)), "'", "''")
            ElseIf s.ToLower.EndsWith("#s") Then
                GetRealSql &= UserProfile.Items(s.Split("#")(0))
            ElseIf s.ToLower.EndsWith("#e") Then
                Dim str As String = FieldAndValues(s.Split("#")(0))
                ' A "#e" segment behaves like "#r", except that a blank or whitespace-only value
                ' is replaced by a fixed filler string.
                If Trim(str) = "" Then str = "zzzzzzzzzzzzzzzzzzzzzzzzzzzzzzz"
                GetRealSql &= Replace(str, "'", "''")
            Else
                GetRealSql &= s
            End If
        Next
    End Function
    Public Shared Function GenerateQueryInputTable(ByVal _Gid As String, ByVal NV As Collections.Specialized.NameValueCollection) As iTable
        Dim Tb As New iTable
        Tb.Attributes("style") = "font-size:10pt;"
        Dim cCount As Integer = 0
        Dim iTC As iTableCell
        Dim iTR As New iTableRow
        Tb.Rows.Add(iTR)
        ' Only fields flagged isprint='1' for this gid are shown, in porderg order. Each row holds
        ' four cells, which are two label/value pairs.
        For Each dr As DataRow In iXmlProvider.SelectRecordsRunTime("apfieldquery", ModularService.GetPgid(_Gid), "gid='" & _Gid & "' and isprint='1'", "porderg asc")
            ' A field with isdisable="1" takes a whole row. If the current row is partly filled,
            ' it is padded with empty cells to four. For example, with cCount=2, two blanks are
            ' added, cCount reaches 4, and the check below starts a new row.
            If dr("isdisable") = "1" And cCount > 0 Then
                For i As Integer = 1 To 4 - cCount
                    iTC = New iTableCell
                    iTR.Cells.Add(iTC)
                    cCount += 1
                Next
            End If
            If cCount >= 4 Then
                iTR = New iTableRow
                Tb.Rows.Add(iTR)
                cCount = 0
            End If
            iTC = New iTableCell
            iTC.Text = Belneren.Web.Utility.iMessage.GetTitle(dr("titlekey1"), dr("fname"))
            iTC.HorizontalAlign = HorizontalAlign.Left
            cCount += 1
            iTR.Cells.Add(iTC)
            iTC = New iTableCell
            iTC.HorizontalAlign = HorizontalAlign.Left
            ' For codeft "12", "03" or "04", the stored value is looked up so that its display
            ' text is shown. All other values are shown as stored, HTML-encoded.
            Select Case dr("codeft").ToString
                Case "12", "03", "04"
                    iTC.Text = System.Web.HttpUtility.HtmlEncode(getControlText(dr("DDLconditions"), dr("EXTbName"), dr("datavalued"), dr("datatextd"), NV.Item(dr("fid")), NV))
                Case Else
                    iTC.Text = System.Web.HttpUtility.HtmlEncode(NV.Item(dr("fid")))
            End Select
            ' A full-row field has a value cell spanning 3 columns, so its label plus value fills
            ' all four.
            If dr("isdisable") = "1" Then
                cCount += 3
                iTC.ColumnSpan = 3
            Else
                cCount += 1
                iTC.ColumnSpan = 1
            End If
            iTR.Cells.Add(iTC)
        Next
        Return Tb
    End Function
    Private Shared Function getControlText(ByVal DDLConditions As String, ByVal ExTableName As String, ByVal DataValueD As String, _
                                           ByVal DataTextD As String, ByVal DefaultValue As String, ByVal FieldsValue As Collections.Specialized.NameValueCollection) As String
        Dim s As String = ""
        ' Any trailing " order by" clause is cut off, keeping the leading space, so that a filter
        ' can be appended. The check for " where " uses this text from before substitution.
        If LCase(DDLConditions).IndexOf(" order by ") > -1 Then DDLConditions = Left(DDLConditions, LCase(DDLConditions).LastIndexOf(" order by ") + 1)
        Dim Sql As String = GetRealSql(DDLConditions, FieldsValue)
        If LCase(DDLConditions).IndexOf(" where ") > -1 Then
            Sql &= " and " & ExTableName & "." & DataValueD & "='" & Replace(DefaultValue, "'", "''") & "'"
        Else
            Sql &= " where " & ExTableName & "." & DataValueD & "='" & Replace(DefaultValue, "'", "''") & "'"
        End If
        Dim bp As BaseDataProvider = DbSelector.GetDbClass
        Dim dt As DataTable = bp.GetDataTable(Sql)
        ' The result is the text column of the first matching row. When there is no match or the
        ' text is empty, the raw value is returned.
        If dt.Rows.Count > 0 Then
            s = dt.Rows(0).Item(DataTextD).ToString()
        End If
        dt.Dispose()
        bp.Disconnect()
        If s = "" Then s = DefaultValue
        Return s
    End Function
    Public Shared Function GetDataGridFormatString(ByVal Precision As String, ByVal Separator As String) As String
        If Not IsNumeric(Precision) Then Precision = "0"
        ' The number of decimal zeros comes from a 27-zero string, so precision is capped at 27.
        ' For example, Precision "2" and Separator "1" give "{0:#,##0.00}". A non-numeric
        ' precision means no decimals.
        GetDataGridFormatString = Strings.Right("000000000000000000000000000", CType(Precision, Integer))
        If Separator = "1" Then
            If Precision = "0" Then
                GetDataGridFormatString = "{0:#,##0}"
            Else
                GetDataGridFormatString = "{0:#,##0." & GetDataGridFormatString & "}"
            End If
        Else
            If Precision = "0" Then
                GetDataGridFormatString = "{0:###0}"
            Else
                GetDataGridFormatString = "{0:###0." & GetDataGridFormatString & "}"
            End If
        End If
    End Function
    Public Shared Sub subScriptExpress(ByVal OwnerPage As Page, ByVal ScriptKey As String, ByVal ScriptString As String, _
                                        Optional ByVal addScriptTags As Boolean = False, Optional ByVal _ScriptMode As ScriptMode = ScriptMode.StartUpScript, _
                                        Optional ByVal ScriptObject As Control = Nothing)
        ' Without a control, the script is registered on the page's ClientScript, keyed by the
        ' page type. With a control, ScriptManager is used so that the script is also emitted
        ' during partial-page updates. A repeated type and key pair is emitted only once.
        If ScriptObject Is Nothing Then
            Dim cs As ClientScriptManager = OwnerPage.ClientScript
            If _ScriptMode = ScriptMode.StartUpScript Then
                cs.RegisterStartupScript(OwnerPage.GetType, ScriptKey, ScriptString, addScriptTags)
            Else
                cs.RegisterClientScriptBlock(OwnerPage.GetType, ScriptKey, ScriptString, addScriptTags)
            End If
        Else
            If _ScriptMode = ScriptMode.StartUpScript Then
                ScriptManager.RegisterStartupScript(ScriptObject, GetType(String), ScriptKey, ScriptString, addScriptTags)
            Else
                ScriptManager.RegisterClientScriptBlock(ScriptObject, GetType(String), ScriptKey, ScriptString, addScriptTags)
            End If
        End If
    End Sub
End Class
