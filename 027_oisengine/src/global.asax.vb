' Application-wide HTTP event handlers, every one of them empty, so startup, session, request and
' authentication events get no custom handling here.
Imports System.Web
Imports System.Web.SessionState

Partial Public Class [Global]
    Inherits System.Web.HttpApplication

    ''' <summary>
    ''' The constructor runs the base setup before InitializeComponent.
    ''' </summary>
    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Unhandled errors are not logged or redirected here.
    ''' </summary>
    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

End Class
