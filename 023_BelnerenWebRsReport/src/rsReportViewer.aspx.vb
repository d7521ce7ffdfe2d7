''' <summary>
''' 報表檢視，RSXXXX.aspx.vb 繼承此物件。
''' </summary>
Partial Public Class rsReportViewer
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Builds the report frame only on the first request; on postbacks the button handlers
        ' decide whether to query or print.
        If Not IsPostBack Then fquery()
    End Sub

    ''' <summary>
    ''' 查詢報表
    ''' </summary>
    Private Sub fquery()

        Dim ScriptBlck As System.Text.StringBuilder
        Dim query As String = AttachQueryString()
        ' These are Reporting Services URL-access settings: the report toolbar is shown, report
        ' links open in the openframe frame, and the parameter pane is hidden because parameters
        ' already come in the URL.
        query &= "&rc:Toolbar=true&rc:LinkTarget=openframe&rc:Parameters=false"

        ScriptBlck = New System.Text.StringBuilder
        ScriptBlck.Append("<script language='javascript'>" & vbCrLf)
        ' JavaScriptStringEncode escapes quotes and backslashes, so the URL stays inside the
        ' single-quoted literal.
        ScriptBlck.Append("document.all.openframe.src='" & System.Web.HttpUtility.JavaScriptStringEncode(query) & "';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.style.visibility='';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.style.height='100%';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.style.width='98%';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.style.left='1%';" & vbCrLf)
        ScriptBlck.Append("document.all.openframe.focus();" & vbCrLf)
        ScriptBlck.Append("</script>" & vbCrLf)

        ' fprint uses the same key "closed", and the page emits only the first script registered
        ' under a key, so one request opens either the frame or the print window.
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
        ServerPath = "http://" & Server & ReportServerName
        ' A missing Project setting equals "" in VB, so it adds no path segment.
        If project <> "" Then ServerPath &= "/" & project
        query.Append(ServerPath)

        ' The folder is the GetPid result for the group of this gid, followed by Report, and the
        ' report name is the gid itself. For example, GetPid returning P and gid R01 give
        ' /PReport/R01.
        query.Append("/" & DataAccess.ModularService.GetPid(DataAccess.ModularService.GetPgid(Request.QueryString("gid"))) & "Report/" & Request.QueryString("gid"))

        Dim key As String
        For Each key In Request.QueryString.AllKeys
            ' Every other query-string pair is forwarded as a report parameter. A nameless key
            ' (Nothing, which VB treats as "") is dropped as well.
            If key <> "pid" And
                key <> "gid" And
                key <> "x" And
                key <> "y" And
                key <> "sel" And
                key <> "" Then

                ' Only the value is URL-encoded, so an & or = inside it cannot split or add
                ' parameters.
                query.AppendFormat("&{0}={1}", key, System.Web.HttpUtility.UrlEncode(Request.QueryString(key)))
            End If
        Next

        Return query.ToString
    End Function

    ''' <summary>
    ''' 列表列印
    ''' </summary>
    Private Sub fprint()
        Dim query, ScriptBlck As String
        query = AttachQueryString()
        ' This is the same URL as fquery, but without the toolbar, opened in a separate window
        ' named openfile.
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
