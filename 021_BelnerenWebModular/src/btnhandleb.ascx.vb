Imports System.Globalization
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess

Public MustInherit Class btnhandleb
    Inherits System.Web.UI.UserControl


#Region "     properties declare"

    '初始状态的各按扭状态
#Region "properties for Pagestate"
    Protected _btndis As String
    Protected ls_servername As String
    Protected ls_dbname As String

#End Region
    Private _pgmode As PageMode


#Region "     parameter for Body Info"
    Private _FormTable As Table                             'Maintable for for page 
    Private _ValueChanged As Specialized.NameValueCollection   'store valuechanged info

#End Region


    '================================================
    'Name : prebtnid
    'Type : ReadOnly Property
    'Purpose : toolbar 
    'Example : switch (prebtnid)
    'System : Project Receipts Processing(B3000)
    'Return : ButtionId
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    Public ReadOnly Property prebtnid() As ButtionID
        Get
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
    '================================================
    'Name : toolbarbutton
    'Type : ReadOnly Property
    'Purpose : toolbar 
    'Example : switch (btnid)
    'System : Project Receipts Processing(B3000)
    'Return : ButtionId
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]                           
    Public ReadOnly Property btnid() As ButtionID
        Get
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
    '================================================
    'Name : pid
    'Type : ReadOnly Property
    'Purpose : to obtain the projectid of current frame 
    'Example : pid
    'System : Project Receipts Processing(B3000)
    'Return : String
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]                           
    Public ReadOnly Property pid() As String
        Get
            If ViewState("pid") = "" Then
                ViewState("pid") = ModularService.GetPid(pgid)
            End If
            Return CStr(ViewState("pid"))
        End Get
    End Property
    '================================================
    'Name : pgid
    'Type : ReadOnly Property
    'Purpose : to obtain the pageid of current frame 
    'Example : pgid
    'System : Project Receipts Processing(B3000)
    'Return : String
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    Public ReadOnly Property pgid() As String
        Get
            If ViewState("pgid") = "" Then
                ViewState("pgid") = ModularService.GetPgid(gid)
            End If
            Return CStr(ViewState("pgid"))
        End Get
    End Property
    Public Property gid() As String
        Get
            Return CStr(ViewState("gid"))
        End Get
        Set(ByVal Value As String)
            ViewState("gid") = Value
        End Set
    End Property

    '================================================
    'Name : Page State
    'Type : Property
    'Purpose : display the page status(Add/Edit/Del/Audit/UnAudit)
    'Example : PageState
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    Public Property PGmode() As PageMode
        Get
            PGmode = ViewState("mode")
        End Get

        Set(ByVal Value As PageMode)
            If Value <> PageMode.NoSet Then
                ViewState("mode") = Value
            End If
        End Set
    End Property
    '================================================
    'Name : Where Condition of Query
    'Type : Property
    'Purpose : History of search condition
    'Example : WhereString
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]


    Public Property WhereString() As String
        Get
            WhereString = ViewState("wherestring")
        End Get
        Set(ByVal Value As String)
            ViewState("wherestring") = Value
        End Set
    End Property

    Public Property FormTable() As Table
        Get
            Return _FormTable
        End Get
        Set(ByVal Value As Table)
            _FormTable = Value
        End Set
    End Property
    Public WriteOnly Property ValueChanged() As Specialized.NameValueCollection
        Set(ByVal Value As Specialized.NameValueCollection)
            _ValueChanged = Value
        End Set
    End Property
#End Region

    '<SPC>
