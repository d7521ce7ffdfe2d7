Imports Belneren.Web.Address
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Message
Imports Belneren.Web.Modular
Imports System.Data.OracleClient
Imports System.Web
Imports System.Web.Mail

Public Class POP010102g
    Inherits System.Web.UI.Page

    Protected WithEvents ImgUser As System.Web.UI.WebControls.Image
    Protected WithEvents Grid1 As iDataGrid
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

    Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            ' Bound only on the first request; later postbacks rely on the grid's view state until
            ' a page change asks for the role list again.
            Grid1.DataSource = popright.GetRoles()
            Grid1.DataBind()
        End If
    End Sub

    Private Sub Grid1_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles Grid1.PageIndexChanged
        ' Setting the index alone does not change the rows shown, so the role list is fetched
        ' again and rebound to display the chosen page.
        Grid1.CurrentPageIndex = e.NewPageIndex
        Grid1.DataSource = popright.GetRoles()
        Grid1.DataBind()
    End Sub

End Class
