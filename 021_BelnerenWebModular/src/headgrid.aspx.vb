Imports Belneren.Web.UI.WebControls

''' <summary>
''' 通用表頭列表頁 headgrid.aspx?gid=(formtype g):apfield的查詢欄位(Hdb.GenerateInputTable)與資料列表(Hdb.GenerateGrid),
''' 列的超連結開表單頁;新增開空白表單(npg=newload)。
''' </summary>
Public Class headgrid
    Inherits System.Web.UI.Page

    Protected WithEvents InputTable As System.Web.UI.WebControls.Table
    Protected WithEvents Grid1 As iDataGrid
    Protected WithEvents btnquery As System.Web.UI.WebControls.Button
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    Protected WithEvents addnew As System.Web.UI.WebControls.HyperLink

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim gen As New Hdb
        Try
            gen.Gid = Request.QueryString("gid")
            gen.FormType = "g"
            gen.Page = Me
            gen.FormTable = InputTable
            gen.Grid = Grid1
            Dim values As New NameValueCollection(Request.QueryString)
            If IsPostBack Then values.Add(Request.Form)
            gen.RequestValue = values
            gen.GenerateInputTable()
            addnew.NavigateUrl = "headform.aspx?gid=" & HttpUtility.UrlEncode(ModularService.GetGid(gen.Pgid, "f")) & "&npg=newload"
            msg.Text = gen.GenerateGrid()
        Catch ex As Exception
            msg.Text = HttpUtility.HtmlEncode(ex.Message)
        Finally
            gen.Dispose()
        End Try
    End Sub

    Protected Sub Grid1_PageIndexChanged(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs) Handles Grid1.PageIndexChanged
        Grid1.CurrentPageIndex = e.NewPageIndex
    End Sub

End Class
