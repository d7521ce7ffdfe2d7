Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Modular
Imports Belneren.Web.Message
Imports Belneren.Web.Address
Imports System.Data.OracleClient
Imports System.Web
Imports System.Web.Mail
Imports System.Collections.CollectionBase

Public Class POP010102f
    Inherits System.Web.UI.Page

    Protected WithEvents btnhandle1 As btnbf
    Protected WithEvents RoleID As iTextBox
    Protected WithEvents RoleName As iTextBox
    Protected WithEvents panel1 As iPanel
    Protected WithEvents userid As iListBox
    Protected WithEvents empid As iListBox
    Protected WithEvents TextValue As iTextBox
    Dim popright As BelnerenRight = BelnerenRightDBSeletor.GetRightDB

    Public Sub New()
        MyBase.New()
    End Sub

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Protected Sub page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set on every request, before btnClick runs on postback, so the button handler always has
        ' the panel to work with.
        btnhandle1.DataContainer = panel1
        If Not IsPostBack Then
            btnhandle1.DataSchema = "POP010102f"
            ' Except in new mode (npg=newload), fQuery loads the stored record; in new mode the
            ' available list is filled with every user and nothing is preselected.
            If Not Request.QueryString("npg") = "newload" Then
                btnhandle1.fQuery()
            Else
                empid.DataSource = popright.GetUsers()
                empid.DataBind()
                empid.SelectedIndex = -1
            End If
            ' The membership lists are bound only when a RoleID arrives with the request.
            If Request("RoleID") <> "" Then
                BindUsers(False)
            End If
        Else
            btnhandle1.btnClick()
            Select Case (btnhandle1.Btnid)
                Case ButtionID.Save
                    ' The membership is saved when the role was (a refused insert stays in Add and leaves
                    ' the existing role's members alone), then both lists are reloaded from the database.
                    If btnhandle1.PGmode = PageMode.Edit Then fupdate()
                    BindUsers(True)
            End Select
        End If

    End Sub
    Private Sub BindUsers(ByVal RefreshList As Boolean)
        ' Both lists are keyed on the same RoleID: empid offers users outside the role, userid
        ' shows its members, and neither keeps a selection.
        empid.DataSource = popright.UsersNotInRole(Me.RoleID.iValue)
        empid.DataBind()
        empid.SelectedIndex = -1
        userid.DataSource = popright.UsersInRole(Me.RoleID.iValue)
        userid.DataBind()
        userid.SelectedIndex = -1
        If RefreshList Then
            Dim m_Script As String
            m_Script = "<script language='javascript'>" & vbCrLf
            m_Script += "parent.frames.headgrid.document.location.href='pop010102g.aspx';" & vbCrLf
            m_Script += "</script>" & vbCrLf
            ' The neighbouring frame must be named headgrid (as pghandle names it); the fixed key means the reload
            ' script is emitted at most once per request.
            Me.Page.RegisterStartupScript("reloadrole", m_Script)
        End If
    End Sub
    Private Sub fupdate()
        Try
            ' A failing update shows message 0032 instead of letting the exception escape the
            ' page.
            popright.UpdateUsersInRole(Me.RoleID.iValue, Me.TextValue.Text)
        Catch ex As Exception
            btnhandle1.MsgBox(iMessage.GetMessage("0032"), PageMode.Add)
        End Try
    End Sub
    Private Sub Page_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' A new instance is created with each page object and released here when the page is
        ' disposed.
        popright.Dispose()
    End Sub
   
End Class
