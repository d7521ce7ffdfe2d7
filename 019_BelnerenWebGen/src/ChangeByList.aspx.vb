Imports Belneren.Web.UI
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Drawing
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess
Imports System.Web.UI.WebControls
Imports System.Collections.Specialized
Partial Class ChangeByList
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Maps stored default-value codes to display labels; it is filled in Page_Load before DataBind
    ''' so that ItemDataBound can look codes up during the same request.
    ''' </summary>
    Dim NV As NameValueCollection
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then

            ' Only columns 0, 1, 2 and 4 get localized headers here; the other columns keep the
            ' headers the grid already has.
            grid1.Columns(0).HeaderText = iMessage.GetString("gen01fieldg_fid")
            grid1.Columns(1).HeaderText = iMessage.GetString("gen01fieldg_fname")
            grid1.Columns(2).HeaderText = iMessage.GetString("gen01fieldf_codedf")
            grid1.Columns(4).HeaderText = iMessage.GetString("gen01fieldg_codedf")

            NV = New NameValueCollection
            NV.Add("01", "Session")
            NV.Add("02", "Table")
            NV.Add("03", "ThisDay")
            NV.Add("07", "ThisTime")
            NV.Add("04", "ThisMonth")
            NV.Add("05", "ThisYear")
            NV.Add("06", "Maximum")
            NV.Add("dc", "Constant")
            NV.Add("dh", "AutoId")
            NV.Add("dq", "AutoId(SQL)")
            NV.Add("ds", "SQL")


            Dim fid As String = Request.QueryString("fid")
            Dim gid As String = Request.QueryString("gid")
            Dim tbname As String = Request.QueryString("tbname")
            Dim changeby As String = Request.QueryString("changeby")
            ' Example: gid "a'b", changeby "ids", fid "12" gives gid='a''b' and [ids] like
            ' '%12,%', which matches rows whose column holds "12," anywhere, such as "5,12,".
            Dim Strwhere As String = "gid='" + Replace(gid, "'", "''") + "' and " + QuoteColumnName(changeby) + " like '%" + Replace(fid, "'", "''") + ",%'"




            ' The table name comes straight from the query string and is passed on unchanged.
            grid1.DataSource = iXmlProvider.GetDataView(tbname, Strwhere)

            grid1.DataBind()
        End If
    End Sub


    ''' <summary>
    ''' Wraps the name in brackets, doubling backslashes and putting a backslash before each ']';
    ''' "a]b" becomes "[a\]b]", and Nothing becomes "[]".
    ''' </summary>
    Private Shared Function QuoteColumnName(ByVal name As String) As String
        If name Is Nothing Then name = ""
        Return "[" + name.Replace("\", "\\").Replace("]", "\]") + "]"
    End Function

    Private Sub grid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles grid1.ItemDataBound
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            If Request.QueryString("changeby") = "changebyg" Then
                ' A code with no entry in NV yields Nothing, so the cell ends up blank.
                e.Item.Cells(2).Text = NV.Item(e.Item.DataItem("codedfg"))
                e.Item.Cells(3).Text = e.Item.DataItem("changebyg")
                e.Item.Cells(4).Text = e.Item.DataItem("definedfg")
                e.Item.Cells(5).Text = e.Item.DataItem("insertdf")
                e.Item.Cells(6).Text = e.Item.DataItem("updatedf")
                e.Item.Cells(7).Text = e.Item.DataItem("alwaysdf")
            Else
                ' Other changeby values fill only the code label cell, leaving cells 3 to 7 as
                ' bound.
                e.Item.Cells(2).Text = NV.Item(e.Item.DataItem("codedf"))
            End If

        End If
    End Sub
End Class
