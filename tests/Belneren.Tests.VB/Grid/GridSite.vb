Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.Security
Imports System.Configuration
Imports Belneren.Web.DataAccess

Namespace Grid
    ''' <summary>
    ''' The site hosted in-process by ASP.NET, so the grid pages below run the whole page life cycle
    ''' (view state, postback data, events) as the site runs them, behind the login (admin, through
    ''' LoginUser.Login as the login page does). The site is the copy the tests run in (scripts/test.sh:
    ''' the folder above bin, with web.config and xmldata); else a throw-away copy of 028's web.config,
    ''' xmldata and Language with the test's DLLs in bin and the test's DatabaseType/ConnectString.
    ''' </summary>
    Public Class GridSite
        Private Shared _Host As GridHost
        Private Shared ReadOnly Lock As New Object
        Private Shared _Temporary As Boolean = False
        Public Shared Root As String

        Public Shared ReadOnly Property Host() As GridHost
            Get
                SyncLock Lock
                    If _Host Is Nothing Then
                        Dim here As String = Path.GetDirectoryName(GetType(GridSite).Assembly.Location)
                        Root = Path.GetDirectoryName(here)
                        If Not (Path.GetFileName(here) = "bin" AndAlso File.Exists(Path.Combine(Root, "web.config")) AndAlso Directory.Exists(Path.Combine(Root, "xmldata"))) Then
                            MakeSite(here)
                        End If
                        Directory.CreateDirectory(Path.Combine(Root, "common", "tmp"))
                        _Host = CType(ApplicationHost.CreateApplicationHost(GetType(GridHost), "/", Root), GridHost)
                        If Not _Host.Login("admin", "admin") Then Throw New InvalidOperationException("admin could not log in")
                    End If
                    Return _Host
                End SyncLock
            End Get
        End Property

        Private Shared Sub MakeSite(ByVal here As String)
            Dim repo As String = here
            Do Until File.Exists(Path.Combine(repo, "Belneren.sln"))
                repo = Path.GetDirectoryName(repo)
            Loop
            Dim site028 As String = Path.Combine(repo, "028_BelnerenEngineSln", "src")
            Root = Path.Combine(Path.GetTempPath(), "belneren-grid-" & Guid.NewGuid().ToString("N").Substring(0, 8))
            _Temporary = True
            CopyTree(Path.Combine(site028, "xmldata"), Path.Combine(Root, "xmldata"))
            CopyTree(Path.Combine(site028, "Language"), Path.Combine(Root, "Language"))
            Directory.CreateDirectory(Path.Combine(Root, "bin"))
            For Each f As String In Directory.GetFiles(here, "*.dll")
                File.Copy(f, Path.Combine(Root, "bin", Path.GetFileName(f)), True)
            Next
            Dim config As String = File.ReadAllText(Path.Combine(site028, "web.config"))
            For Each key As String In New String() {"DatabaseType", "ConnectString"}
                Dim value As String = ConfigurationManager.AppSettings(key)
                If value <> "" Then config = Text.RegularExpressions.Regex.Replace(config, "(<add key=""" & key & """ value="")[^""]*", "${1}" & value.Replace("$", "$$"))
            Next
            File.WriteAllText(Path.Combine(Root, "web.config"), config)
            AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf RemoveSite
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf RemoveSite
        End Sub

        Private Shared Sub RemoveSite(ByVal sender As Object, ByVal e As EventArgs)
            Try
                If _Temporary AndAlso Directory.Exists(Root) Then Directory.Delete(Root, True)
            Catch ex As Exception
            End Try
        End Sub

        Private Shared Sub CopyTree(ByVal from As String, ByVal [to] As String)
            Directory.CreateDirectory([to])
            If Not Directory.Exists(from) Then Return
            For Each d As String In Directory.GetDirectories(from, "*", SearchOption.AllDirectories)
                Directory.CreateDirectory(d.Replace(from, [to]))
            Next
            For Each f As String In Directory.GetFiles(from, "*", SearchOption.AllDirectories)
                File.Copy(f, f.Replace(from, [to]), True)
            Next
        End Sub

        ''' <summary>
        ''' The value of a hidden field (__VIEWSTATE …) in a rendered page.
        ''' </summary>
        Public Shared Function Hidden(ByVal html As String, ByVal name As String) As String
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(html, "name=""" & name & """[^>]*value=""([^""]*)""")
            Return HttpUtility.HtmlDecode(m.Groups(1).Value)
        End Function

        ''' <summary>
        ''' The form of a postback from a rendered page: its view state and event validation plus fields.
        ''' </summary>
        Public Shared Function PostBack(ByVal html As String, ByVal fields As String) As String
            Return "__VIEWSTATE=" & HttpUtility.UrlEncode(Hidden(html, "__VIEWSTATE")) & "&__EVENTVALIDATION=" & HttpUtility.UrlEncode(Hidden(html, "__EVENTVALIDATION")) & "&" & fields
        End Function
    End Class

    ''' <summary>
    ''' Runs in the site's application domain: logs in, requests a page class (GET, or POST of form
    ''' fields) with the login's ticket, and runs SQL on the site's database.
    ''' </summary>
    Public Class GridHost
        Inherits MarshalByRefObject

        Private _Ticket As FormsAuthenticationTicket

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        Public Function Login(ByVal user As String, ByVal password As String) As Boolean
            Dim ctx As New HttpContext(New FormWorkerRequest("EIPFREE/Login.aspx", Nothing, New StringWriter))
            HttpContext.Current = ctx
            Try
                If Not Belneren.Web.Business.LoginUser.Login(user, password, "zh-tw", False) Then Return False
                _Ticket = FormsAuthentication.Decrypt(ctx.Response.Cookies(FormsAuthentication.FormsCookieName).Value)
                Return True
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        Public Function Request(ByVal pageType As String, ByVal url As String, ByVal form As String) As String
            Dim sw As New StringWriter
            Try
                Dim wr As New FormWorkerRequest(url, form, sw)
                Dim ctx As New HttpContext(wr)
                HttpContext.Current = ctx
                ' What FormsAuthenticationModule makes of the login cookie.
                If Not _Ticket Is Nothing Then ctx.User = New System.Security.Principal.GenericPrincipal(New FormsIdentity(_Ticket), New String() {})
                Dim page As System.Web.UI.Page = Activator.CreateInstance(Type.GetType(pageType, True))
                page.ProcessRequest(ctx)
                ctx.Response.Flush()
                Return sw.ToString
            Catch ex As Exception
                Return "EXCEPTION " & ex.ToString
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        Public Function Scalar(ByVal sql As String) As String
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Return Convert.ToString(db.ExecuteScalar(sql))
            Finally
                db.Disconnect()
                db.Dispose()
            End Try
        End Function

        Public Sub Execute(ByVal sql As String)
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Try
                db.ExecuteSQL(sql)
            Finally
                db.Disconnect()
                db.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Adds a row to a table of the XML metadata store (in memory: the test site's store).
        ''' </summary>
        Public Sub AddMetadata(ByVal table As String, ByVal values As String(,))
            iXmlProvider.SelectRecords(table, "")
            Dim row As DataRow = iXmlProvider.GetDataTable(table).NewRow
            For i As Integer = 0 To values.GetUpperBound(0)
                row(values(i, 0)) = values(i, 1)
            Next
            iXmlProvider.AddRecord(table, row)
        End Sub
    End Class

    ''' <summary>
    ''' A request of the hosted site: GET when form is Nothing, else a POST of those form fields.
    ''' </summary>
    Public Class FormWorkerRequest
        Inherits SimpleWorkerRequest
        Private _form As Byte()

        Public Sub New(ByVal url As String, ByVal form As String, ByVal output As TextWriter)
            MyBase.New(url.Split("?"c)(0), IIf(url.Contains("?"), url.Substring(url.IndexOf("?") + 1), ""), output)
            If Not form Is Nothing Then _form = Encoding.UTF8.GetBytes(form)
        End Sub

        ' The page's own path (SimpleWorkerRequest on Mono takes its folder for the file and the
        ' rest for path info, which moves MapPath and the form's action one folder up).
        Public Overrides Function GetFilePath() As String
            Return GetUriPath()
        End Function

        Public Overrides Function GetPathInfo() As String
            Return ""
        End Function

        Public Overrides Function GetHttpVerbName() As String
            Return IIf(_form Is Nothing, "GET", "POST")
        End Function

        Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
            If Not _form Is Nothing Then
                If index = HeaderContentType Then Return "application/x-www-form-urlencoded"
                If index = HeaderContentLength Then Return _form.Length.ToString
            End If
            Return MyBase.GetKnownRequestHeader(index)
        End Function

        Public Overrides Function GetPreloadedEntityBody() As Byte()
            Return _form
        End Function

        Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
            Return True
        End Function
    End Class
End Namespace
