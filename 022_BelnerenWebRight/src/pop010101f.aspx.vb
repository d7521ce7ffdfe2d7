Imports Belneren.Web.Address
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Modular
Imports Belneren.Web.Message
Imports System.Web.UI.WebControls
Public Class POP010101f
    Inherits System.Web.UI.Page

    Protected WithEvents panel1 As iPanel
    Protected WithEvents TextValue As iTextBox
    Protected WithEvents roleid As iListBox
    Protected WithEvents empname As iTextBox
    Protected WithEvents empid As iTextBox
    Protected WithEvents userpwd As iTextBox
    Protected WithEvents btnhandle1 As btnbf
    Protected WithEvents userole As iListBox
    Dim popright As BelnerenRight = BelnerenRightDBSeletor.GetRightDB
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

    Protected Sub page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnhandle1.DataContainer = panel1
        If Not IsPostBack Then
            'Bind Data
            btnhandle1.DataSchema = "POP010101f"
            ' Modify mode takes the user from the query string and locks the id, so a save updates
            ' that same user; PGmode Edit marks update, PGmode Add marks insert.
            If Not Request.QueryString("npg") = "newload" Then ' Modify Mode
                empid.iValue = Request.QueryString("userid")
                empname.iValue = Request.QueryString("username")
                empid.ReadOnly = True
                btnhandle1.PGmode = PageMode.Edit
            Else
                ' r=1 comes from the transfer after a delete and reloads the user list frame so
                ' the deleted user disappears from it.
                If Request.QueryString("r") = "1" Then
                    Dim m_Script As String
                    m_Script = "<script language='javascript'>" & vbCrLf
                    m_Script += "parent.frames.headgrid.document.location.href='pop010101g.aspx';" & vbCrLf
                    m_Script += "</script>" & vbCrLf
                    Me.Page.RegisterStartupScript("reloadrole", m_Script)
                End If
                roleid.DataSource = popright.GetRoles()
                roleid.DataBind()
                roleid.SelectedIndex = -1
                btnhandle1.PGmode = PageMode.Add
            End If
            ' Role lists are bound only when a userid arrives with the request.
            If Request("userid") <> "" Then
                Me.BindUsers(False)
            End If
        Else
            Select Case btnhandle1.btnid
                Case ButtionID.Save
                    ' Insert or update is chosen by PGmode; success shows message 0002 in edit
                    ' mode, failure shows 0032 in new mode.
                    If btnhandle1.PGmode = PageMode.Add Then ' New mode
                        Try
                            popright.InsertUser(Me.empid.iValue, Me.empname.iValue, Me.userpwd.iValue)
                            btnhandle1.MsgBox(iMessage.GetMessage("0002"), PageMode.Edit)
                            fUpdate()
                        Catch ex As Exception
                            btnhandle1.MsgBox(iMessage.GetMessage("0032"), PageMode.Add)
                        End Try
                    ElseIf btnhandle1.PGmode = PageMode.Edit Then 'Update Mode
                        Try
                            popright.UpdateUser(Me.empid.iValue, Me.empname.iValue, Me.userpwd.iValue)
                            btnhandle1.MsgBox(iMessage.GetMessage("0002"), PageMode.Edit)
                            fUpdate()
                        Catch ex As Exception
                            btnhandle1.MsgBox(iMessage.GetMessage("0032"), PageMode.Add)
                        End Try
                    End If
                    ' The role assignment is saved with the user (a refused insert leaves the existing
                    ' user's roles alone), then the lists are rebound and the user list frame is reloaded.
                    BindUsers(True)
                Case ButtionID.ConfirmDel
                    fdel()
            End Select
        End If

    End Sub
    Private Sub BindUsers(ByVal RefreshList As Boolean)
        ' Both lists are keyed on the same user id: roleid offers roles not yet given, userole
        ' shows assigned ones, and neither keeps a selection.
        roleid.DataSource = popright.RolesNotToUser(empid.iValue)
        roleid.DataBind()
        roleid.SelectedIndex = -1
        userole.DataSource = popright.RolesToUser(empid.iValue)
        userole.DataBind()
        userole.SelectedIndex = -1
        ' The neighbouring frame must be named headgrid (as pghandle names it); the fixed key means the reload script is
        ' emitted at most once per request.
        If RefreshList Then
            Dim m_Script As String
            m_Script = "<script language='javascript'>" & vbCrLf
            m_Script += "parent.frames.headgrid.document.location.href='pop010101g.aspx';" & vbCrLf
            m_Script += "</script>" & vbCrLf
            Me.Page.RegisterStartupScript("reloadrole", m_Script)
        End If
    End Sub
    Private Sub fUpdate()
        Try
            ' A failing role update shows message 0032 instead of letting the exception escape the
            ' page.
            popright.UpdateRolesToUser(Me.empid.iValue, Me.TextValue.Text)
        Catch ex As Exception
            btnhandle1.MsgBox(iMessage.GetMessage("0032"), PageMode.Add)
        End Try
    End Sub
    Private Sub fdel()
        Try
            popright.DelUser(empid.iValue)
            ' After deleting, the form restarts in new mode with r=1 so the user list frame
            ' reloads.
            Server.Transfer("pop010101f.aspx?npg=newload&r=1")
        Catch ex As System.Threading.ThreadAbortException
            ' The transfer ends the request by aborting its thread: no failure of the delete.
            Throw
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
