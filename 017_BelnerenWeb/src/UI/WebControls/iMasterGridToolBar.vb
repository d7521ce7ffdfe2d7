Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Namespace UI.WebControls

    ''' <summary>
    ''' 主檔清單工具列: 查詢由頁面處理; DeleteAction 刪除清單中勾選(delRecord)的資料後重新繫結
    ''' </summary>
    Public Class iMasterGridToolBar
        Inherits iToolBar

        ''' <summary>
        ''' The getter reads through GetFlag with the same "_IsQuery" key that the setter writes to
        ''' ViewState, so the flag survives postbacks. PreRender passes it to the "Query" item.
        ''' </summary>
        <Category("AccessRight")> _
        Public Property IsQuery() As Boolean
            Get
                Return GetFlag("_IsQuery")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsQuery") = value
            End Set
        End Property

        ''' <summary>
        ''' IsDelete is stored under "_IsDelete" in the same way as IsQuery, and PreRender uses it
        ''' to enable the "Del" item.
        ''' </summary>
        <Category("AccessRight")> _
        Public Property IsDelete() As Boolean
            Get
                Return GetFlag("_IsDelete")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsDelete") = value
            End Set
        End Property

        ''' <summary>
        ''' Only RightString is kept in ViewState, and each read builds a new AccessWork from it, so
        ''' changes made to a returned object are lost unless it is assigned back. The setter reads
        ''' value's members, so it expects a non-Nothing AccessWork. It also overwrites IsQuery and
        ''' IsDelete.
        ''' </summary>
        <Browsable(False)> _
        Public Overridable Property ButtonsRight() As Belneren.Web.Access.AccessWork
            Get
                If ViewState("_ButtonsRight") Is Nothing Then Return Nothing
                Return New Belneren.Web.Access.AccessWork(ViewState("_ButtonsRight"))
            End Get
            Set(ByVal value As Belneren.Web.Access.AccessWork)
                ViewState("_ButtonsRight") = value.RightString
                IsQuery = value.IsQuery
                IsDelete = value.IsDelete
            End Set
        End Property

        ''' <summary>
        ''' The items are added to mItems in this order: query, delete, help, close.
        ''' </summary>
        Private Sub iMasterGridToolBar_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
            mItems.Add(NewItem(New ItemQuery))
            mItems.Add(NewItem(New ItemDelete))
            mItems.Add(New ItemHelp)
            mItems.Add(New ItemClose)
        End Sub

        ''' <summary>
        ''' Enabling happens at PreRender, so flags set during Load or a click handler in the same
        ''' request still count.
        ''' </summary>
        Private Sub iMasterGridToolBar_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
            SetItemEnabled("Query", IsQuery)
            SetItemEnabled("Del", IsDelete)
        End Sub

        ''' <summary>
        ''' 刪除勾選的資料: delRecord 為逗號分隔的 "k1=v1&amp;k2=v2" 主鍵值(刪除前後執行 DataSchema 的 bd/ad 行為), 刪除後以 sql 重新繫結 Grid
        ''' </summary>
        Public Sub DeleteAction(ByVal Grid As DataGrid, ByVal sql As String)
            ' Request searches the query string, form, cookies and server variables. When the
            ' field is absent, Nothing <> "" is False in VB, so nothing is deleted, but the grid
            ' is still rebound.
            Dim delRecord As String = HttpContext.Current.Request("delRecord")
            If delRecord <> "" Then
                Dim TableName As String = ModularService.GetTableName(DataSchema)
                Dim dbProcess As BaseDataProcess = DbSelector.GetDbProcess()
                ' For example, "id=1&co=A,id=2&co=B," gives two records. The empty piece after the
                ' trailing comma is skipped by the Trim check.
                For Each strrec As String In Split(delRecord, ",")
                    If Trim(strrec) <> "" Then
                        Dim keys As New NameValueCollection
                        For Each pair As String In Split(Trim(strrec), "&")
                            ' The limit of 2 keeps any later '=' inside the value. A pair without
                            ' '=' is dropped. Only the value is URL-decoded; the key is not.
                            Dim kv() As String = Split(pair, "=", 2)
                            If kv.Length = 2 Then keys.Add(kv(0), HttpUtility.UrlDecode(kv(1)))
                        Next
                        ' The first failed delete shows its message and stops the loop. Records
                        ' already deleted stay deleted, and the grid is still rebound.
                        Try
                            dbProcess.NV_Delete(keys, TableName, DataSchema)
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            Exit For
                        End Try
                    End If
                Next
            End If
            BindGrid(Grid, sql)
        End Sub

        ''' <summary>
        ''' 以 sql 繫結 Grid, 保留目前頁次(超過最後一頁時移到最後一頁)
        ''' </summary>
        Protected Sub BindGrid(ByVal Grid As DataGrid, ByVal sql As String)
            Dim dp As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Dim view As System.Data.DataView = dp.GetDataView(sql)
                If Grid.AllowPaging AndAlso Grid.PageSize > 0 Then
                    ' This is floating division. For example, 41 rows with PageSize 20 gives
                    ' Ceiling(2.05) = 3 pages, so an index of 3 moves to 2. Zero rows still count
                    ' as one page, so the index becomes 0.
                    Dim pages As Integer = Math.Max(1, CInt(Math.Ceiling(view.Count / Grid.PageSize)))
                    If Grid.CurrentPageIndex >= pages Then Grid.CurrentPageIndex = pages - 1
                End If
                Grid.DataSource = view
                Grid.DataBind()
            Finally
                ' This runs in Finally, so the provider is disconnected even when GetDataView or
                ' DataBind throws.
                dp.Disconnect()
            End Try
        End Sub

    End Class

End Namespace
