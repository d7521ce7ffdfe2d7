Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

''' <summary>
''' 通用單筆頁 headform.aspx?gid=(formtype f;Nheadform、NEditform、NTabPageFormMul、NTabPageFormSgl、bodyform3、Nbodyform3同此頁,頁籤由apmodelgtab):npg=newload為新增,&lt;key&gt;='&lt;v&gt;'為讀出該筆修改;
''' 表單由Hdb.GenerateFormTable產生,存檔與刪除經DbSelector.GetDbProcess(db_Insert/db_Update/db_Delete)。
''' </summary>
Public Class headform
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled with input controls by Hdb.GenerateFormTable on every request, postbacks included,
    ''' and handed as a whole to db_Insert or db_Update on save, so the controls exist again before
    ''' btnupdate_Click runs.
    ''' </summary>
    Protected WithEvents FormTable As System.Web.UI.WebControls.Table
    Protected WithEvents btnupdate As System.Web.UI.WebControls.Button
    Protected WithEvents btndelete As System.Web.UI.WebControls.Button
    Protected WithEvents msg As System.Web.UI.WebControls.Label
    Protected WithEvents addnew As System.Web.UI.WebControls.HyperLink

    Private ReadOnly Property Gid() As String
        Get
            Return Request.QueryString("gid")
        End Get
    End Property

    ''' <summary>
    ''' Kept in ViewState so the mode chosen on first display survives postbacks; Add is returned
    ''' while nothing has been stored yet.
    ''' </summary>
    Private Property PGmode() As PageMode
        Get
            If ViewState("PGmode") Is Nothing Then Return PageMode.Add
            Return ViewState("PGmode")
        End Get
        Set(ByVal value As PageMode)
            ViewState("PGmode") = value
        End Set
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim values As NameValueCollection = Nothing
        ' A submit button's name is posted only when that button was clicked, so btnid becomes
        ' Save just for a postback from btnupdate; any other postback leaves None.
        Dim btnid As ButtionID = ButtionID.None
        ' Points back to this same page and gid with npg=newload, which opens a blank record in
        ' Add mode.
        addnew.NavigateUrl = IO.Path.GetFileName(Request.Path) & "?gid=" & HttpUtility.UrlEncode(Gid) & "&npg=newload"
        Try
            ' A postback rebuilds the form from the posted values and keeps the stored mode;
            ' npg=newload starts Add mode with the query string values; otherwise the record is
            ' looked up by the key in the URL.
            If IsPostBack Then
                values = Request.Form
                If Request.Form(btnupdate.UniqueID) IsNot Nothing Then btnid = ButtionID.Save
            ElseIf Request.QueryString("npg") = "newload" Then
                PGmode = PageMode.Add
                values = Request.QueryString
            Else
                values = fquery()
                ' For example ?gid=X&id='A1' that finds a row gives Edit with that row's values; a
                ' missing key or no such row gives Add with an empty collection.
                PGmode = IIf(values Is Nothing, PageMode.Add, PageMode.Edit)
                If values Is Nothing Then values = New NameValueCollection
            End If
            Dim gen As New Hdb
            gen.Gid = Gid
            gen.FormType = ModularService.GetFormType(Gid)
            gen.Page = Me
            gen.FormTable = FormTable
            gen.GenerateFormTable(values, PGmode, Not IsPostBack, btnid)
            ' The generator is disposed only when the page unloads, after the click handlers and
            ' rendering have run.
            AddHandler Unload, Sub() gen.Dispose()
            ' Body frames are reloaded here only on the first display of an existing record; after
            ' a save btnupdate_Click reloads them.
            If Not IsPostBack And PGmode = PageMode.Edit Then LoadBody(values)
        Catch ex As Exception
            msg.Text = HttpUtility.HtmlEncode(ex.Message)
        End Try
        ' Set outside the Try so the delete button follows the mode even when building the form
        ' failed.
        btndelete.Visible = (PGmode = PageMode.Edit)
    End Sub

    ''' <summary>
    ''' 依網址的主鍵條件(已加引號的值)讀出該筆
    ''' </summary>
    Private Function fquery() As NameValueCollection
        ' Builds one equality per primary key column from same-named query values and returns the
        ' first matching row as column name to string value.
        Dim TableName As String = ModularService.GetTableName(Gid)
        Dim db As BaseDataProvider = DbSelector.GetDbClass
        Try
            Dim where As String = ""
            For Each dc As DataColumn In db.GetDataTableSchemaOnly(TableName).PrimaryKey
                Dim v As String = Request.QueryString(dc.ColumnName)
                ' Any key column missing from the URL means no lookup, so the page falls back to
                ' Add mode.
                If v Is Nothing Then Return Nothing
                ' One pair of surrounding quotes is stripped and inner quotes are doubled, so 'A1'
                ' becomes id='A1' and O'K becomes id='O''K'; a lone quote fails the length test
                ' and is kept.
                If v.StartsWith("'") And v.EndsWith("'") And v.Length > 1 Then v = v.Substring(1, v.Length - 2)
                where &= IIf(where = "", "", " and ") & dc.ColumnName & "='" & Replace(v, "'", "''") & "'"
            Next
            ' A table without a primary key gives an empty condition and no lookup.
            If where = "" Then Return Nothing
            Dim dt As DataTable = db.GetDataTable("select * from " & TableName & " where " & where)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim nv As New NameValueCollection
            For Each dc As DataColumn In dt.Columns
                ' Convert.ToString turns database nulls into empty strings.
                nv(dc.ColumnName) = Convert.ToString(dt.Rows(0)(dc))
            Next
            Return nv
        Finally
            ' The provider is disposed on every path, the early returns included.
            db.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' 表頭(f)讀出或存檔後,容器的表身列表與表身單筆(bodygrid、bodyform)帶表頭主鍵(&amp;key=v)重新開啟
    ''' </summary>
    Private Sub LoadBody(ByVal values As NameValueCollection)
        ' Only head forms of type f drive the body frames; other form types return at once.
        If ModularService.GetFormType(Gid) <> "f" Then Return
        Dim keys As String = ""
        Dim db As BaseDataProvider = DbSelector.GetDbClass
        Try
            For Each dc As DataColumn In db.GetDataTableSchemaOnly(ModularService.GetTableName(Gid)).PrimaryKey
                ' Values come from the looked-up row on first display or the posted form after a
                ' save; key id with A1 gives &id=A1.
                keys &= "&" & dc.ColumnName & "=" & HttpUtility.UrlEncode(values(dc.ColumnName))
            Next
        Finally
            db.Dispose()
        End Try
        Dim script As String = ""
        ' Every bg and bf page of the same program adds a line, each checking first that the
        ' parent frame exists.
        For Each bg As String In ModularService.GetGids(ModularService.GetPgid(Gid), "bg")
            script &= "if (parent.frames['bodygrid']) parent.frames['bodygrid'].location.href='bodygrid.aspx?gid=" & HttpUtility.UrlEncode(bg) & keys & "';"
        Next
        For Each bf As String In ModularService.GetGids(ModularService.GetPgid(Gid), "bf")
            script &= "if (parent.frames['bodyform']) parent.frames['bodyform'].location.href='bodyform.aspx?gid=" & HttpUtility.UrlEncode(bf) & "&npg=newload" & keys & "';"
        Next
        ' The two callers never run in one request, one needing a first load and the other a
        ' postback, so this fixed key is registered once.
        ClientScript.RegisterStartupScript(GetType(String), "LoadBody", script, True)
    End Sub

    Protected Sub btnupdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnupdate.Click
        Try
            Dim dp As BaseDataProcess = DbSelector.GetDbProcess()
            ' After an insert the mode becomes Edit, so the next save updates this record and
            ' delete appears; if the insert throws the mode stays Add.
            If PGmode = PageMode.Add Then
                dp.db_Insert(FormTable, Gid)
                PGmode = PageMode.Edit
            Else
                dp.db_Update(FormTable, Gid)
            End If
            msg.Text = iMessage.GetTitle("pghandle_Saved", "存檔完成")
            LoadBody(Request.Form)
        Catch ex As Exception
            msg.Text = HttpUtility.HtmlEncode(ex.Message)
        End Try
        btndelete.Visible = (PGmode = PageMode.Edit)
    End Sub

    Protected Sub btndelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btndelete.Click
        Try
            DbSelector.GetDbProcess().db_Delete(Request.Form, Gid)
            ' Response.Redirect ends the request by throwing ThreadAbortException, which the empty
            ' catch below keeps from showing as an error.
            Response.Redirect(IO.Path.GetFileName(Request.Path) & "?gid=" & HttpUtility.UrlEncode(Gid) & "&npg=newload&deleted=1")
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            msg.Text = HttpUtility.HtmlEncode(ex.Message)
        End Try
    End Sub

End Class
