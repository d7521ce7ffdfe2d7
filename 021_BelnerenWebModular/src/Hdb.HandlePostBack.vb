Imports Belneren.web.DataAccess
Imports Belneren.web.Utility
Imports Microsoft.VisualBasic
Imports System.Data

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Collections.Specialized
Imports Belneren.web.Business
Imports System.Xml

Imports Belneren.web.UI.WebControls
Imports Belneren.web
Imports Belneren.web.UI
Partial Public Class Hdb
    Implements IDisposable


#Region "Private members"
#End Region

    ''' <summary>
    ''' Refreshes the fields that depend on a control after that control posts back. HandlePostBack
    ''' reads the apfield records whose changeby lists the sender, works out a new value for each
    ''' one from its CodeDF rule, and rebinds or sets the target control according to its concrete
    ''' type. It then attaches each control's update panel and registers its scripts. Two lookup
    ''' helpers supply display text: getControlText matches on a value column, and
    ''' GetFormLeftJoinText matches on the main table's primary key. Last comes the sender's own
    ''' step: a button runs its configured SQL and may reload the page, and other controls are
    ''' re-registered and given focus.
    ''' </summary>
    Private Function GetFormLeftJoinText(ByVal DDLConditions As String, ByVal MainTableName As String, ByVal dtSchema As DataTable, ByVal FieldsValue As NameValueCollection, Optional ByVal NewLoad2 As Boolean = True) As String
        ' Empty conditions give empty text with no database access.
        If DDLConditions = "" Then Return ""
        Dim RVal As Object
        Dim pstr As String = ""
        ' GetRealSQL resolves the configured statement against FormTable and FieldsValue, and the
        ' trailing " Where " is completed by the key predicate built below.
        Dim mstr As String = GetRealSQL(DDLConditions, NewLoad2, FormTable, FieldsValue) & " Where "
        Dim bdp As BaseDataProvider = DbSelector.GetDbClass
        Dim mCmd As IDbCommand = bdp.GetCommand
        Dim aColumn As DataColumn
        ' One equality per primary-key column, joined by "and": with keys ID and Line on table T,
        ' pstr reads "T.ID=pID and T.Line=pLine", where p is DbSelector.ParameterHead.
        For Each aColumn In dtSchema.PrimaryKey
            If pstr <> "" Then pstr &= " and "
            pstr &= MainTableName & "." & aColumn.ColumnName & "=" & DbSelector.ParameterHead & aColumn.ColumnName
            Dim myparam As IDataParameter = bdp.GetParameter
            myparam.ParameterName = DbSelector.ParameterHead & aColumn.ColumnName
            ' Parameter values come from the class member FieldsAndValue, not from the FieldsValue
            ' argument.
            myparam.Value = FieldsAndValue(aColumn.ColumnName)
            mCmd.Parameters.Add(myparam)
        Next
        Dim Err As Exception
        Try
            ' The scalar result is the first column of the first returned row, which is the text
            ' selected by the caller's statement.
            RVal = bdp.ExecuteScalar(mstr & pstr)
        Catch Err
            ' Errors are logged together with the full SQL and not rethrown, so the caller simply
            ' gets empty text.
            iMessage.ErrMsgLog(mstr & pstr & vbCrLf & Err.Message)
        Finally
            bdp.Disconnect()
            bdp.Dispose()
        End Try
        ' Both DBNull and no row (Nothing) become "".
        Return IIf(IsDBNull(RVal) Or RVal Is Nothing, "", RVal)
    End Function
    Friend Function getControlText(ByVal DDLConditions As String, ByVal ExTableName As String, ByVal DataValueD As String, ByVal DataTextD As String, ByVal DefaultValue As String, ByVal FieldsValue As NameValueCollection, Optional ByVal NewLoad2 As Boolean = True) As String
        ' Unlike GetFormLeftJoinText, an empty source is an error here.
        If DDLConditions = "" Then Throw New Exception("DataSource of sql is empty!")
        Dim Rtn As String = ""
        ' Line breaks are flattened so that the " order by " search below can match a clause that
        ' started on a new line.
        DDLConditions = Replace(DDLConditions, vbCrLf, " ")
        If LCase(DDLConditions).IndexOf(" order by ") > -1 Then
            ' The ORDER BY clause is cut off because a condition is appended after it. Example:
            ' for "select a from t order by a" the match is at index 15, so Left keeps 16
            ' characters, "select a from t " with its trailing space.
            DDLConditions = Left(DDLConditions, LCase(DDLConditions).IndexOf(" order by ") + 1)
        End If
        Dim mstr As String = GetRealSQL(DDLConditions, NewLoad2, FormTable, FieldsValue)
        ' Adds "and" when the statement already has " where ", and starts a WHERE clause
        ' otherwise. Quotes in the value are doubled, so O'Neil becomes 'O''Neil'.
        If LCase(mstr).IndexOf(" where ") > -1 Then
            mstr &= " and " & ExTableName & "." & DataValueD & "='" & Replace(DefaultValue, "'", "''") & "'"
        Else
            mstr &= " where " & ExTableName & "." & DataValueD & "='" & Replace(DefaultValue, "'", "''") & "'"
        End If

        Dim bdp As BaseDataProvider = DbSelector.GetDbClass
        Try
            Dim dtMain As DataTable = bdp.GetDataTable(mstr)
            ' Only the first matching row is read, and a DBNull text becomes "".
            If dtMain.Rows.Count > 0 Then
                Rtn = IIf(IsDBNull(dtMain.Rows(0).Item(DataTextD)), "", dtMain.Rows(0).Item(DataTextD))
            End If
            dtMain.Dispose()
            ' When nothing matches or the text is empty, the raw value itself is shown.
            If Rtn = "" Then
                Rtn = DefaultValue
            End If

        Catch ex As Exception
            ' Failures are rethrown with the SQL text attached, unlike the scalar helper, which
            ' only logs.
            Throw New Exception("SqlError:" & mstr & vbCrLf & ex.Message)
        Finally
            bdp.Disconnect()
            bdp.Dispose()
        End Try

        Return Rtn
    End Function

