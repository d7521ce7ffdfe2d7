''' <summary>
''' 報表檢視，RSXXXX.aspx.vb 繼承此物件。
''' </summary>
Partial Public Class rsReportViewerWithCretiria
    Inherits System.Web.UI.Page

#Region " Web Form 設計工具產生的程式碼 "

    '設計工具所需的方法。
    '請不要使用程式碼編輯器修改這個方法的內容。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '    CODEGEN: 這個方法呼叫為 Web Form 設計工具所必須
        '    請利用程式碼編輯器修改它
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Holds the criteria collected from the generated input table. It is kept in ViewState so
    ''' AttachQueryString can still read it on the postback that handles a button click.
    ''' </summary>
    Private Property RequestValue As Specialized.NameValueCollection
        Get
            Return ViewState("RequestValue")
        End Get
        Set(ByVal Value As Specialized.NameValueCollection)
            ViewState("RequestValue") = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs on every request, postbacks included, so the input table is rebuilt each time and
    ''' RequestValue is replaced by whatever GenerateSingleInputTable returns.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '繪製畫面
        Dim hdb As New Modular.Hdb
        With hdb
            .Gid = Request.QueryString("gid")
            .FormType = "g"
            .FormTable = InputTable
            RequestValue = .GenerateSingleInputTable
        End With

        '檢查是否有傳參數至查詢條件以供隱藏
        Dim key As String
        Dim InputControl As UI.WebControls.iWebControl
        For Each key In Request.QueryString.AllKeys
            ' AndAlso stops before ToLower when the key is Nothing. The comparison ignores case,
            ' so gid and fid in any casing never fill a field.
            If key IsNot Nothing AndAlso key.ToLower <> "gid" AndAlso
                key.ToLower <> "fid" Then
                ' A key matches only a control whose ID equals it. A control found under that ID
                ' must implement iWebControl, or CType throws.
                InputControl = CType(InputTable.FindControl(key), UI.WebControls.iWebControl)
                If Not (InputControl Is Nothing) Then
                    ' A value passed in the URL pre-fills the criterion and locks it, so the user
                    ' cannot change that part of the report's filter.
                    InputControl.iValue = Request.QueryString(key)
                    InputControl.ReadOnly = True
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' 查詢報表
    ''' </summary>
    Private Sub fquery()

        Dim ScriptBlck As System.Text.StringBuilder
        ' Page_Load never calls this method, so the report appears only after btnquery is clicked.
        ' The rc: settings show the toolbar, target openframe and hide the parameter pane.
        Dim query As String = AttachQueryString()
        query &= "&rc:Toolbar=true&rc:LinkTarget=openframe&rc:Parameters=false"

        ScriptBlck = New System.Text.StringBuilder
        ScriptBlck.Append("<script language='javascript'>" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.src='" & System.Web.HttpUtility.JavaScriptStringEncode(query) & "';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.style.visibility='';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.style.height='100%';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.style.width='98%';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.style.left='1%';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.focus();" & vbCrLf)
        ScriptBlck.Append("</script>" & vbCrLf)

        ' fprint registers under the same key "closed", and only the first script registered under
        ' a key is emitted.
        Me.Page.RegisterStartupScript("closed", ScriptBlck.ToString)
    End Sub

    ''' <summary>
    ''' 設定查詢字串
    ''' </summary>
    ''' <returns>報表查詢字串</returns>
    Private Function AttachQueryString() As String
        '將傳來的參數一一接上SQLReport的QueryString
        Dim Server, project, ServerPath, ReportServerName As String
        Dim query As New System.Text.StringBuilder()

        Server = Request.Url.Host & ":" & Request.Url.Port.ToString
        ReportServerName = System.Configuration.ConfigurationSettings.AppSettings.Item("RSservername")
        project = System.Configuration.ConfigurationSettings.AppSettings.Item("Project")
        ' The server path is built as host:port of this page plus RSservername, and a Project
        ' setting that is "" or missing adds no segment.
        ServerPath = "http://" & Server & ReportServerName
        If project <> "" Then ServerPath &= "/" & project
        query.Append(ServerPath)

        ' The folder is the GetPid result plus Report, and the report name is the gid.
        query.Append("/" & DataAccess.ModularService.GetPid(DataAccess.ModularService.GetPgid(Request.QueryString("gid"))) & "Report/" & Request.QueryString("gid"))
        Dim key As String
        ' Parameters come from RequestValue rather than the raw query string, so only entries
        ' stored there reach the report. Each value is URL-encoded.
        For Each key In RequestValue.AllKeys
            query.AppendFormat("&{0}={1}", key, System.Web.HttpUtility.UrlEncode(RequestValue(key)))
        Next

        Return query.ToString
    End Function

    ''' <summary>
    ''' 列表列印
    ''' </summary>
    Private Sub fprint()
        Dim query, ScriptBlck As String
        query = AttachQueryString()
        ' The print variant hides the toolbar and opens the report in a separate openfile window.
        query &= "&rc:Toolbar=false&rc:LinkTarget=openfile&rc:Parameters=false"

        ScriptBlck = "<script language='javascript'>" & vbCrLf
        ScriptBlck = ScriptBlck & "window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(query) & "','openfile','toolbar=yes,status=no,resizable=1,menubar=no')" & vbCrLf
        ScriptBlck = ScriptBlck & "</script>" & vbCrLf
        Me.Page.RegisterStartupScript("closed", ScriptBlck)
    End Sub

    ''' <summary>
    '''     查詢報表
    ''' </summary>
    Private Sub btnquery_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnquery.Click
        fquery()
    End Sub

    ''' <summary>
    '''     列表列印
    ''' </summary>
    Private Sub btnprt_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnprt.Click
        fprint()
    End Sub
End Class
