Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess

Public MustInherit Class btnbg
    Inherits System.Web.UI.UserControl
    Protected WithEvents btnyes As System.Web.UI.WebControls.ImageButton
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    Protected WithEvents buttonclick As System.Web.UI.WebControls.TextBox
    Dim _btndis As String
    '………………………………………………………………………………………………
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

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
                Case "qry"
                    Return ButtionID.Query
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
                Case "qry"
                    Return ButtionID.Query
                Case Else
                    Return ButtionID.None
            End Select
        End Get
    End Property
    Public WriteOnly Property btnEnable()
        Set(ByVal Value)
            _btndis = Value
        End Set
    End Property
    Public WriteOnly Property Message() As String
        Set(ByVal Value As String)
            msg.Text = Value
        End Set
    End Property

    Public Property DataSchema() As String
        Get
            Return CStr(ViewState("DataSchema"))
        End Get
        Set(ByVal value As String)
            ViewState("DataSchema") = Value
        End Set
    End Property
    Public ReadOnly Property ProgID() As String
        Get
            If ViewState("ProgID") = "" Then
                ViewState("ProgID") = ModularService.GetPgid(DataSchema)
            End If
            Return CStr(ViewState("ProgID"))
        End Get
    End Property
    Public ReadOnly Property Projectid() As String
        Get
            If ViewState("Projectid") = "" Then
                ViewState("Projectid") = ModularService.GetPid(ProgID)
            End If
            Return CStr(ViewState("Projectid"))
        End Get
    End Property
    Public Property GridSql() As String
        Get
            Return CStr(ViewState("GridSql"))
        End Get
        Set(ByVal value As String)
            ViewState("GridSql") = Value
        End Set
    End Property
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetUserRight()

        If buttonclick.Text <> "" Then
            ViewState("prebtnid") = buttonclick.Text
        End If
        buttonclick.Text = "" 'clear the state
    End Sub
    '================================================
    'Name : SetUserRight
    'Type : Sub
    'Purpose : to Set User Right and display/hide the buttons on toolbar 
    'Example : SetUserRight()
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    Private Sub SetUserRight()
        Dim strret As String
        If Request.QueryString("npg") = "newload" Then 'new page load,no right check
            strret = "0000"
        Else
            Dim iUserRight As New iUserRightfunctions()
            strret = iUserRight.SetUserRight("btnbg", Belneren.Web.Business.Business.Userid, ProgId, _btndis, DataSchema)
        End If
        ViewState("_arg") = strret
        do_btndis(strret)
    End Sub
    Public Sub ShowMessage(ByVal MsgNo As String, Optional ByVal otherMsg As String = "")
        msg.Text = Belneren.Web.Message.iMessage.GetMessage(MsgNo, otherMsg)
    End Sub
    '================================================
    'Name : do_btndis
    'Type : Sub
    'Purpose : used for to Set User Right 
    'Example : SetUserRight()
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    'disable the toolbar button
    Protected Sub do_btndis(ByVal indisstr As String)
        Dim JString As String

        '-新增
        If Mid(indisstr, 1, 1) = "0" Then
            JString = "document.all.btninsert.disabled=true;" & vbCrLf
        Else
            JString = "document.all.btninsert.disabled=false;" & vbCrLf
        End If
        '-修改
        If Mid(indisstr, 2, 1) = "0" Then
            JString = JString & "document.all.btnedit.disabled=true;" & vbCrLf
        Else
            JString = JString & "document.all.btnedit.disabled=false;" & vbCrLf
        End If
        '-刪除
        If Mid(indisstr, 4, 1) = "0" Then
            JString = JString & "document.all.btndel.disabled=true;" & vbCrLf
            btnyes.Enabled = False
        Else
            JString = JString & "document.all.btndel.disabled=false;" & vbCrLf
            btnyes.Enabled = True
        End If
        '-打印
        If Mid(indisstr, 5, 1) = "0" Then
            JString = JString & "document.all.btnprint.disabled=true;" & vbCrLf
        Else
            JString = JString & "document.all.btnprint.disabled=false;" & vbCrLf
        End If

        JString = "<script language='javascript'>" & vbCrLf & JString & vbCrLf & "</script>" & vbCrLf
        Page.RegisterStartupScript("btnDisable", JString)
    End Sub
    '================================================
    'Name : fdelete
    'Type : Sub
    'Purpose : Delete the selected records
    'Example : btnclick
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    Public Sub fdelete(ByVal Grid As DataGrid, Optional ByVal _GridSql As String = "")
        If _GridSql = "" Then _GridSql = GridSql
        Dim oSqlString, strrec As String
        Dim odb As BaseDataProvider = DBSelector.GetDbClass()

        If IsPostBack And Request("delrecord") <> "" And btnid = ButtionId.ConfirmDel Then
            Dim strarray() As String = Split(Request("delRecord"), ",")
            For Each strrec In strarray
                Try
                    oSqlString = "delete from " & ModularService.GETTablename(DataSchema) _
                        & " where " & BuildDeleteWhere(strrec)
                    odb.ExecuteSQL(oSqlString)
                Catch ex As Exception
                    Dim strError As Exception = ex.InnerException
                    msg.Text = "Sql:" & ex.Message & "<br>Err:" & If(strError Is Nothing, "", strError.Message) & "<br>删除被终止！"
                    Exit For
                End Try
            Next
            BindGrid(Grid, _GridSql)
        End If
    End Sub
    'build the where clause from "field=value&field=value"; a field must be a plain column name
    Private Function BuildDeleteWhere(ByVal strrec As String) As String
        Dim parts() As String = Split(Trim(strrec), "&")
        Dim i, pos As Integer
        For i = 0 To parts.Length - 1
            pos = InStr(parts(i), "=")
            If pos = 0 OrElse Not System.Text.RegularExpressions.Regex.IsMatch(Trim(Left(parts(i), pos - 1)), "^\w+$") Then
                Throw New Exception("delRecord")
            End If
            parts(i) = Trim(Left(parts(i), pos - 1)) & "='" & Replace(Mid(parts(i), pos + 1), "'", "''") & "'"
        Next
        Return Join(parts, " and ")
    End Function
    '================================================
    'Name : BindGrid
    'Type : Sub
    'Purpose : Select following records by sql string to bind the  DataGrid
    'Example : btnclick
    'System : Project Receipts Processing(B3000)
    'Return : NA
    'Date : 14/12/2006
    'History : [Date] : [Maintainer] : [Description]
    '================================================
    Public Sub BindGrid(ByVal Grid As DataGrid, Optional ByVal _GridSql As String = "")
        If _GridSql = "" Then _GridSql = GridSql
        Grid.CurrentPageIndex = 0

        Dim odb As BaseDataProvider = DBSelector.GetDbClass()
        Grid.DataSource = odb.GetDataView(_GridSql) '入参为实际的SQL语句
        Grid.DataBind()
        odb.DisConnect()
    End Sub
End Class
