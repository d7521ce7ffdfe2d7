Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Belneren.Web
Imports Belneren.Web.Business
Imports Belneren.Web.UI.WebControls

Namespace Toolbar
    ''' <summary>
    ''' Pages as the program joins a toolbar to its panel, built in code (the hosted test site
    ''' compiles no markup): FormPage and GridPage do what INC010106f / INC010106g (014) do, on the
    ''' company table comp (011) under the test program TBT01 (its gids TBT01f / TBT01g).
    ''' </summary>
    Public Class ToolbarPageBase
        Inherits Page

        Protected Form1 As New HtmlForm
        Protected Panel1 As New iPanel

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Form1.ID = "Form1"
            Panel1.ID = "Panel1"
            Controls.Add(Form1)
        End Sub

        Protected Function Field(ByVal id As String) As iTextBox
            Dim box As New iTextBox
            box.ID = id
            Panel1.Controls.Add(box)
            Return box
        End Function
    End Class

    ''' <summary>
    ''' The company form: compid is the key.
    ''' </summary>
    Public Class FormPage
        Inherits ToolbarPageBase

        Protected WithEvents btn As New sMasterFormToolBar

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            btn.ID = "btn"
            Form1.Controls.Add(btn)
            Form1.Controls.Add(Panel1)
            For Each id As String In New String() {"compid", "shortname", "longname"}
                Field(id)
            Next
        End Sub

        Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            btn.DataContainer = Panel1
            btn.IsDisplay = False
            If Not IsPostBack Then
                btn.DataSchema = "TBT01f"
                AccessRight.SetUserRight(btn)
                If Request.QueryString("npg") <> "newload" Then
                    btn.QueryAction()
                End If
            End If
        End Sub

        Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn.ToolBarClick
            btn.BtnClick()
        End Sub
    End Class

    ''' <summary>
    ''' The company form with no ToolBarClick handler (as ACT010106f, PurchaseOrderFormPage): the
    ''' toolbar runs its own actions.
    ''' </summary>
    Public Class FormPageWithoutHandler
        Inherits ToolbarPageBase

        Protected btn As New sMasterFormToolBar

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            btn.ID = "btn"
            Form1.Controls.Add(btn)
            Form1.Controls.Add(Panel1)
            For Each id As String In New String() {"compid", "shortname", "longname"}
                Field(id)
            Next
        End Sub

        Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            btn.DataContainer = Panel1
            If Not IsPostBack Then
                btn.DataSchema = "TBT01f"
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The company list: Delete removes the ticked rows and rebinds the grid.
    ''' </summary>
    Public Class GridPage
        Inherits ToolbarPageBase

        Protected WithEvents btn As New sMasterGridToolBar
        Protected Grid1 As New System.Web.UI.WebControls.DataGrid

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            btn.ID = "btn"
            Grid1.ID = "Grid1"
            Form1.Controls.Add(btn)
            Form1.Controls.Add(Grid1)
        End Sub

        Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            If Not IsPostBack Then
                btn.DataSchema = "TBT01g"
                btn.IsDisplay = False
            End If
        End Sub

        Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn.ToolBarClick
            Dim sql As String = "select compid, 'compid='||compid as hpstr from comp where compid like '" & Request.QueryString("prefix") & "%' order by compid"
            Select Case btn.ButtonID
                Case iButtonID.ConfirmDel
                    btn.DeleteAction(Grid1, sql)
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' A form toolbar given rights without insert (ButtonsRight, as AccessRight.SetUserRight sets it).
    ''' </summary>
    Public Class RightsPage
        Inherits ToolbarPageBase

        Protected btn As New iMasterFormToolBar

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            btn.ID = "btn"
            Form1.Controls.Add(btn)
        End Sub

        Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            btn.PgMode = PageMode.Add
            btn.ButtonsRight = New Belneren.Web.Access.AccessWork(Request.QueryString("right"))
        End Sub
    End Class
End Namespace
