Imports System.xml
Imports System.Text
Partial Public Class GenerateCodeCSharp
    ''' <summary>
    ''' Looks up the field row for page _gid in apfieldquery when QueryOrField is "q", and in
    ''' apfield for any other value. It returns the fid stored in the first matching row, or the
    ''' argument unchanged when no row matches, so the caller always gets a name to use as a control
    ''' id.
    ''' </summary>
    Private Function GetControlID(ByVal fid As String, ByVal QueryOrField As String) As String
        Dim dra() As DataRow
        If QueryOrField = "q" Then
            dra = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfieldquery", "gid='" + _gid + "' and fid='" + fid + "'")
        Else
            dra = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" + _gid + "' and fid='" + fid + "'")
        End If

        If dra.Length > 0 Then
            Return dra(0)("fid")
        Else
            dra = Nothing
            Return fid
        End If
    End Function
    Private Function GetRealSql(ByVal Sqlstr As String) As String
        Dim RealSql As String = ""
        Dim k As Integer
        Dim Sql_Ctr() As String
        Dim Ctr As String
        Dim Ictr As String
        Sql_Ctr = Split(Sqlstr, "@@")
        For k = LBound(Sql_Ctr) To UBound(Sql_Ctr)
            Ctr = Sql_Ctr(k)

            ' Tags are matched in lower case, and #r and #e produce identical output. The control
            ' name is the text before the first "#".
            If LCase(Ctr).EndsWith("#r") Then
                RealSql = RealSql + Chr(34) + "+" + GetControlID(Split(Ctr, "#")(0), "q") + ".iValue+" + Chr(34)
            ElseIf LCase(Ctr).EndsWith("#e") Then
                RealSql = RealSql + Chr(34) + "+" + GetControlID(Split(Ctr, "#")(0), "q") + ".iValue+" + Chr(34)
            ElseIf LCase(Ctr).EndsWith("#s") Then
                Ictr = Split(Ctr, "#")(0)
                ' Only userid and compid, compared in lower case, map to Business properties. Any
                ' other name is read from UserProfile under the name as written.
                If LCase(Ictr) = "userid" Then
                    RealSql = RealSql + Chr(34) + "+Business.Userid+" + Chr(34)
                ElseIf LCase(Ictr) = "compid" Then
                    RealSql = RealSql + Chr(34) + "+Business.Compid+" + Chr(34)
                Else
                    RealSql = RealSql + Chr(34) + "+UserProfile.get_Items(""" + Ictr + """).ToString()+" + Chr(34)
                End If
            Else
                RealSql = RealSql + Ctr
            End If
        Next

        Return RealSql
    End Function
    ''' <summary>
    ''' Builds the C# initialisation statements for one field control from its field row. Data
    ''' binding chosen by codeft is emitted only for displayed fields. A default-value block chosen
    ''' by CodeDF follows, whether or not the field is displayed. It returns an empty string when
    ''' neither applies.
    ''' </summary>
    Private Function ControlInitQuery(ByVal dr As DataRow) As String
        Dim myStr As New StringBuilder
        Dim myStr2 As String

        Dim fid As String = dr("fid") + ""
        Dim definedf As String = dr("DefineDF")
        Dim Extb As String = dr("ExTbName")
        Dim dtextd As String = dr("DataTextD")
        Dim dvalued As String = dr("DataValueD")
        Dim codedf As String = Trim(dr("CodeDF"))
        Dim isblank As String = dr("IsBlankD")
        Dim fieldType As String = dr("Fieldtype")
        Dim querycondition As String = dr("DDLConditions")
        Dim isdisplay As String = dr("isdisplay")
        Dim datatype As String
        Dim blank As String
        If isdisplay = "1" Then
            Select Case dr("codeft").ToString

                ' Dropdown and listbox codes bind to a query held in a generated local named fid
                ' plus "_DDLSqlStr". An "xml::" prefix, matched in any case, means the rest of the
                ' condition is a filter on the XML table named by ExTbName. Otherwise the
                ' condition passes through TrueSqlString and is bound as SQL.
                Case "03", "09"


                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    myStr.Append("String " & fid & "_DDLSqlStr;" & vbCrLf)
                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    If Left(querycondition, 5).ToLower = "xml::" Then
                        myStr.Append(fid & "_DDLSqlStr =""" & querycondition.Substring(5) & """;" & vbCrLf)
                    Else
                        myStr.Append(fid & "_DDLSqlStr =""" & TrueSqlString(querycondition) & """;" & vbCrLf)
                    End If

                    If isblank = "1" Then
                        ' The trailing space in "true " is harmless inside the emitted argument
                        ' list.
                        blank = "true "
                    Else
                        blank = "false"
                    End If
                    ' Any fieldtype other than string or date, including an empty one, is bound as
                    ' numeric.
                    If fieldType = "string" Then
                        datatype = "iItemType.ItemIsString"

                    ElseIf fieldType = "date" Then
                        datatype = "iItemType.ItemIsDate"
                    Else
                        datatype = "iItemType.ItemIsNumeric"
                    End If
                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    If Left(querycondition, 5).ToLower = "xml::" Then
                        myStr.Append(fid & ".DataBind(DataAccess.iXmlProvider.GetDataView(""" & Extb & """, " & fid & "_DDLSqlStr)," & blank & ");" & vbCrLf & vbCrLf)
                    Else
                        myStr.Append(fid & ".DataBind(" & fid & "_DDLSqlStr, " & blank & "," & datatype & ",""0""); " & vbCrLf & vbCrLf)
                    End If

                ' Radio lists follow the same "xml::" rule, but their DataBind call takes no blank
                ' flag and no item type.
                Case "04"
                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    myStr.Append("String " & fid & "_RBLSqlStr;" & vbCrLf)
                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    If Left(querycondition, 5).ToLower = "xml::" Then
                        myStr.Append(fid & "_RBLSqlStr =""" & querycondition.Substring(5) & """;" & vbCrLf)

                    Else
                        myStr.Append(fid & "_RBLSqlStr = """ & TrueSqlString(querycondition) & """;" & vbCrLf)
                    End If
                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    If Left(querycondition, 5).ToLower = "xml::" Then
                        myStr.Append(fid & ".DataBind(DataAccess.iXmlProvider.GetDataView(""" & Extb & """, " & fid & "_RBLSqlStr));" & vbCrLf & vbCrLf)
                    Else
                        myStr.Append(fid & ".DataBind(" & fid & "_RBLSqlStr);" & vbCrLf & vbCrLf)
                    End If

                ' Code 12 builds no query. It points the control at this page's gid and fid and at
                ' the apfieldquery table.
                Case "12"
                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    myStr.Append(fid & ".DataSchema=" & """" + dr("gid") + """" & ";")
                    myStr.Append(vbCrLf)
                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    myStr.Append(fid & ".FieldID=" & """" + dr("fid") + """" & ";")
                    myStr.Append(vbCrLf)
                    myStr.Append(vbTab & vbTab & vbTab & vbTab)
                    myStr.Append(fid & ".Parameters=""" & "&apfieldtablename=apfieldquery" & """;")
                    myStr.Append(vbCrLf)
            End Select
        End If

        ' myStr2 stays empty for any CodeDF that is not handled, including "02".
        myStr2 = ""
        Select Case codedf
            Case "01" 'Session
                ' With an empty DefineDF, the field's own fid names the session value. Otherwise
                ' DefineDF names it. The userid/compid mapping matches GetRealSql.
                If definedf = "" Then
                    If LCase(dr("fid")) = "userid" Then
                        myStr2 = fid & ".iValue = Business.Userid;" & vbCrLf
                    ElseIf LCase(dr("fid")) = "compid" Then
                        myStr2 = fid & ".iValue = Business.Compid;" & vbCrLf
                    Else
                        myStr2 = fid & ".iValue = UserProfile.get_Items(""" & dr("fid") & """).ToString();" & vbCrLf
                    End If
                Else
                    If LCase(definedf) = "userid" Then
                        myStr2 = fid & ".iValue = Business.Userid;" & vbCrLf
                    ElseIf LCase(definedf) = "compid" Then
                        myStr2 = fid & ".iValue = Business.Compid;" & vbCrLf
                    Else
                        myStr2 = fid & ".iValue = UserProfile.get_Items(""" & definedf & """).ToString();" & vbCrLf
                    End If
                End If
            Case "02"
            Case "03"
                myStr2 = fid & ".iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);" & vbCrLf
            Case "04"
                myStr2 = fid & ".iValue = iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region);" & vbCrLf
            Case "05"
                myStr2 = fid & ".iValue = iDateFunctions.thisYear(iDateFunctions.RegionTime.CN_Region);" & vbCrLf
            Case "dc"
                ' DefineDF goes between quotes as it is, so any quote or backslash in it must
                ' already be valid C#.
                myStr2 = fid & ".iValue = """ & definedf & """;" & vbCrLf
            ' The emitted code runs DefineDF as a scalar query. It assigns iValue only when the
            ' result is neither null nor DBNull, so the control otherwise keeps its value, and the
            ' provider is disposed afterwards.
            Case "ds"
                myStr2 = "String " & fid & "_DefineSQL;" & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & "BaseDataProvider " & fid & "_DB = DbSelector.GetDbClass();" & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & fid & "_DefineSQL = """ & TrueSqlString(definedf) & """;" & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & "object " & fid & "_Value =" & fid & "_DB.ExecuteScalar(" & fid & "_DefineSQL);" & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & "if( " & fid & "_Value!=null && !(" & fid & "_Value is DBNull)){" & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & fid & ".iValue = " & fid & "_Value.ToString();" & vbCrLf
                myStr2 = myStr2 & " " & vbTab & vbTab & vbTab & "} " & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & fid & "_Value=null;" & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & fid & "_DB.Dispose();" & vbCrLf
            ' DefineDF is read as "hid,datefield". For example, "H01,bdate" sets Hid to "H01", and
            ' inDate to bdate.iValue when apfield has a bdate row for this page.
            Case "dh"
                myStr2 = " iAutoID " & fid & "_Autoid = new iAutoID();" & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & fid & "_Autoid.Hid=""" & Split(definedf, ",")(0) & """;" & vbCrLf
                myStr2 = myStr2 & vbTab & vbTab & vbTab & vbTab & fid & "_Autoid.Pgid=btn.ProgramID;" & vbCrLf
                Try
                    ' With no comma in DefineDF, the index (1) throws. The catch then falls back
                    ' to today's date for inDate. When the lookup simply finds no row, no inDate
                    ' line is written at all.
                    Dim dra() As DataRow = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" + _gid + "' and fid='" + Split(definedf, ",")(1) + "'")
                    If dra.Length > 0 Then
                        myStr2 &= vbTab & vbTab & vbTab & vbTab + fid + "_Autoid.inDate=" + dra(0)("fid") + ".iValue;" + vbCrLf
                    End If
                    dra = Nothing
                Catch ex As Exception
                    myStr2 &= vbTab & vbTab & vbTab & vbTab + fid + "_Autoid.inDate=iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);" & vbCrLf
                End Try

                myStr2 &= vbTab & vbTab & vbTab & vbTab + fid + ".iValue = iAutoID.GetAutoID(" + fid + "_Autoid).AutoID;" & vbCrLf

                ' The same statements, plus the UpddateHid call, are stored in PostbackAutoID.
                ' Each "dh" field replaces the earlier contents instead of appending.
                PostbackAutoID = myStr2
                PostbackAutoID &= vbTab & vbTab & vbTab & vbTab + "iAutoID.UpddateHid(" & fid & "_Autoid);" & vbCrLf
        End Select

        ' A blank line separates the default block from the next field's output.
        If myStr2 <> "" Then
            myStr.Append(myStr2 & vbCrLf)
        End If

        Return myStr.ToString
    End Function

End Class
