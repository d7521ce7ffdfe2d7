Imports System.Data.SqlClient
Imports Belneren.Web.Business
Imports Belneren.Web.DataAccess
Imports Belneren.Web.UI.WebControls

Partial Public Class GenerateCodeCSharp

    ''' <summary>
    ''' Produces tab-indented C# statements that initialise one field's control. Binding code is
    ''' emitted for list controls when the field is displayed, followed by default-value code chosen
    ''' by its value code. Returns an empty string when neither applies. The "dh" case also sets
    ''' PostbackAutoID, which GenerateFormVB puts in place of '{Create final Autoid}.
    ''' </summary>
    Private Function ControlInit(ByVal dr As DataRow) As String
        Dim sDDLSql As String = ""
        Dim sValueCode As String
        Dim strCode As New Text.StringBuilder
        Dim defineField As String
        Dim exTbName As String
        Dim dataText As String
        Dim dataValue As String
        Dim isBlank As String
        Dim fieldtype As String
        Dim fieldid As String 'form fieldid+"_"+"控件編碼(gridview_edit也在這)",field 值 
        Dim ConOption As String
        ' And binds tighter than Or, so this reads as (19 with a "g" form) or (17 with a "bg"
        ' form). In either case, fieldid gets the "_GridViewEdit" suffix.
        If _codept = "19" And ModularService.GetFormType(dr("gid")) = "g" Or _codept = "17" And ModularService.GetFormType(dr("gid")) = "bg" Then 'gridview_edit 拉入gridview
            fieldid = dr("fid") + "_" + "GridViewEdit"
        Else
            fieldid = dr("fid") + ""
        End If

        ' Under _codept "19", the grid-edit columns (names ending in g) are read; otherwise the
        ' plain columns are. The value code is trimmed so that padded codes still match below.
        If _codept = "19" Then
            ConOption = dr("isdisplay")
            defineField = dr("DefineDFg")
            exTbName = dr("ExTbNameg")
            dataText = dr("DataTextDg")
            dataValue = dr("DataValueDg")
            sValueCode = Trim(dr("CodeDFg"))
            isBlank = dr("IsBlankDg")
            fieldtype = dr("Fieldtype")
            sDDLSql = dr("DDLConditionsg")
        Else
            ConOption = dr("isdisplay")
            defineField = dr("DefineDF")
            exTbName = dr("ExTbName")
            dataText = dr("DataTextD")
            dataValue = dr("DataValueD")
            sValueCode = Trim(dr("CodeDF"))
            isBlank = dr("IsBlankD")
            fieldtype = dr("Fieldtype")
            sDDLSql = dr("DDLConditions")
        End If

        ' Binding code depends on isdisplay being "1". The value assignment further down runs
        ' either way.
        If ConOption = "1" Then
            Select Case dr("codeft").ToString
                Case "01" '文本框
                Case "03", "09" '下拉列表框和Y_N選項
                    'DDL控件的値綁定及DDL的SQL語句
                    strCode.Append( _
                        "				//定義控件的SQL語句" & vbCrLf)
                    strCode.Append( _
                        "				" & "String " & fieldid & "_DDLSqlStr;" & vbCrLf)
                    ' A condition starting with "xml::" in any case is stored with the prefix
                    ' stripped and later bound through iXmlProvider.GetDataView on exTbName; for
                    ' example, "xml::type='a'" gives _DDLSqlStr ="type='a'";. Any other condition
                    ' goes through TrueSqlString and is bound as SQL.
                    strCode.Append( _
                        "				" & If(Left(sDDLSql, 5).ToLower = "xml::", _
                        fieldid & "_DDLSqlStr =""" & sDDLSql.Substring(5) & """;" & vbCrLf, _
                        fieldid & "_DDLSqlStr =""" & TrueSqlString(sDDLSql) & """;" & vbCrLf))
                    Dim strBlank As String
                    If isBlank = "1" Then strBlank = "true " Else strBlank = "false"
                    Dim itemType As String

                    ' Field type "string" and "date" map to their own item types, and every other
                    ' type is treated as numeric.
                    If fieldtype = "string" Then
                        itemType = "iItemType.ItemIsString"
                    ElseIf fieldtype = "date" Then
                        itemType = "iItemType.ItemIsDate"
                    Else
                        itemType = "iItemType.ItemIsNumeric"
                    End If
                    strCode.Append( _
                       "				" & "//產生" & fieldid & "控件" & vbCrLf)
                    ' The SQL branch passes the blank flag, the item type and an empty string to
                    ' DataBind, while the xml branch passes only the data view and the blank flag.
                    strCode.Append( _
                    "				" & If(Left(sDDLSql, 5).ToLower = "xml::", _
                    fieldid & ".DataBind(DataAccess.iXmlProvider.GetDataView(""" & exTbName & """, " & fieldid & "_DDLSqlStr)," & _
                    strBlank & _
                    ");" & vbCrLf & vbCrLf, _
                    fieldid & ".DataBind(" & fieldid & "_DDLSqlStr, " & strBlank & "," & itemType & ",""""); " & vbCrLf & vbCrLf))
                Case "04" 'radiobutton  
                    '建立查詢DataView或RBL控件的値綁定及RBL的SQL語句
                    strCode.Append( _
                        "				//定義控件的SQL語句" & vbCrLf)
                    strCode.Append( _
                        "				" & "String " & fieldid & "_RBLSqlStr;" & vbCrLf)
                    strCode.Append( _
                        "				" & If(Left(sDDLSql, 5).ToLower = "xml::", _
                        fieldid & "_RBLSqlStr =""" & sDDLSql.Substring(5) & """" & ";" & vbCrLf, _
                        fieldid & "_RBLSqlStr = """ & TrueSqlString(sDDLSql) & """" & ";" & vbCrLf))
                    strCode.Append( _
                        "				" & "//產生" & fieldid & "控件" & vbCrLf)
                    strCode.Append( _
                        "				" & If(Left(sDDLSql, 5).ToLower = "xml::", _
                        fieldid & ".DataBind(DataAccess.iXmlProvider.GetDataView(""" & exTbName & """, " & fieldid & "_RBLSqlStr);" & vbCrLf & vbCrLf, _
                        fieldid & ".DataBind(" & fieldid & "_RBLSqlStr,"""");" & vbCrLf & vbCrLf))

                ' Code "12" controls get the form's gid as DataSchema and the raw fid, without any
                ' suffix, as FieldID.
                Case "12" 'switch  
                    strCode.Append("				" & fieldid + _
                        ".DataSchema=" + """" + dr("gid") + Chr(34) + "" + ";" + vbCrLf)
                    strCode.Append("				" & fieldid + _
                       ".FieldID=" + """" + dr("fid") + Chr(34) + "" + ";" + vbCrLf)

            End Select
        End If
        Dim strAuto As String = ""
        ' giveValuecode
        Select Case sValueCode
            Case "01" '來自SYS.LOGON_CONFIG object de property
                ' Code "01" reads from the logon context. "compid" and "userid" (compared in lower
                ' case) map to Business properties, and any other name is looked up in
                ' UserProfile. A non-empty defineField replaces fid as the name.
                If defineField = "" Then
                    If LCase(dr("fid")) = "compid" Then
                        strAuto = fieldid & ".iValue = Business.Compid;" & vbCrLf

                    ElseIf LCase(dr("fid")) = "userid" Then
                        strAuto = fieldid & ".iValue = Business.Userid;" & vbCrLf

                    Else
                        strAuto = fieldid + ".iValue = UserProfile.get_Items(" + """" + dr("fid") + Chr(34) + ").ToString();" + vbCrLf
                    End If
                Else
                    If LCase(defineField) = "compid" Then
                        strAuto = fieldid & ".iValue = Business.Compid;" & vbCrLf

                    ElseIf LCase(defineField) = "userid" Then
                        strAuto = fieldid & ".iValue = Business.Userid;" & vbCrLf
                    Else
                        strAuto = fieldid & ".iValue = UserProfile.get_Items(""" & defineField & """).ToString();" & vbCrLf
                    End If
                End If
                Exit Select
            Case "02"
            Case "03" '當前時間
                strAuto = fieldid & ".iValue = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);" & vbCrLf
            Case "04" '當前月份
                strAuto = fieldid & ".iValue = iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region);" & vbCrLf
            Case "05" '當前年份
                strAuto = fieldid & ".iValue = iDateFunctions.thisYear(iDateFunctions.RegionTime.CN_Region);" & vbCrLf
            ' Code "dc" emits defineField as a literal string value.
            Case "dc" '固定値  直接帶入的値
                strAuto = fieldid + ".iValue = """ & defineField & """;" & vbCrLf
            ' Code "ds" emits code that runs defineField, after TrueSqlString, through
            ' ExecuteScalar. The result is assigned as a string unless it is DBNull, and the
            ' provider is disposed in finally.
            Case "ds" 'sql  第一彙總行的一個数値
                strAuto = "String " & fieldid & "_DefineSQL;" & vbCrLf
                strAuto = strAuto & "				BaseDataProvider " & fieldid & "_DB = DbSelector.GetDbClass();" & vbCrLf
                strAuto = strAuto & "				" & fieldid & "_DefineSQL = """ & TrueSqlString(defineField) & """;" & vbCrLf
                strAuto = strAuto & "				try{" & vbCrLf
                strAuto = strAuto & "				object " & fieldid & "_Value =" & fieldid & "_DB.ExecuteScalar(" & fieldid & "_DefineSQL);" & vbCrLf
                strAuto = strAuto & "				if(!(" & fieldid & "_Value is DBNull)){" & vbCrLf
                strAuto = strAuto & "						" & fieldid & ".iValue = Convert.ToString(" & fieldid & "_Value);" & vbCrLf
                strAuto = strAuto & " 			} " & vbCrLf
                strAuto = strAuto & "				" & fieldid & "_Value=null;" & vbCrLf
                strAuto = strAuto & "				} finally {" & vbCrLf
                strAuto = strAuto & "				" & fieldid & "_DB.Dispose();" & vbCrLf
                strAuto = strAuto & "				}" & vbCrLf
            ' Code "dh" expects defineField in the form "hid,fid". For example, "INV,billdate"
            ' sets Hid="INV" and, if billdate is a field of _gid, inDate=billdate.iValue. Without
            ' a comma, Split(...)(1) throws, and the Catch falls back to today's date.
            Case "dh" 'AutoID
                strAuto = " iAutoID " & fieldid + "_Autoid = new iAutoID();" & vbCrLf
                strAuto = strAuto & "				" & fieldid & "_Autoid.Hid=""" & Split(defineField, ",")(0) & """;" & vbCrLf
                strAuto = strAuto & "				" & fieldid & "_Autoid.Pgid=btn.ProgramID;" & vbCrLf
                Try
                    Dim aa() As DataRow = Belneren.Web.DataAccess.iXmlProvider.SelectRecords("apfield", "gid='" & _gid & "' and fid='" & Split(defineField, ",")(1) & "'")
                    If aa.Length > 0 Then strAuto = strAuto & "				" + fieldid + "_Autoid.inDate=" + aa(0)("fid") + ".iValue;" + vbCrLf
                    aa = Nothing
                Catch ex As Exception
                    strAuto = strAuto & "				" & fieldid + "_Autoid.inDate=iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region);" & vbCrLf
                End Try

                strAuto = strAuto & "				" & fieldid & ".iValue = iAutoID.GetAutoID(" & fieldid & "_Autoid).AutoID;" & vbCrLf

                ' PostbackAutoID is replaced rather than appended, so it holds the code of the
                ' most recent "dh" field plus its UpddateHid call.
                Me.PostbackAutoID = strAuto
                PostbackAutoID = PostbackAutoID & "				iAutoID.UpddateHid(" & fieldid + "_Autoid);" & vbCrLf

        End Select
        ' A label comment line is emitted only when some value code produced code.
        If strAuto <> "" Then
            strCode.Append( _
               "				" & "//給控件" & fieldid & "賦值" & vbCrLf)
            strCode.Append( _
              strAuto & vbCrLf)
        End If
        Return strCode.ToString
    End Function
    ''' <summary>
    ''' Lowercases the whole condition, including literals and profile names, then splits it on
    ''' "@@". Parts ending in "#r" become string concatenations with the iValue of the control id
    ''' GetControlID returns: nothing under _codept "17", and the id with "_GridViewEdit" appended
    ''' under "19". Parts ending in "#s" become UserProfile lookups, and other parts are copied
    ''' trimmed.
    ''' </summary>
    Private Function TrueSqlString(ByVal FakeSqlStr As String) As String

        FakeSqlStr = LCase(FakeSqlStr)

        Dim fStr() As String = Split(FakeSqlStr, "@@")
        Dim CodeStr As String, GetStr As String
        ' For example, "id='@@deptid#r@@'" yields id='" + <control id>.iValue + "'. GetStr starts
        ' as Nothing, which & treats as empty.
        For Each CodeStr In fStr
            If CodeStr.EndsWith("#r") Then
                If _codept = "17" Then
                    GetStr = GetStr & ""
                ElseIf _codept = "19" Then
                    GetStr = GetStr & """ + " & GetControlID(Trim(Split(CodeStr, "#")(0)), "f") + "_GridViewEdit.iValue + """
                Else
                    GetStr = GetStr & """ + " & GetControlID(Trim(Split(CodeStr, "#")(0)), "f") + ".iValue + """
                End If

            ElseIf CodeStr.EndsWith("#s") Then
                GetStr = GetStr & """ + UserProfile.get_Items(""" & Trim(Split(CodeStr, "#")(0)) & """).ToString() + """
            Else
                GetStr = GetStr & Trim(CodeStr)
            End If
        Next
        Return GetStr
    End Function
End Class
