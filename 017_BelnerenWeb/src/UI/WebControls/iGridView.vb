Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel

Namespace UI.WebControls
    ''' <summary>
    ''' GridView of the framework (columns are iBoundField). Scripts are queued and sent by
    ''' RegisterScript, through iUpdatePanel when the grid sits in an UpdatePanel, so partial
    ''' postbacks carry them too.
    ''' </summary>
    <ToolboxData("<{0}:iGridView runat=server></{0}:iGridView>")> _
    Public Class iGridView
        Inherits GridView

        Private _iUpdatePanel As UpdatePanel = Nothing
        Private ClientScript As New Hashtable
        Private StartupScript As New Hashtable

        Public Sub New()
            MyBase.AutoGenerateColumns = False
        End Sub

        Public Property iUpdatePanel() As UpdatePanel
            Get
                Return _iUpdatePanel
            End Get
            Set(ByVal value As UpdatePanel)
                _iUpdatePanel = value
            End Set
        End Property

        ''' <summary>
        ''' ClientScript is a Hashtable, and Hashtable.Add throws on a key it already holds.
        ''' Removing the id first means a second registration under the same id replaces the earlier
        ''' content. Remove on a missing key does nothing, so the first registration of an id simply
        ''' adds it.
        ''' </summary>
        Protected Sub RegisterClientScriptBlock(ByVal id As String, ByVal ScriptContent As String)
            ClientScript.Remove(id)
            ClientScript.Add(id, ScriptContent)
        End Sub

        ''' <summary>
        ''' Startup scripts follow the same replace-by-id rule as client blocks, in their own table.
        ''' The same id may therefore be used once in each table.
        ''' </summary>
        Protected Sub RegisterStartupScript(ByVal id As String, ByVal ScriptContent As String)
            StartupScript.Remove(id)
            StartupScript.Add(id, ScriptContent)
        End Sub

        ''' <summary>
        ''' Nothing in this class calls this method, so queued scripts reach the response only when
        ''' a caller runs it. Anything registered after that call is not sent. Hashtable enumeration
        ''' does not follow insertion order, so scripts within one table have no fixed order. All
        ''' client blocks are handed over before any startup script.
        ''' </summary>
        Public Overridable Sub RegisterScript()
            Dim m As IDictionaryEnumerator = ClientScript.GetEnumerator()
            Do While m.MoveNext
                If iUpdatePanel Is Nothing Then
                    ' m.Key and m.Value are Object and are converted late to the String
                    ' parameters. This three-argument overload adds no script tags, so the content
                    ' must carry its own.
                    Page.ClientScript.RegisterClientScriptBlock(Page.GetType, m.Key, m.Value)
                Else
                    ' Inside an UpdatePanel the panel is the registering control and
                    ' GetType(String) is the type key. The final False also leaves out script
                    ' tags, so the same content works on both paths.
                    ScriptManager.RegisterClientScriptBlock(iUpdatePanel, GetType(String), m.Key, m.Value, False)
                End If
            Loop
            m = StartupScript.GetEnumerator()
            Do While m.MoveNext
                If iUpdatePanel Is Nothing Then
                    Page.ClientScript.RegisterStartupScript(Page.GetType, m.Key, m.Value)
                Else
                    ScriptManager.RegisterStartupScript(iUpdatePanel, GetType(String), m.Key, m.Value, False)
                End If
            Loop
        End Sub
    End Class
End Namespace