#Region "HandlePostBack"

    ''' <summary>
    ''' sender must be a Control, because its ID is what the changeby column is searched for.
    ''' </summary>
    Friend Sub HandlePostBack(ByVal sender As Object, ByVal e As EventArgs)

        Dim SqlStr As String
        Dim one As Control = sender
        Dim fid As String = one.ID

        Dim addStr As String = "", _
            changeby As String, _
            CodeDF As String, _
            DataTextD As String, _
            DataValueD As String, _
            DDLConditions As String, _
            DefineDF As String, _
            ExTbName As String, _
            FieldType As String, _
            ForProperty As String, _
            IsBlankD As String, _
            MsgText As String, _
            MsgVal As String
        Dim iw As iWebControl
        '若有定义触发控件[so]的控件[eo]，则先取得[eo]ID
        Dim RVOrecords() As DataRow = iXmlProvider.SelectRecordsRunTime("apfield", Me.Pgid, "gid='" & Gid & "' and changeby like '%" & fid & ",%'", "porder asc")
        ' Records come in porder order, so dependents refresh in their configured sequence. The
        ' pattern needs each ID in changeby to be followed by a comma.
        Dim oneRecord As DataRow
        For Each oneRecord In RVOrecords
            ' From here on fid names the dependent field, while one.ID still holds the sender's
            ' ID.
            fid = oneRecord("fid")
            DefineDF = oneRecord("DefineDF")
            ExTbName = oneRecord("ExTbName")

            DataTextD = oneRecord("DataTextD")
            DataValueD = oneRecord("DataValueD")
            CodeDF = Trim(oneRecord("CodeDF"))
            IsBlankD = oneRecord("IsBlankD")
            FieldType = oneRecord("Fieldtype")
            DDLConditions = oneRecord("DDLConditions")
            changeby = oneRecord("changeby")
            Dim ctlSO As Control = FormTable.FindControl(fid) '主控元件

            ForProperty = oneRecord("ForProperty")
            MsgVal = oneRecord("MsgVal")
            MsgText = oneRecord("MsgText")
            ' CodeDF chooses where addStr comes from. addStr is not reset for each record, so a
            ' code that matches no case keeps the previous record's value, or "" on the first
            ' record.
            Select Case CodeDF
                Case "01"
                    If DefineDF = "" Then
                        addStr = UserProfile.Items(fid)
                    Else
                        addStr = UserProfile.Items(DefineDF)
                    End If
                Case "02"
                    ' Only the part of DefineDF before the first "#" names the field to read.
                    addStr = GetValueFromTable(Split(DefineDF, "#")(0))
                Case "03"
                    addStr = iDateFunctions.Today()
                Case "04"
                    addStr = iDateFunctions.thisMonth()
                Case "05"
                    addStr = iDateFunctions.thisYear()
                Case "dc"
                    addStr = DefineDF
                Case "ds"
                    addStr = GetSqlResult(DefineDF, FormTable)
                Case "dq"
                    ' In Edit mode, dq re-runs its SQL. In other modes it keeps the field's
                    ' current value.
                    If PgMode = PageMode.Edit Then
                        addStr = GetSqlResult(DefineDF, FormTable)
                    Else
                        addStr = GetValueFromTable(fid)
                    End If
                Case "dh"
                    If PgMode = PageMode.Edit Then
                        ' DefineDF holds "hid,dateFieldId". For "H1,BillDate" the id is generated
                        ' from H1, with the date taken from the BillDate control's iValue.
                        Dim objHid As New iAutoID
                        objHid.Pgid = Pgid
                        objHid.CompID = Business.Business.Compid
                        objHid.Hid = Split(DefineDF, ",")(0)
                        objHid.inDate = DirectCast(FormTable.FindControl(Split(DefineDF, ",")(1)), iWebControl).iValue
                        addStr = iAutoID.GetAutoID(objHid).AutoID
                    Else
                        addStr = GetValueFromTable(fid)
                    End If

            End Select

            ' Dispatch uses the exact full type name, so a derived control type falls through to
            ' Case Else.
            Select Case ctlSO.[GetType]().ToString()
                Case "Belneren.Web.UI.WebControls.iDropDownList"
                    Dim DDL As iDropDownList = ctlSO
                    Dim isXml As Boolean = False
                    ' The "xml::" prefix means the rest is a filter over ExTbName in iXmlProvider
                    ' rather than SQL. For example, "xml::code='A'" leaves "code='A'".
                    If Left(DDLConditions, 5).ToLower = "xml::" Then
                        isXml = True
                        DDLConditions = Right(DDLConditions, Len(DDLConditions) - 5)
                        ' Forms of type "bg" resolve with NewLoad2 False and the current
                        ' FieldsAndValue. Other form types resolve with True and no field values.
                        If FormType = "bg" Then
                            DDLConditions = GetRealSQL(DDLConditions, False, FormTable, FieldsAndValue)
                        Else
                            DDLConditions = GetRealSQL(DDLConditions, True, FormTable, Nothing)
                        End If
                    Else
                        If FormType = "bg" Then
                            SqlStr = GetRealSQL(DDLConditions, False, FormTable, FieldsAndValue)
                        Else
                            SqlStr = GetRealSQL(DDLConditions, True, FormTable, Nothing)
                        End If
                    End If
                    Dim blankOK As Boolean = IIf(IsBlankD = "1", False, True)
                    If isXml = False Then
                        DDL.DataBind(SqlStr, IsBlankD, GetFieldType(FieldType), addStr)
                    Else
                        Dim dv As DataView = iXmlProvider.GetDataView(ExTbName, DDLConditions)
                        DDL.DataBind(dv, IsBlankD, GetFieldType(FieldType), addStr)
                    End If

                Case "Belneren.Web.UI.WebControls.iListBox"

                    ' A list box follows the dropdown path but always resolves with NewLoad2 True,
                    ' whatever the FormType.
                    Dim DDL As iListBox = ctlSO
                    Dim isXml As Boolean = False
                    If Left(DDLConditions, 5).ToLower = "xml::" Then
                        isXml = True
                        DDLConditions = Right(DDLConditions, Len(DDLConditions) - 5)
                        DDLConditions = GetRealSQL(DDLConditions, True, FormTable, Nothing)
                    Else
                        SqlStr = GetRealSQL(DDLConditions, True, FormTable, Nothing)
                    End If
                    Dim blankOK As Boolean = IIf(IsBlankD = "1", False, True)
                    If Not isXml Then
                        DDL.DataBind(SqlStr, IsBlankD, GetFieldType(FieldType), addStr)
                    Else
                        Dim dv As DataView = iXmlProvider.GetDataView(ExTbName, DDLConditions)
                        DDL.DataBind(dv, IsBlankD, GetFieldType(FieldType), addStr)
                    End If


                Case "Belneren.Web.UI.WebControls.iRadioButtonList"

                    Dim RbList As iRadioButtonList = CType(ctlSO, iRadioButtonList)
                    RbList.DataBind(GetRealSQL(DDLConditions, True, FormTable, Nothing), addStr)
                Case "Belneren.Web.UI.WebControls.iDropDownInput"
                    Dim ddl As iDropDownInput = CType(ctlSO, iDropDownInput)
                    ' ChildDC is a query-style string. The dependent fid comes first, then the
                    ' sender's ID and encoded value, then each other changeby ID with its current
                    ' value. With fid City, sender Country=FR and changeby "Country,Region,", the
                    ' result is "City&Country=FR&Region=…".
                    Dim ChildDC As String = fid & "&" & one.ID & "=" & HttpContext.Current.Server.UrlEncode(DirectCast(one, iWebControl).iValue)
                    For Each ChildDCi As String In Split(changeby, ",")
                        ' This skips the empty entry left by the trailing comma, and skips the
                        ' sender, whose value was already added; the comparison ignores case.
                        If ChildDCi <> "" And ChildDCi.ToLower <> one.ID.ToLower Then
                            ChildDC &= "&" & ChildDCi & "=" & HttpContext.Current.Server.UrlEncode(GetValueFromTable(ChildDCi))
                        End If
                    Next
                    ' CodePT "19" adds the IsQueryInput=1 marker.
                    If CodePT = "19" Then
                        ddl.FieldID = ChildDC & "&IsQueryInput=1"
                    Else
                        ddl.FieldID = ChildDC
                    End If
                    ' With a default rule, the value is set and its text is looked up. Without
                    ' one, both are cleared.
                    If DefineDF <> "" Then
                        ddl.iValue = addStr
                        ddl.Text = getControlText(DDLConditions, ExTbName, DataValueD, DataTextD, addStr, FieldsAndValue)
                    Else
                        ddl.iValue = ""
                        ddl.Text = ""
                    End If

                    ' On the "inputtable" form, a companion control named "end" plus fid, when
                    ' present, is given the same FieldID, value and text.
                    If FormTable.ID.ToLower = "inputtable" And FormTable.FindControl("end" & fid) IsNot Nothing Then
                        ddl = FormTable.FindControl("end" & fid)
                        If CodePT = "19" Then
                            ddl.FieldID = ChildDC & "&IsQueryInput=1"
                        Else
                            ddl.FieldID = ChildDC
                        End If
                        If DefineDF <> "" Then
                            ddl.iValue = addStr
                            ddl.Text = getControlText(DDLConditions, ExTbName, DataValueD, DataTextD, addStr, FieldsAndValue)
                        Else
                            ddl.iValue = ""
                            ddl.Text = ""
                        End If
                    End If
                Case "Belneren.Web.UI.WebControls.iSelectForm"
                    Dim ddl As iSelectForm = ctlSO
                    If DefineDF <> "" Then
                        DDLConditions = ""
                        Dim tbname As String = ModularService.GetTableName(Me.Gid)
                        Dim mdb As BaseDataProvider = DbSelector.GetDbClass
                        ' The schema is fetched only for its primary key, which
                        ' GetFormLeftJoinText uses to select the current row.
                        Dim dtSchema As DataTable = mdb.GetDataTableSchemaOnly(tbname)
                        mdb.Disconnect()
                        mdb.Dispose()
                        Dim RVOTHER As DataSet
                        Dim stringr As IO.StringReader
                        Dim tHeight As String
                        Dim tWidth As String
                        Dim ValueFieldID As String
                        Dim TextFieldID As String
                        Dim TitleD As String
                        ' Here MsgVal holds XML whose first RVOTHER row gives the dialog size, the
                        ' value and text fields, the join clause, the title column and the
                        ' external table.
                        If MsgVal <> "" Then
                            RVOTHER = New DataSet
                            stringr = New IO.StringReader(MsgVal)
                            RVOTHER.ReadXml(stringr, XmlReadMode.InferSchema)
                            tWidth = RVOTHER.Tables("RVOTHER").Rows(0)("tWidth")
                            tHeight = RVOTHER.Tables("RVOTHER").Rows(0)("tHeight")
                            ValueFieldID = RVOTHER.Tables("RVOTHER").Rows(0)("DataValueD")
                            TextFieldID = RVOTHER.Tables("RVOTHER").Rows(0)("DataTextD")
                            DDLConditions = RVOTHER.Tables("RVOTHER").Rows(0)("JoinConditions")
                            TitleD = RVOTHER.Tables("RVOTHER").Rows(0)("DataTextL")
                            ExTbName = RVOTHER.Tables("RVOTHER").Rows(0)("ExtbName")

                            ' With no title column set, the text field qualified by its table is
                            ' used. Example: ExtbName Cust, TextFieldID Name, tbname Orders gives
                            ' "Select Cust.Name From Orders <join>", and the key WHERE clause is
                            ' appended later.
                            If TitleD = "" Then TitleD = ExTbName & "." & TextFieldID
                            DDLConditions = "Select " & TitleD & " From " & tbname & " " & DDLConditions
                            RVOTHER.Dispose()
                            ' A non-numeric width or height leaves the dialog size unchanged.
                            If IsNumeric(tWidth) Then
                                ddl.DialogWidth = CInt(tWidth)
                            End If
                            If IsNumeric(tHeight) Then
                                ddl.DialogHeight = CInt(tHeight)
                            End If
                        End If
                        ddl.iValue = addStr
                        ' When MsgVal is empty, DDLConditions is still "" at this point, so the
                        ' text becomes "".
                        ddl.Text = GetFormLeftJoinText(DDLConditions, tbname, dtSchema, FieldsAndValue)
                    Else
                        ddl.iValue = ""
                        ddl.Text = ""
                    End If
                Case Else

                    iw = ctlSO
                    iw.iValue = addStr
            End Select


            Try
                ' iw is assigned again because only Case Else set it. A control that is not an
                ' iWebControl fails here, and the failure is logged by the Catch.
                iw = ctlSO

                ' iSelectForm is excluded because its MsgVal is XML configuration, not script.
                If MsgVal <> "" And Not TypeOf ctlSO Is iSelectForm Then
                    Dim strR As New IO.StringReader(MsgVal)
                    Dim RegScript As Boolean = True
                    ' The first line is skipped and the second decides how MsgVal is registered:
                    ' text containing "StartupScript" registers a startup script, anything else a
                    ' script block. With fewer than two lines, nothing is registered.
                    If strR.ReadLine IsNot Nothing Then
                        Dim ScriptName As String = strR.ReadLine
                        If ScriptName IsNot Nothing Then
                            If ScriptName.IndexOf("StartupScript") > -1 Then
                                ' The key joins ClientID, "_HDB_" and ForProperty, so each
                                ' property of a control registers its own script.
                                iw.RegisterStartupScript(ctlSO.ClientID & "_HDB_" & ForProperty, MsgVal)
                            Else
                                iw.RegisterClientScriptBlock(ctlSO.ClientID & "_HDB_" & ForProperty, MsgVal)
                            End If
                        End If
                    End If
                    strR = Nothing
                End If
                ' The panel is looked up by the fid plus "_UpdatePanel" naming rule and may be
                ' Nothing.
                iw.iUpdatePanel = FormTable.FindControl(fid & "_UpdatePanel")
                iw.RegisterScript()
            Catch ex As Exception
                iMessage.ErrMsgLog(ctlSO.ClientID & vbCrLf & ex.Message)
            End Try
            iw = Nothing
            ctlSO = Nothing
        Next
        oneRecord = Nothing
        RVOrecords = Nothing

        ' The sender's own handling runs only after all its dependents have been refreshed.
        If TypeOf sender Is iButton Then
            Dim RVOfields() As DataRow = iXmlProvider.SelectRecordsRunTime("apfield", Me.Pgid, "gid='" & Gid & "' and fid='" & CType(sender, iButton).ID & "'")
            If Not RVOfields Is Nothing Then
                DDLConditions = RVOfields(0).Item("DDLConditions")
                IsBlankD = RVOfields(0).Item("IsBlankD")
                ' A non-empty DDLConditions on a button is resolved and run as a command. Failures
                ' are logged and also shown to the user.
                If DDLConditions <> "" Then
                    DDLConditions = GetRealSQL(DDLConditions, True, FormTable, Nothing)
                    Dim b As BaseDataProvider = DbSelector.GetDbClass
                    Try
                        b.ExecuteSQL(DDLConditions)
                    Catch ex As Exception
                        iMessage.ErrMsgLog(CType(sender, iButton).ID & ":" & DDLConditions & vbCrLf & ex.ToString)
                        iMessage.MsgBox(CType(sender, iButton).Page, ex.Message)
                    Finally
                        b.Disconnect()
                    End Try
                End If

                ' When IsBlankD is "1", the page reloads with the record's primary key in the
                ' query string. A key OrderNo holding "A 1" gives "OrderNo='A+1'&gid=…", with
                ' quotes around the value.
                If IsBlankD = "1" Then
                    Dim tbname As String = ModularService.GetTableName(Me.Gid)
                    Dim pkValue As String = ""
                    Dim mdb As BaseDataProvider = DbSelector.GetDbClass
                    Dim dtSchema As DataTable = mdb.GetDataTableSchemaOnly(tbname)
                    Dim pkName As String = ""
                    For Each pkcol As DataColumn In dtSchema.PrimaryKey
                        pkName = pkcol.ColumnName
                        ' Each key value is read from the form control whose ID equals the column
                        ' name.
                        pkValue &= pkName & "='" & HttpUtility.UrlEncode(DirectCast(FormTable.FindControl(pkName), iWebControl).iValue) & "'&"
                    Next
                    pkValue &= "gid=" & HttpUtility.UrlEncode(Gid)
                    dtSchema.Dispose()
                    mdb.Disconnect()
                    mdb.Dispose()
                    Dim script As String = "try{" & vbCrLf
                    script &= "  document.location.href=document.location.pathname+'?'+""" & pkValue & """;" & vbCrLf
                    script &= "}catch(e){}" & vbCrLf
                    ' The key is fixed, so at most one reload script is registered per request.
                    CType(sender, iButton).Page.ClientScript.RegisterStartupScript([GetType](), "cmdScript" & "_cmdScript", script, True)

                End If
            End If
            RVOfields = Nothing
        ElseIf TypeOf sender Is iDropDownInput Then
            Dim ddl As iDropDownInput = CType(sender, iDropDownInput)
            ' Lookup inputs and select forms only get their panel and script reattached, without
            ' the focus step.
            ddl.iUpdatePanel = FormTable.FindControl(ddl.ID & "_UpdatePanel")
            ddl.RegisterScript()
        ElseIf TypeOf sender Is iSelectForm Then
            CType(sender, iSelectForm).iUpdatePanel = FormTable.FindControl(CType(sender, iSelectForm).ID & "_UpdatePanel")
            CType(sender, iSelectForm).RegisterScript()
        Else
            CType(sender, iWebControl).iUpdatePanel = FormTable.FindControl(CType(sender, iWebControl).ID & "_UpdatePanel")
            CType(sender, iWebControl).RegisterScript()

            Dim myscript As String = vbCrLf
            myscript &= "try{document.getElementById('" & CType(sender, iWebControl).ClientID & "').focus();}catch(e){} " & vbCrLf
            ' The focus script is registered on the update panel when there is one, so it runs
            ' after a partial postback. Otherwise it is registered on the page.
            If CType(sender, iWebControl).iUpdatePanel Is Nothing Then
                ScriptManager.RegisterStartupScript(CType(sender, iWebControl).Page, GetType(String), CType(sender, iWebControl).ClientID & "_FocusControlOnPageLoad", myscript, True)
            Else
                ScriptManager.RegisterStartupScript(CType(sender, iWebControl).iUpdatePanel, GetType(String), CType(sender, iWebControl).ClientID & "_FocusControlOnPageLoad", myscript, True)
            End If
        End If


    End Sub

#End Region


End Class
