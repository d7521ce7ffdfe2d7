Option Strict Off
Option Explicit On
Imports System.Drawing
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Message
''' <summary>
''' User control holding the head form's command buttons. It keeps gid, the page mode, the cached
''' pid/pgid and the rights string in ViewState so they survive postbacks, while head2body lives
''' only for the current request.
''' </summary>
Public MustInherit Class btnhandleh
    Inherits System.Web.UI.UserControl
    Private _btndis As String
    ''' <summary>
    ''' Key conditions joined by " and ", e.g. "id=5 and code=A". It is a plain field, so it is
    ''' empty on each new request until fquery or fupdate fills it. LoadBody turns each " and " into
    ''' "&amp;" for the body frame addresses.
    ''' </summary>
    Private _head2body As String
    Private _FormTable As System.Web.UI.WebControls.Table
    ''' <summary>
    ''' Map of control id to new value, applied by btnupdate_Click. It must be set before that click
    ''' handler runs, because iterating Nothing throws.
    ''' </summary>
    Private _ValueChanged As Collections.Specialized.NameValueCollection
    ''' <summary>
    ''' Reset on every request. It becomes "npg=newload&amp;" only on a first load with npg=newload,
    ''' and LoadBody then prefixes it to the bodygrid address.
    ''' </summary>
    Private npg As String = ""

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    '=============================ButtonID        
    Public ReadOnly Property prebtnid() As ButtionID
        Get
            ' Reads the command that Page_Load saved on the previous request: "upd" gives Save,
            ' "yes" gives ConfirmDel, and anything else, including a missing value, gives None.
            Select Case CStr(ViewState("prebtnid"))
                Case "upd"
                    Return ButtionID.Save
                Case "yes"
                    Return ButtionID.ConfirmDel
                Case Else
                    Return ButtionID.None
            End Select
        End Get
    End Property

    Public ReadOnly Property btnid() As ButtionID
        Get
            ' Reads the command as posted in this request. It is only meaningful before Page_Load
            ' clears buttonclick at its end.
            Select Case buttonclick.Text
                Case "upd"
                    Return ButtionID.Save
                Case "yes"
                    Return ButtionID.ConfirmDel
                Case Else
                    Return ButtionID.None
            End Select
        End Get
    End Property
    '=============================pid
    Public ReadOnly Property pid() As String
        Get
            ' Lazy cache: pid comes from pgid, which comes from gid, so gid must be set before the
            ' first read. A missing ViewState entry compares equal to "" under these options, so
            ' the lookup runs once.
            If ViewState("pid") = "" Then ViewState("pid") = ModularService.GetPid(pgid)
            Return ViewState("pid")
        End Get
    End Property
    '=============================pgid
    Public ReadOnly Property pgid() As String
        Get
            If ViewState("pgid") = "" Then ViewState("pgid") = ModularService.GetPgid(gid)
            Return ViewState("pgid")
        End Get
    End Property

    ''' <summary>
    ''' Root key for every lookup in this control. It is kept in ViewState so postbacks keep it.
    ''' </summary>
    Public Property gid() As String
        Get
            Return ViewState("gid")
        End Get
        Set(ByVal Value As String)
            ViewState("gid") = Value
        End Set
    End Property

    '=============================head2body
    Public Property head2body() As String
        Get
            Return _head2body
        End Get
        Set(ByVal Value As String)
            _head2body = Value
        End Set
    End Property
    '=============================PGmode
    Public Property PGmode() As PageMode
        Get
            ' If the mode was never stored, Nothing converts to the enum's zero value.
            Return ViewState("mode")
        End Get
        Set(ByVal Value As PageMode)
            ' NoSet means "keep the current mode"; fdeleteall passes it so its messages leave the
            ' mode alone.
            If Not Value = PageMode.NoSet Then
                ViewState("mode") = Value
            End If
        End Set
    End Property
    '=============================FromTable
    Public Property FormTable() As System.Web.UI.WebControls.Table
        Get
            Return _FormTable
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Table)
            _FormTable = Value
        End Set
    End Property
    '=============================ValueChanged
    Public WriteOnly Property ValueChanged() As Collections.Specialized.NameValueCollection
        Set(ByVal Value As Collections.Specialized.NameValueCollection)
            _ValueChanged = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim PageType As String = ModularService.GetPageType(pgid)
        ' First load with npg=newload clears the keys, sets the npg prefix and forces Add mode.
        ' This runs before LoadBody so the bodygrid address carries the prefix.
        If Request.QueryString("npg") = "newload" And IsPostBack = False Then
            head2body = ""
            npg = "npg=newload&"
            PGmode = PageMode.Add
        End If

        ' Rights are computed only on the first load and stored in ViewState("_arg"). Startup
        ' scripts are not kept across postbacks, so each postback replays the stored string
        ' through do_btndis.
        If Not IsPostBack Then
            SetUserRight()
            LoadBody()
            ' For page type "01" outside a new load, the script shows the parent's formDiv, hides
            ' gridDiv and calls FocusOnPageLoad.
            If PageType = "01" And Not Request.Item("npg") = "newload" Then
                Dim StartScript As String
                StartScript = "<script languge='javascript'>" & vbCrLf
                StartScript += "parent.formDiv.style.display='block';" & vbCrLf
                StartScript += "parent.gridDiv.style.display='none';" & vbCrLf
                StartScript += "FocusOnPageLoad();" & vbCrLf
                StartScript += "</script>" & vbCrLf
                Page.RegisterStartupScript("ShowHeadForm", StartScript)
            End If
        Else
            do_btndis(ViewState("_arg"))
        End If
        ' Saves the command before clearing it so the next request can read it through prebtnid.
        ' For example, a posted "upd" makes prebtnid return Save on the following request.
        If Not buttonclick.Text = "" Then
            ViewState("prebtnid") = buttonclick.Text
        End If
        buttonclick.Text = ""
    End Sub

    Private Sub LoadBody()
        Dim PageType As String = ModularService.GetPageType(pgid)
        ' Only page types "02" and "07" drive the body frames. Both body addresses use gids looked
        ' up with "bf" and "bg", plus head2body as query pairs; for example "id=5 and code=A"
        ' becomes "id=5&code=A".
        If PageType = "02" Or PageType = "07" Then
            Dim StartScript As String
            StartScript = "<script languge='javascript'>" & vbCrLf
            StartScript += "  parent.document.all.bodyform.src  = ""bodyform.aspx?npg=newload&gid=" & _
                ModularService.GetGid(pgid, "bf") & "&" & Replace(head2body, " and ", "&") & """" & ";" & vbCrLf
            StartScript += "  parent.document.all.bodygrid.src  = ""bodygrid.aspx?" & npg & "gid=" & _
                ModularService.GetGid(pgid, "bg") & "&" & Replace(head2body, " and ", "&") & """" & ";" & vbCrLf
            StartScript += "  parent.head2body  = ""bodyform.aspx?npg=newload&gid=" & _
                ModularService.GetGid(pgid, "bf") & "&" & Replace(head2body, " and ", "&") & """" & ";" & vbCrLf
            StartScript += "  parent.bodyformDiv.style.display='none';" & vbCrLf
            StartScript += "  parent.bodygridDiv.style.display='block';" & vbCrLf
            StartScript += "</script>" & vbCrLf
            Page.RegisterClientScriptBlock("LoadBody", StartScript)
        End If
    End Sub
    '=============================User Right
    Private Sub SetUserRight()
        Dim _arg As String
        Dim szUserRightFunc As New iUserRightFunctions
        ' The returned string holds one flag per button position, read by do_btndis.
        _arg = szUserRightFunc.SetUserRight("btnhandleh", Belneren.Web.Business.Business.Userid, pgid, _btndis, gid)
        ViewState("_arg") = _arg
        do_btndis(_arg)
    End Sub
    '==========================For Button Click
    Public Sub btnclick()
        Dim arg As String
        arg = buttonclick.Text
        ' Callers decide when to invoke this. "upd" does nothing here, and "yes" deletes only in
        ' Edit mode, which fquery sets when a record was found.
        Select Case arg
            Case "upd"

            Case "yes"
                If PGmode = PageMode.Edit Then fdeleteall()
        End Select
    End Sub
    Protected WithEvents btnupdate As System.Web.UI.WebControls.ImageButton
    '==========================Set Message to msgbox
    Public Sub Msgbox(ByVal inmsg As String, ByVal inmode As PageMode, Optional ByVal FieldId As String = "")
        ' With a field id, the message is handed to the client's showMessage through the oname and
        ' errmsg variables; without one, it goes to the msg1 label.
        If Not FieldId = "" Then
            Dim str As String
            str = "<script language=javascript> " & vbCrLf
            str += "var oname='" & FieldId & "'" & vbCrLf
            str += "var errmsg='" & inmsg & "'" & vbCrLf
            str += "showMessage()" & vbCrLf
            str += "</script>" & vbCrLf
            Page.RegisterStartupScript("ShowMessage", str)
        Else
            msg1.Text = inmsg
        End If
        ' Mode is applied in both branches; NoSet leaves it unchanged.
        PGmode = inmode
    End Sub
    '==========================Set Buttion status
    Protected Sub do_btndis(ByVal indisstr As String)
        Dim StartScript As String
        StartScript = "<script language='javascript'>" & vbCrLf
        ' Position 1 is insert (client side), 2 update (server side), 3 delete (both btndel and
        ' btnyes), 4 grid and 6 help; position 5 is not read. Only "0" disables, and Mid past the
        ' end returns "", which enables. For example, "110001" leaves insert, update and help
        ' enabled and disables delete and grid.
        If Mid(indisstr, 1, 1) = "0" Then
            StartScript += "document.all.btninsert.disabled=true;" & vbCrLf
        Else
            StartScript += "document.all.btninsert.disabled=false;" & vbCrLf
        End If
        If Mid(indisstr, 2, 1) = "0" Then
            btnupdate.Enabled = False
        Else
            btnupdate.Enabled = True
        End If
        If Mid(indisstr, 3, 1) = "0" Then
            StartScript += "document.all.btndel.disabled=true;" & vbCrLf
            btnyes.Enabled = False
        Else
            StartScript += "document.all.btndel.disabled=false;" & vbCrLf
            btnyes.Enabled = True
        End If
        If Mid(indisstr, 4, 1) = "0" Then
            StartScript += "document.all.btngrid.disabled=true;" & vbCrLf
        Else
            StartScript += "document.all.btngrid.disabled=false;" & vbCrLf
        End If
        If Mid(indisstr, 6, 1) = "0" Then
            StartScript += "document.all.btnhelp.disabled=true;" & vbCrLf
        Else
            StartScript += "document.all.btnhelp.disabled=false;" & vbCrLf
        End If
        StartScript += "</script>" & vbCrLf
        Page.RegisterStartupScript("btnButtonsControl", StartScript)
    End Sub
    '===============================Grid
    Public Function fquery() As Collections.Specialized.NameValueCollection
        Dim arg_value As Collections.Specialized.NameValueCollection = New Collections.Specialized.NameValueCollection
        Dim fieldvalue As String
        Dim key As String
        Dim sqlwhere, keysgiven As String
        ' Every query-string key except gid, in any case, becomes an equality condition on that
        ' column.
        For Each key In Request.QueryString
            If Not LCase(key) = "gid" Then
                'a field must be a plain column name; the value (given in quotes or not) becomes a quoted literal
                If Not System.Text.RegularExpressions.Regex.IsMatch(key, "^\w+$") Then Throw New Exception(key)
                fieldvalue = Request.QueryString(key)
                keysgiven += key & "=" & fieldvalue & " and "
                ' One pair of surrounding quotes is stripped and inner quotes are doubled. For
                ' example, id='5'&name=O'Neil gives keysgiven "id='5' and name=O'Neil" and
                ' sqlwhere "id='5' and name='O''Neil'".
                If fieldvalue.StartsWith("'") And fieldvalue.EndsWith("'") And fieldvalue.Length > 1 Then fieldvalue = fieldvalue.Substring(1, fieldvalue.Length - 2)
                sqlwhere += key & "='" & Replace(fieldvalue, "'", "''") & "' and "
            End If
        Next
        ' With no keys the function returns Nothing and leaves head2body and the mode untouched.
        If Len(sqlwhere) = 0 Then Return Nothing
        ' Drops the trailing " and ", which is 5 characters.
        sqlwhere = Left(sqlwhere, Len(sqlwhere) - 5)
        'the body frames are opened with the keys as the address gave them
        head2body = Left(keysgiven, Len(keysgiven) - 5)
        Dim tablename As String
        tablename = ModularService.GetTableName(gid)

        Dim sqlstr As String = "select * from " & tablename & " Where " & sqlwhere
        Dim mdb As BaseDataProvider
        Dim dr As IDataReader
        mdb = DbSelector.GetDbClass
        dr = mdb.GetDataReader(sqlstr)
        Try

        Dim i As Integer
        Dim col As Integer
        ' Only the first row is read. If there is no row, Finally still runs, the function returns
        ' Nothing and the mode stays as it was.
        If dr.Read Then
            col = dr.FieldCount
            For i = 0 To col - 1
                ' Null columns become "" so every column of the row is still present.
                If dr.IsDBNull(i) Then
                    arg_value.Add(dr.GetName(i), "")
                Else
                    Try
                        ' Booleans become "1" or "0", byte arrays become "", dates use
                        ' "yyyy/MM/dd" with the separator forced to "/", and Guids use their
                        ' string form.
                        Select Case dr.GetFieldType(i).ToString
                            Case "System.Boolean"
                                If dr.GetValue(i) = True Then
                                    fieldvalue = "1"
                                ElseIf dr.GetValue(i) = False Then
                                    fieldvalue = "0"
                                End If
                            Case "System.Byte[]"
                                fieldvalue = ""
                            Case "System.DateTime"
                                Dim dtformat As Globalization.DateTimeFormatInfo = New Globalization.DateTimeFormatInfo
                                dtformat.DateSeparator = "/"
                                Dim fdate As Date = dr.GetDateTime(i)
                                fieldvalue = fdate.ToString("yyyy/MM/dd", dtformat)
                            Case "System.Guid"
                                Dim fguild As Guid = dr.GetGuid(i)
                                fieldvalue = fguild.ToString
                            Case Else
                                fieldvalue = dr.GetValue(i)
                        End Select
                        arg_value.Add(dr.GetName(i), fieldvalue)
                    Catch exp As InvalidCastException
                    End Try
                End If
            Next
            ' Edit mode marks that a record is loaded; fupdate and btnclick depend on it.
            PGmode = PageMode.Edit
            Return arg_value
        End If
        Finally
            ' The reader and provider are closed on every path, including the no-row and no-match
            ' cases.
            dr.Close()
            mdb.Dispose()
        End Try
    End Function

    Protected Sub fupdate()
        Dim dbservice As ModularDB = ModularService.GetDbService()
        ' An update failure shows message 0032 and stays in Edit mode.
        If PGmode = PageMode.Edit Then
            Try
                dbservice.db_Update(FormTable, gid)
                Msgbox(iMessage.GetMessage("0002", ""), PageMode.Edit)
            Catch exp As Exception
                Msgbox(iMessage.GetMessage("0032", ""), PageMode.Edit)
            End Try
        End If
        ' Checked after the Edit branch, whose Msgbox keeps Edit, so both branches never run in
        ' one call. The insert returns the new key string, the mode switches to Edit, and LoadBody
        ' points the body frames at the new record. Insert errors are not caught here.
        If PGmode = PageMode.Add Then
            head2body = dbservice.db_Insert(FormTable, gid)
            Msgbox(iMessage.GetMessage("0001", ""), PageMode.Edit)
            LoadBody()
        End If
    End Sub
    Protected Sub fdeleteall()
        Dim dbservice As ModularDB = ModularService.GetDbService()
        Dim strsql As String
        strsql = "delete from " & ModularService.GetTableName(gid) & " where " & head2body
        Try
            ' The delete works from the posted form values and gid.
            dbservice.db_Delete(Request.Form, gid)
            Msgbox("0003", PageMode.NoSet)
            ' Reopens the head form with npg=newload, which Page_Load turns into Add mode.
            Server.Transfer("headform.aspx?npg=newload&gid=" & gid)
        Catch exp As Exception
            Msgbox(exp.Message, PageMode.NoSet)
        End Try
    End Sub
    '================================================================
    Private Sub btnupdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnupdate.Click
        Dim ctl As System.Web.UI.WebControls.WebControl
        ' For each changed entry, the control is found in FormTable by id and its ivalue is set
        ' late-bound, then it is marked Firebrick with tooltip 0035 before saving.
        For Each item As String In _ValueChanged
            ctl = FormTable.FindControl(item)
            CallByName(ctl, "ivalue", CallType.Set, _ValueChanged.Item(item))
            ctl.ForeColor = Color.FromName("Firebrick")
            ctl.ToolTip = iMessage.GetMessage("0035", "")
        Next
        fupdate()
        buttonclick.Text = ""
    End Sub

    Protected WithEvents btnyes As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnno As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Panelmsg As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Carries the command "upd" or "yes" from the client; Page_Load copies it to prebtnid and
    ''' clears it.
    ''' </summary>
    Protected WithEvents buttonclick As System.Web.UI.WebControls.TextBox
    Protected WithEvents PageStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents msg1 As System.Web.UI.WebControls.Label
    Protected WithEvents btndelete As System.Web.UI.WebControls.ImageButton
End Class
