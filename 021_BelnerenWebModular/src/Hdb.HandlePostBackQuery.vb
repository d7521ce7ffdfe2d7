Imports Belneren.Web.DataAccess
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports Belneren.Web.Business
Imports Belneren.Web.UI.WebControls
Imports System.Collections.Specialized
Imports System.IO

Partial Public Class Hdb
    Implements IDisposable

    ''' <summary>
    ''' Raised when a control posts back. It reads the apfieldquery rows of form Gid whose changeby
    ''' list names the sender, and for each row it works out a default value and rebinds or sets
    ''' that dependent control. After the loop it acts on the original sender: a button runs its own
    ''' apfield SQL and may reload the page, and other senders re-register their scripts.
    ''' </summary>
    Private Sub HandlePostBackQuery(ByVal sender As Object, ByVal e As EventArgs)
        ' objSender keeps the original sender for the whole method. objSenderControl is reused
        ' inside the loop for each dependent control, so after the loop it no longer points at the
        ' sender.
        Dim objSender As Control = sender, objSenderControl As Control = sender
        Dim NewtxtSQL As String
        Dim ControlID As String = objSenderControl.ID
        Dim filterValue As String = ""
        Dim fs() As DataRow, fr As DataRow
        Dim objControl As iWebControl
        ' The LIKE pattern needs a comma after each ID in changeby. For example, changeby
        ' "dept,site," matches a sender with ID dept. Rows run in porder order, and each one
        ' writes into FormTable controls that later rows read through GetValueFromTable or
        ' GetRealSQL, so the order changes the results.
        fs = iXmlProvider.SelectRecordsRunTime("apfieldquery", Pgid, "gid='" & Gid & "' and changeby like '%" & ControlID & ",%'", "porder asc")
        For Each fr In fs
            Dim ComboSQL As String, CodeDF As String
            ' From here on ControlID names the dependent field (fid), not the sender.
            ControlID = fr("fid")
            Dim DefineDF As String = fr("DefineDF"), ExTbName As String = fr("ExTbName"), DataTextD As String = fr("DataTextD"), DataValueD As String = fr("DataValueD"), Changeby As String = fr("changeby")
            ' Trimmed so that a padded code such as "01 " still matches a case below.
            CodeDF = Trim(fr("CodeDF"))
            Dim IsBlankD As String = fr("IsBlankD")
            Dim FieldType As String = fr("Fieldtype")
            ComboSQL = fr("DDLConditions")
            objSenderControl = FormTable.FindControl(ControlID)
            Dim fprop As String = fr("ForProperty")

            Dim MsgVal As String = fr("MsgVal")
            Dim MsgText As String = fr("MsgText")

            ' CodeDF chooses where the default value comes from. filterValue is declared outside
            ' the loop, so a code not listed here keeps the value of the previous row (the value
            ' is "" only on the first row).
            Select Case CodeDF
                Case "01"
                    ' With no DefineDF, the user profile item with the field's own fid is used.
                    If DefineDF = "" Then
                        filterValue = UserProfile.Items(ControlID)
                    Else
                        filterValue = UserProfile.Items(DefineDF)
                    End If
                Case "02"
                    ' Only the part before '#' is used as a field name. For example, DefineDF
                    ' "amount#r" reads the current value of the form field amount.
                    filterValue = GetValueFromTable(Split(DefineDF, "#")(0))
                Case "03"
                    filterValue = iDateFunctions.Today
                Case "04"
                    filterValue = iDateFunctions.thisMonth
                Case "05"
                    filterValue = iDateFunctions.thisYear
                Case "dc"
                    filterValue = DefineDF
                Case "ds"
                    ' ds and dq behave the same: @@ tokens are filled from FormTable controls,
                    ' then the first column of the first row is returned.
                    filterValue = GetSqlResult(DefineDF, FormTable)
                Case "dq"
                    filterValue = GetSqlResult(DefineDF, FormTable)
                Case "dh"
                    ' DefineDF is "Hid,dateFieldId". For "SO,orderdate", Hid is "SO" and inDate is
                    ' the current iValue of the orderdate control. New numbers are taken only in
                    ' add mode; any other mode keeps the field's existing value.
                    If PgMode = PageMode.Add Then
                        Dim AutoID As New iAutoID()
                        Dim objAutoID As iAutoID
                        AutoID.Pgid = Pgid
                        AutoID.CompID = Belneren.Web.Business.Business.Compid
                        AutoID.Hid = Split(DefineDF, ",")(0)
                        AutoID.inDate = CType(FormTable.FindControl(Split(DefineDF, ",")(1)), iWebControl).iValue
                        objAutoID = iAutoID.GetAutoID(AutoID)
                        filterValue = objAutoID.AutoID
                    Else
                        filterValue = GetValueFromTable(ControlID)
                    End If
            End Select
            ' The match is on the exact runtime type name, so a class derived from one of these
            ' controls falls to Case Else and only has iValue set.
            Select Case objSenderControl.GetType.ToString
                Case "Belneren.Web.UI.WebControls.iDropDownList"
                    Dim MyDDL As iDropDownList = objSenderControl, xmlProvider As Boolean = False
                    ' A case-insensitive "xml::" prefix means the rest is a filter for
                    ' iXmlProvider.GetDataView on table ExTbName, not database SQL. The prefix is
                    ' removed, but @@ tokens are still replaced.
                    If Left(ComboSQL, 5).ToLower = "xml::" Then

                        xmlProvider = True
                        ComboSQL = Right(ComboSQL, Len(ComboSQL) - 5)
                        ' In a "bg" form, token values are looked up in FieldsAndValue before the
                        ' FormTable controls. Other forms use only the controls.
                        If FormType = "bg" Then
                            ComboSQL = GetRealSQL(ComboSQL, False, FormTable, FieldsAndValue)
                        Else
                            ComboSQL = GetRealSQL(ComboSQL, True, FormTable, Nothing)
                        End If
                    Else
                        If FormType = "bg" Then
                            NewtxtSQL = GetRealSQL(ComboSQL, False, FormTable, FieldsAndValue)
                        Else
                            NewtxtSQL = GetRealSQL(ComboSQL, True, FormTable, Nothing)
                        End If
                    End If
                    Dim NewAllowBlank As Boolean
                    If IsBlankD = "1" Then
                        NewAllowBlank = False
                    Else
                        NewAllowBlank = True
                    End If
                    ' NewtxtSQL is assigned only in the non-xml branch, and it is read only here
                    ' when xmlProvider is False.
                    If xmlProvider = False Then
                        MyDDL.DataBind(NewtxtSQL, IsBlankD, GetFieldType(FieldType), filterValue)
                    Else
                        Dim dv As DataView = iXmlProvider.GetDataView(ExTbName, ComboSQL)
                        MyDDL.DataBind(dv, IsBlankD, GetFieldType(FieldType), filterValue)
                    End If
                ' Unlike the drop-down list, the list box always takes token values from
                ' FormTable, whatever FormType is.
                Case "Belneren.Web.UI.WebControls.iListBox"
                    Dim MyListBox As iListBox = objSenderControl, xmlProvider As Boolean = False
                    If Left(ComboSQL, 5).ToLower = "xml::" Then
                        xmlProvider = True
                        ComboSQL = Right(ComboSQL, Len(ComboSQL) - 5)
                        ComboSQL = GetRealSQL(ComboSQL, True, FormTable, Nothing)
                    Else
                        NewtxtSQL = GetRealSQL(ComboSQL, True, FormTable, Nothing)
                    End If
                    Dim NewAllowBlank As Boolean
                    If IsBlankD = "1" Then
                        NewAllowBlank = False
                    Else
                        NewAllowBlank = True
                    End If
                    If xmlProvider = False Then
                        MyListBox.DataBind(NewtxtSQL, IsBlankD, GetFieldType(FieldType), filterValue)
                    Else
                        Dim dv As DataView = iXmlProvider.GetDataView(ExTbName, ComboSQL)
                        MyListBox.DataBind(dv, IsBlankD, GetFieldType(FieldType), filterValue)
                    End If
                ' The radio list has no xml:: handling, so DDLConditions is always treated as SQL
                ' with tokens from FormTable.
                Case "Belneren.Web.UI.WebControls.iRadioButtonList"
                    Dim MyRBL As iRadioButtonList = objSenderControl
                    MyRBL.DataBind(GetRealSQL(ComboSQL, True, FormTable, Nothing), filterValue)
                Case "Belneren.Web.UI.WebControls.iDropDownInput"
                    Dim MyDDI As iDropDownInput = objSenderControl
                    ' Builds a parameter string shaped like the query string QueryHandle.aspx
                    ' reads. For target emp, sender dept with value D1, and changeby "dept,site,",
                    ' the result is "emp&dept=D1&site=<site value>&apfieldtablename=apfieldquery".
                    Dim parameterstring As String = ControlID & "&" & objSender.ID & "=" & CType(objSender, iWebControl).iValue
                    For Each myitem As String In Split(Changeby, ",")
                        ' Skips the empty piece left by the trailing comma, and skips the sender
                        ' (compared case-insensitively) because its value was already added.
                        If myitem <> "" And myitem.ToLower <> objSender.ID.ToLower Then
                            parameterstring = parameterstring & "&" & myitem & "=" & GetValueFromTable(myitem)
                        End If
                    Next
                    MyDDI.FieldID = parameterstring & "&apfieldtablename=apfieldquery"
                    ' With a DefineDF, value and text are filled by getControlText from the same
                    ' source, value column and text column. Without one, both are cleared.
                    If DefineDF <> "" Then
                        MyDDI.iValue = filterValue
                        MyDDI.Text = getControlText(ComboSQL, ExTbName, DataValueD, DataTextD, filterValue, FieldsAndValue, True)
                    Else
                        MyDDI.iValue = ""
                        MyDDI.Text = ""
                    End If
                Case "Belneren.Web.UI.WebControls.iSelectForm"
                    Dim iSF As iSelectForm = objSenderControl
                    If DefineDF <> "" Then
                        iSF.iValue = filterValue
                        iSF.Text = getControlText(ComboSQL, ExTbName, DataValueD, DataTextD, filterValue, FieldsAndValue, True)
                    Else
                        iSF.iValue = ""
                        iSF.Text = ""
                    End If
                ' Same xml:: and "bg" handling as the drop-down list, but DataBind takes only the
                ' source and filterValue.
                Case "Belneren.Web.UI.WebControls.iCheckBoxList"
                    Dim MyCBL As iCheckBoxList = objSenderControl, xmlProvider As Boolean = False
                    If Left(ComboSQL, 5).ToLower = "xml::" Then
                        xmlProvider = True
                        ComboSQL = Right(ComboSQL, Len(ComboSQL) - 5)
                        If FormType = "bg" Then
                            ComboSQL = GetRealSQL(ComboSQL, False, FormTable, FieldsAndValue)
                        Else
                            ComboSQL = GetRealSQL(ComboSQL, True, FormTable, Nothing)
                        End If
                    Else
                        If FormType = "bg" Then
                            NewtxtSQL = GetRealSQL(ComboSQL, False, FormTable, FieldsAndValue)
                        Else
                            NewtxtSQL = GetRealSQL(ComboSQL, True, FormTable, Nothing)
                        End If
                    End If
                    If xmlProvider = False Then
                        MyCBL.DataBind(NewtxtSQL, filterValue)
                    Else
                        Dim dv As DataView = iXmlProvider.GetDataView(ExTbName, ComboSQL)
                        MyCBL.DataBind(dv, filterValue)
                    End If
                Case Else
                    ' The implicit cast throws unless the control implements iWebControl. The
                    ' exception is not caught here.
                    objControl = objSenderControl
                    objControl.iValue = filterValue
            End Select
            Try
                ' Reassigned because only Case Else set objControl. Any failure in this block is
                ' logged with the control's ClientID and the loop goes on to the next row.
                objControl = objSenderControl
                ' MsgVal is script text whose first line is skipped. If its second line contains
                ' "StartupScript" it is registered as a startup script, and otherwise as a client
                ' script block, keyed "<ClientID>_HDB_<ForProperty>". If MsgVal has fewer than two
                ' lines, nothing is registered.
                If MsgVal <> "" Then
                    Try
                        ' Needs a WebControl for ClientID. A failed cast is caught below and
                        ' logged with the prefix "MsgVal".
                        Dim myWebControl As WebControl = objSenderControl
                        Dim outstrstringreader As StringReader
                        Dim newstring As String
                        Dim beInsertToStartUp As Boolean = True

                        outstrstringreader = New StringReader(MsgVal)
                        '第一行，应该是注释
                        If Not outstrstringreader.ReadLine() Is Nothing Then
                            newstring = outstrstringreader.ReadLine
                            If Not newstring Is Nothing Then
                                If newstring.IndexOf("StartupScript") > -1 Then
                                    '如果Javascript 前的做注释的类型名是 StartupScript
                                    objControl.RegisterStartupScript(myWebControl.ClientID & "_HDB_" & fprop, MsgVal)
                                Else
                                    objControl.RegisterClientScriptBlock(myWebControl.ClientID & "_HDB_" & fprop, MsgVal)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        iMessage.ErrMsgLog("MsgVal" & ex.Message)
                    End Try
                End If
                ' The update panel is found by the naming rule fid + "_UpdatePanel". FindControl
                ' returns Nothing when there is no such control.
                objControl.iUpdatePanel = FormTable.FindControl(ControlID & "_UpdatePanel")
                objControl.RegisterScript()
            Catch ex As Exception
                iMessage.ErrMsgLog("" & objSenderControl.ClientID & vbCrLf & ex.Message)
            End Try
            objControl = Nothing
            objSenderControl = Nothing
        Next
        fr = Nothing
        fs = Nothing
        Dim objButton As Control = objSender
        If TypeOf objButton Is iButton Then
            Dim cmdRows() As DataRow
            ' The button's own apfield row: DDLConditions holds SQL to run inside a transaction,
            ' and IsBlankD "1" asks for a reload. The code reads row 0 directly.
            cmdRows = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "' and fid='" & objButton.ID & "'")
            If Not cmdRows Is Nothing Then
                Dim ExecSQL As String = cmdRows(0)("DDLConditions")
                Dim ReloadFlag As String = cmdRows(0)("IsBlankD")
                If ExecSQL <> "" Then
                    ExecSQL = GetRealSQL(ExecSQL, True, FormTable, Nothing)
                    Dim objDb As BaseDataProvider = DbSelector.GetDbClass()
                    Try
                        objDb.RunSqlTransaction(ExecSQL)
                    Catch ex As Exception
                        ' The wrapped exception carries the executed SQL as its message.
                        ' Disconnect runs in Finally on success and on failure.
                        Throw New Exception(ExecSQL, ex)
                    Finally
                        objDb.Disconnect()
                    End Try
                End If
                ' Builds a query string from the table's primary-key columns using the current
                ' form values. For keys orderno=A1 and line=2 with gid G1, it gives
                ' "orderno='A1'&line='2'&gid=G1". Each key column needs an iWebControl with the
                ' same ID in FormTable.
                If ReloadFlag = "1" Then
                    Dim TableName As String = ModularService.GetTableName(Gid)
                    Dim QueryString As String = ""
                    Dim objSchemaDb As BaseDataProvider = DbSelector.GetDbClass()
                    Try
                        Dim dtSchema As DataTable = objSchemaDb.GetDataTableSchemaOnly(TableName)
                        Dim KeyName As String = ""
                        For Each KeyColumn As DataColumn In dtSchema.PrimaryKey
                            KeyName = KeyColumn.ColumnName
                            QueryString = QueryString & KeyName & "='" & HttpUtility.UrlEncode(CType(FormTable.FindControl(KeyName), iWebControl).iValue) & "'&"
                        Next
                        QueryString = QueryString & "gid=" & HttpUtility.UrlEncode(Gid)
                        dtSchema.Dispose()
                    Finally
                        objSchemaDb.Disconnect()
                        objSchemaDb.Dispose()
                    End Try
                    Dim strScript As String = "<script language='javascript'>" & vbCrLf
                    strScript &= "try{" & vbCrLf
                    ' The script reloads the same path with the new query string. Any script error
                    ' is swallowed by the try/catch.
                    strScript = strScript & "  document.location.href=document.location.pathname+'?'+""" & QueryString & """;" & vbCrLf
                    strScript &= "}catch(e){}" & vbCrLf
                    strScript &= "</script>"
                    ' This overload does not add script tags, which is why strScript includes
                    ' them. The fixed key means that a second registration in the same request is
                    ' ignored.
                    objButton.Page.ClientScript.RegisterStartupScript(Me.GetType(), "cmdScript_cmdScript", strScript)
                End If
            End If
            cmdRows = Nothing
        ElseIf TypeOf objSender Is iDropDownInput Then
            Dim objDDI As iDropDownInput = objSender
            objDDI.iUpdatePanel = FormTable.FindControl(objDDI.ID & "_UpdatePanel")
            objDDI.RegisterScript()
        ElseIf TypeOf objSender Is iSelectForm Then
            CType(objSender, iSelectForm).iUpdatePanel = FormTable.FindControl(objSender.ID & "_UpdatePanel")
            CType(objSender, iSelectForm).RegisterScript()
        Else
            ' Any other sender must implement iWebControl. It also gets a focus script so it keeps
            ' focus after the postback.
            CType(objSender, iWebControl).iUpdatePanel = FormTable.FindControl(objSender.ID & "_UpdatePanel")
            CType(objSender, iWebControl).RegisterScript()
            Dim strFocusScript As String = vbCrLf
            strFocusScript = strFocusScript & "document.getElementById('" & objSender.ClientID & "').focus(); " & vbCrLf
            ' With an update panel, the script is registered on the panel so it runs after a
            ' partial refresh. Without one, it is registered on the page.
            If CType(objSender, iWebControl).iUpdatePanel Is Nothing Then
                ScriptManager.RegisterStartupScript(objSender.Page, GetType(String), objSender.ClientID & "_FocusControlOnPageLoad", strFocusScript, True)
            Else
                ScriptManager.RegisterStartupScript(CType(objSender, iWebControl).iUpdatePanel, GetType(String), objSender.ClientID & "_FocusControlOnPageLoad", strFocusScript, True)
            End If
        End If
        objButton = Nothing
    End Sub
    Public Property RequestValue() As NameValueCollection
        Get
            Return objRequestValue
        End Get
        Set(ByVal Value As NameValueCollection)
            objRequestValue = Value
        End Set
    End Property
    Public Property QueryWindowType() As String
        Get
            Return _QueryWindowType
        End Get
        Set(ByVal Value As String)
            _QueryWindowType = Value
        End Set
    End Property

End Class
