Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.Hosting

Namespace Toolbar
    ''' <summary>
    ''' A hosted ASP.NET application for the toolbar tests. Under Mono the first use of System.Web
    ''' in a plain process swaps its configuration for one that reads no settings, so the pages run
    ''' in an AppDomain made by ApplicationHost, rooted (as scripts/test.sh lays it out) at the site
    ''' copy above the test's bin: its web.config, xmldata and Language, the test build as bin.
    ''' </summary>
    Public NotInheritable Class ToolbarSite
        Private Shared _Host As ToolbarWorker

        Public Shared ReadOnly Property Host() As ToolbarWorker
            Get
                If _Host Is Nothing Then
                    Dim bin As String = Path.GetDirectoryName(New Uri(GetType(ToolbarSite).Assembly.CodeBase).LocalPath)
                    _Host = CType(ApplicationHost.CreateApplicationHost(GetType(ToolbarWorker), "/", Path.GetDirectoryName(bin)), ToolbarWorker)
                    ' the seeded administrator (028 seed.sql)
                    If Not _Host.Login("admin", "admin") Then Throw New InvalidOperationException("admin could not log in")
                End If
                Return _Host
            End Get
        End Property

        ''' <summary>
        ''' The value of a hidden field (__VIEWSTATE …) in a rendered page.
        ''' </summary>
        Public Shared Function Hidden(ByVal html As String, ByVal name As String) As String
            Dim m As RegularExpressions.Match = RegularExpressions.Regex.Match(html, "name=""" & name & """[^>]*value=""([^""]*)""")
            Return HttpUtility.HtmlDecode(m.Groups(1).Value)
        End Function
    End Class

    ''' <summary>
    ''' Runs one request of a page class inside the hosted application and returns what it wrote.
    ''' </summary>
    Public Class ToolbarWorker
        Inherits MarshalByRefObject

        Private _Ticket As System.Web.Security.FormsAuthenticationTicket

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' Logs in through LoginUser.Login, as the login page does; later requests carry its ticket.
        ''' </summary>
        Public Function Login(ByVal user As String, ByVal password As String) As Boolean
            Dim context As New HttpContext(New FormRequest("Login.aspx", "", New StringWriter, Nothing))
            HttpContext.Current = context
            Try
                If Not Belneren.Web.Business.LoginUser.Login(user, password, "zh-tw", False) Then Return False
                _Ticket = System.Web.Security.FormsAuthentication.Decrypt(context.Response.Cookies(System.Web.Security.FormsAuthentication.FormsCookieName).Value)
                Return True
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        ''' <param name="form">urlencoded post body; Nothing for a GET</param>
        Public Function Run(ByVal pageType As String, ByVal query As String, ByVal form As String) As String
            Dim output As New StringWriter
            Dim wr As New FormRequest("toolbar.aspx", query, output, form)
            Dim context As New HttpContext(wr)
            HttpContext.Current = context
            Try
                ' what FormsAuthenticationModule does with the login cookie
                If _Ticket IsNot Nothing Then
                    context.User = New System.Security.Principal.GenericPrincipal(New System.Web.Security.FormsIdentity(_Ticket), New String() {})
                End If
                Dim page As System.Web.UI.Page = Activator.CreateInstance(Type.GetType(pageType, True))
                page.ProcessRequest(context)
                context.Response.Flush()
                Return "Location: " & context.Response.RedirectLocation & vbLf & output.ToString
            Catch ex As Exception
                ' only serializable exceptions cross back to the test's AppDomain
                Throw New ApplicationException(ex.ToString)
            Finally
                HttpContext.Current = Nothing
            End Try
        End Function

        ''' <summary>
        ''' One SQL scalar on the framework's own connection (to read back what a toolbar wrote).
        ''' </summary>
        Public Function Scalar(ByVal sql As String) As String
            Dim db As Belneren.Web.DataAccess.BaseDataProvider = Belneren.Web.DataAccess.DbSelector.GetDbClass()
            Try
                Return Convert.ToString(db.ExecuteScalar(sql))
            Catch ex As Exception
                Throw New ApplicationException(ex.ToString)
            Finally
                db.Dispose()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' A request that can carry a posted form.
    ''' </summary>
    Friend Class FormRequest
        Inherits SimpleWorkerRequest

        Private ReadOnly _Body() As Byte

        Public Sub New(ByVal page As String, ByVal query As String, ByVal output As TextWriter, ByVal form As String)
            MyBase.New(page, query, output)
            If form IsNot Nothing Then _Body = Encoding.UTF8.GetBytes(form)
        End Sub

        Public Overrides Function GetHttpVerbName() As String
            Return If(_Body Is Nothing, "GET", "POST")
        End Function

        Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
            If _Body IsNot Nothing Then
                If index = HeaderContentType Then Return "application/x-www-form-urlencoded"
                If index = HeaderContentLength Then Return _Body.Length.ToString
            End If
            Return MyBase.GetKnownRequestHeader(index)
        End Function

        Public Overrides Function GetPreloadedEntityBody() As Byte()
            Return _Body
        End Function

        Public Overrides Function GetPreloadedEntityBodyLength() As Integer
            Return If(_Body Is Nothing, 0, _Body.Length)
        End Function

        Public Overrides Function GetTotalEntityBodyLength() As Integer
            Return GetPreloadedEntityBodyLength()
        End Function

        Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
            Return True
        End Function
    End Class
End Namespace
