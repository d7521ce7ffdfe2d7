Imports Belneren.Web.UI.WebControls

''' <summary>
''' 通用列表頁 headgrid.aspx?gid=(formtype g)、bodygrid.aspx?gid=(formtype bg,網址帶表頭主鍵):apfield的查詢欄位(Hdb.GenerateInputTable)與資料列表(Hdb.GenerateGrid),
''' 列的超連結開表單頁;新增開空白表單(npg=newload)。
''' </summary>
Public Class headgrid
    Inherits System.Web.UI.Page

    Protected WithEvents InputTable As System.Web.UI.WebControls.Table
    Protected WithEvents Grid1 As iDataGrid
    Protected WithEvents btnquery As System.Web.UI.WebControls.Button
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    Protected WithEvents addnew As System.Web.UI.WebControls.HyperLink

    ''' <summary>
    ''' Held in a field so Grid1_PageIndexChanged, raised after Load, reuses the generator Page_Load
    ''' configured; Page_Unload disposes it.
    ''' </summary>
    Private gen As Hdb

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gen = New Hdb
        Try
            gen.Gid = Request.QueryString("gid")
            gen.FormType = ModularService.GetFormType(gen.Gid)
            gen.Page = Me
            gen.FormTable = InputTable
            gen.Grid = Grid1
            ' A copy of the query string, with the posted form appended on postbacks; a key found
            ' in both holds both values.
            Dim values As New NameValueCollection(Request.QueryString)
            If IsPostBack Then values.Add(Request.Form)
            gen.RequestValue = values
            gen.GenerateInputTable()
            '查詢欄位另起RequestValue,表身列表再帶上網址的表頭主鍵
            If gen.FormType = "bg" Then gen.RequestValue.Add(Request.QueryString)
            '表身列表(bg)的新增開表身單筆(bf),帶上網址的表頭主鍵;程式沒有單筆頁時沒有新增
            Dim forms As List(Of String) = ModularService.GetGids(gen.Pgid, IIf(gen.FormType = "bg", "bf", "f"))
            ' A program without a single-record page gets no add link; when there are several,
            ' only the first gid is used.
            addnew.Visible = forms.Count > 0
            If forms.Count > 0 And gen.FormType = "bg" Then
                ' A body grid's add link opens the bodyform frame blank, carrying the head keys
                ' taken from this page's URL.
                addnew.NavigateUrl = "bodyform.aspx?gid=" & HttpUtility.UrlEncode(forms(0)) & "&npg=newload" & ParentKeys()
                addnew.Target = "bodyform"
            ElseIf forms.Count > 0 Then
                addnew.NavigateUrl = "headform.aspx?gid=" & HttpUtility.UrlEncode(forms(0)) & "&npg=newload"
            End If
            '表身列表依網址的表頭主鍵列出,容器剛開啟(還沒有表頭)時不列
            If gen.FormType <> "bg" Or ParentKeys() <> "" Then msg.Text = gen.GenerateGrid()
        Catch ex As Exception
            msg.Text = HttpUtility.HtmlEncode(ex.Message)
        End Try
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        ' Checked because gen is assigned only once Page_Load has run.
        If gen IsNot Nothing Then gen.Dispose()
    End Sub

    ''' <summary>
    ''' 網址上gid以外的表頭主鍵(&amp;key='v')
    ''' </summary>
    Private Function ParentKeys() As String
        ' Every query key except gid, in any letter case, and except nameless values is passed on
        ' with its value URL-encoded; other keys such as npg pass on too, and an empty result
        ' means no head keys.
        Dim s As String = ""
        For Each k As String In Request.QueryString.AllKeys
            If k IsNot Nothing AndAlso LCase(k) <> "gid" Then s &= "&" & k & "=" & HttpUtility.UrlEncode(Request.QueryString(k))
        Next
        Return s
    End Function

    Protected Sub Grid1_PageIndexChanged(ByVal source As Object, ByVal e As DataGridPageChangedEventArgs) Handles Grid1.PageIndexChanged
        '換頁後以同樣的查詢條件重新產生列表
        Grid1.CurrentPageIndex = e.NewPageIndex
        ' Page_Load has already generated the grid for this request, so its columns are cleared
        ' before generating again for the new page index with the same request values.
        Grid1.Columns.Clear()
        Try
            msg.Text = gen.GenerateGrid()
        Catch ex As Exception
            msg.Text = HttpUtility.HtmlEncode(ex.Message)
        End Try
    End Sub

End Class