#Region " Web Form Designer Generated Code "

    '<Web Form Designer> DO NOT EDIT THE FOLLOWING SECTION!
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    '</SPC>

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '当页面第一次打开的初始化操作

        If Not IsPostBack Then
            SetUserRight()
        Else
            do_btndis(ViewState("_arg"))
        End If

        If Not buttonclick.Text = "" Then
            ViewState("prebtnid") = buttonclick.Text
        End If
        buttonclick.Text = "" 'clear the state

        If Request("npg") = "newload" Then
        Else
            Dim JBuffer As String
            JBuffer = "<script languge='javascript'>" & vbCrLf
            JBuffer = JBuffer & "parent.bodyformDiv.style.display='block';" & vbCrLf
            JBuffer = JBuffer & "parent.bodygridDiv.style.display='none';" & vbCrLf
            JBuffer = JBuffer & "FocusOnPageLoad();" & vbCrLf

            JBuffer = JBuffer & "</script>" & vbCrLf
            Page.RegisterStartupScript("ShowBodyForm", JBuffer)
        End If
        If Request("npg") = "newload" And Not IsPostBack Then 'new page Load
            PGmode = PageMode.Add
        End If
    End Sub

    '================================================
    'Name : setuserright
    'Type : Sub
    'Purpose : to set right od current logon user
    'Example : setuserright()
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    Private Sub SetUserRight()

        Dim iUserRight As New iUserRightFunctions()
        Dim strret As String
        strret = iUserRight.SetUserRight("btnhandleb", Belneren.Web.Business.Business.Userid, pgid, _btndis, gid)
        ViewState("_arg") = strret
        do_btndis(strret)

    End Sub
    '================================================
    'Name : btnclick
    'Type : Sub
    'Purpose : trigger button click event
    'Example : btnclick
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    Public Sub btnclick()
        Dim clickCode As String = buttonclick.Text
        Select Case clickCode
            Case "upd"
            Case "yes"
                fdeleteall()
        End Select

    End Sub


    '================================================
    'Name : msgbox
    'Type : Sub
    'Purpose : show messages when occur any problem
    'Example : msgbox("00001",4)--adding success
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    'display message & page state after button click
    Public Sub Msgbox(ByVal inmsg As String, ByVal inmode As PageMode, Optional ByVal FieldId As String = "")
        If FieldId <> "" Then
            Dim JString As String
            JString = "<script language=javascript> " & vbCrLf
            JString = JString & "var oname='" & fieldId & "'" & vbCrLf
            JString = JString & "var errmsg='" & inmsg & "'" & vbCrLf
            JString = JString & "showMessage()" & vbCrLf
            JString = JString & "</script>" & vbCrLf
            Page.RegisterStartupScript("ShowMessage", JString)
        Else
            'display message
            msg1.Text = inmsg
        End If
        'set page mode
        PGmode = inmode
    End Sub
    '================================================
    'Name : do_btndis
    'Type : Sub
    'Purpose : disable the toolbar button
    'Example : do_btndis
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    Protected Sub do_btndis(ByVal indisstr As String)
        Dim JString As String

        '-新增(btninsert)
        If Mid(indisstr, 1, 1) = "0" Then
            JString = "document.all.btninsert.disabled=true;" & vbCrLf
        Else
            JString = "document.all.btninsert.disabled=false;" & vbCrLf
        End If
        '-修改(btnupdate)
        If Mid(indisstr, 2, 1) = "0" Then
            btnupdate.Enabled = False
        Else
            btnupdate.Enabled = True
        End If
        '-刪除(btndel)
        If Mid(indisstr, 3, 1) = "0" Then
            JString = JString & "document.all.btndel.disabled=true;" & vbCrLf
            btnyes.Enabled = False
        Else
            JString = JString & "document.all.btndel.disabled=false;" & vbCrLf
            btnyes.Enabled = True
        End If
        '-一覧(菜单Bar颗粒化器但在Grid中要用到该button所以控制权不能放在UserControl中)(btngrid)
        If Mid(indisstr, 4, 1) = "0" Then
            JString = JString & "document.all.btngrid.disabled=true;" & vbCrLf
        Else
            JString = JString & "document.all.btngrid.disabled=false;" & vbCrLf
        End If

        JString = "<script language='javascript'>" & vbCrLf & JString & vbCrLf & "</script>" & vbCrLf
        Page.RegisterStartupScript("btnButtonsControl", JString)
    End Sub
    Function fquery() As Specialized.NameValueCollection
        Dim tbname, rowstring As String
        Dim rowcnt As Integer
        Dim drw As IDataReader  '与sqlclient绑定
        Dim iSpace As Integer

        For Each filedv As String In Request.QueryString.Keys
            If LCase(filedv) <> "gid" Then
                'a field must be a plain column name; the value (given in quotes or not) becomes a quoted literal
                If Not System.Text.RegularExpressions.Regex.IsMatch(filedv, "^\w+$") Then Throw New Exception(filedv)
                Dim keyvalue As String = Request.QueryString(filedv)
                If keyvalue.StartsWith("'") And keyvalue.EndsWith("'") And keyvalue.Length > 1 Then keyvalue = keyvalue.Substring(1, keyvalue.Length - 2)
                WhereString = WhereString & filedv & "='" & Replace(keyvalue, "'", "''") & "' and "
            End If
        Next
        If WhereString = "" Then Return Nothing
        WhereString = Left(WhereString, Len(WhereString) - 5)

        WhereString = WhereString
        tbname = ModularService.GetTableName(gid)
        Dim odb As BaseDataProvider = DBSelector.GetDbClass()
        fquery = New Specialized.NameValueCollection
        Dim strrec As String = "select * from " & tbname & " Where " & WhereString
        Try
        drw = odb.GetDataReader(strrec)
        If drw.Read Then
            rowcnt = drw.FieldCount  ' record field count
            For iSpace = 0 To rowcnt - 1 'build dic key and value
                If drw.IsDBNull(iSpace) Then
                    fquery.Add(drw.GetName(iSpace), "")
                Else
                    Try
                        Dim md1 As String = drw.GetFieldType(iSpace).ToString 'convert to string type
                        If md1 = "System.Boolean" Then
                            If drw.GetValue(iSpace) = True Then
                                rowstring = "1"
                            ElseIf drw.GetValue(iSpace) = False Then
                                rowstring = "0"
                            End If
                        ElseIf md1 = "System.Byte[]" Then ''image的类型 加标记
                            rowstring = ""
                        ElseIf md1 = "System.DateTime" Then
                            Dim tm1 As Date
                            Dim dtFmt As New DateTimeFormatInfo
                            dtFmt.DateSeparator = "/"
                            tm1 = drw.GetDateTime(iSpace)
                            rowstring = tm1.ToString("yyyy/MM/dd", dtFmt)
                        ElseIf md1 = "System.Guid" Then
                            Dim tm1 As Guid
                            tm1 = drw.GetGuid(iSpace)
                            rowstring = tm1.ToString
                        Else
                            rowstring = CStr(drw.GetValue(iSpace))
                        End If
                        fquery.Add(drw.GetName(iSpace), rowstring)
                    Catch ex As InvalidCastException
                    End Try
                End If

            Next
        End If
        Finally
            If drw IsNot Nothing Then drw.Close()
            odb.Dispose()
        End Try
        PGmode = PageMode.Edit

        Return fquery
    End Function

    Protected Sub fupdate()
        Dim ModularDB As ModularDB = ModularService.GetDbService
        If PGmode = PageMode.Edit Then
            Try
                ModularDB.db_Update(_FormTable, gid)
                msgbox(message.iMessage.GetMessage("0002"), PGmode)
            Catch ex As Exception
                msgbox(message.iMessage.GetMessage("0032"), PageMode.Edit)
            End Try
        End If

        If PGmode = PageMode.Add Then
            Try
                WhereString = ModularDB.db_Insert(_FormTable, gid)
                msgbox(message.iMessage.GetMessage("0001"), PageMode.Edit)
            Catch ex As Exception
                msgbox(message.iMessage.GetMessage("0032"), PageMode.Add)
            End Try
        End If

    End Sub
    Protected Sub fdeleteall()
        Dim odb As BaseDataProvider = DBSelector.GetDbClass()
        Dim delstring As String
        delstring = "delete from " & ModularService.GETTablename(gid) & " where " & WhereString

        Try
            odb.ExecuteSQL(delstring)
            msgbox("0003", PageMode.NoSet)
            If Request.QueryString("npg") = "newload" Then
                Server.Transfer("bodyform.aspx?" & Request.QueryString().ToString)
            Else
                Server.Transfer("bodyform.aspx?npg=newload&" & Request.QueryString().ToString)
            End If
        Catch ex As SqlClient.SqlException
            msgbox(ex.Message, PageMode.NoSet)
            Exit Sub
        Finally
            odb.Dispose()
        End Try
    End Sub

    Private Sub btnupdate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnupdate.Click

        Dim ControlCase As System.Web.UI.WebControls.WebControl
        For Each id As String In _ValueChanged
            ControlCase = FormTable.FindControl(id)
            CallByName(ControlCase, "ivalue", CallType.Set, _ValueChanged.Item(id))
            ControlCase.ForeColor = Drawing.Color.FromName("Firebrick")
            ControlCase.ToolTip = Message.iMessage.GetMessage("0035")
        Next
        fupdate()
        buttonclick.Text = ""  'clean the state
    End Sub

End Class
