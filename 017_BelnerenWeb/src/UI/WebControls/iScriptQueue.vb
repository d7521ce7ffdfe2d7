Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

'The client checks of the controls (UI/Verify.js), included by RegisterVerify
<Assembly: WebResource("Belneren.Web.Verify.js", "text/javascript")>

Namespace UI.WebControls
    ''' <summary>
    ''' The script queue of an iWebControl (the pattern of iCheckBoxList): scripts are kept in two
    ''' tables by id and handed to the page, or to the control's UpdatePanel, by Express. Also the
    ''' client checks the controls register and the colours of read-only and required inputs.
    ''' </summary>
    Friend Class iScriptQueue
        Private ClientScript As New Hashtable
        Private StartupScript As New Hashtable

        Public Sub RegisterClientScriptBlock(ByVal id As String, ByVal ScriptContent As String)
            ClientScript.Remove(id)
            ClientScript.Add(id, ScriptContent)
        End Sub

        Public Sub RemoveClientScriptBlock(ByVal id As String)
            ClientScript.Remove(id)
        End Sub

        Public Sub RegisterStartupScript(ByVal id As String, ByVal ScriptContent As String)
            StartupScript.Remove(id)
            StartupScript.Add(id, ScriptContent)
        End Sub

        Public Sub RemoveStartupScript(ByVal id As String)
            StartupScript.Remove(id)
        End Sub

        ''' <summary>
        ''' Hands the queued scripts on; a script already on the page is left as it is, so a control
        ''' that registers again on a later event does not throw.
        ''' </summary>
        Public Sub Express(ByVal Owner As Control, ByVal iUpdatePanel As UpdatePanel)
            If Owner.Page Is Nothing Then Return
            Dim m As IDictionaryEnumerator = ClientScript.GetEnumerator()
            If iUpdatePanel Is Nothing Then
                Dim CS As ClientScriptManager = Owner.Page.ClientScript
                Do While m.MoveNext
                    If Not CS.IsClientScriptBlockRegistered(Owner.Page.GetType, m.Key) Then CS.RegisterClientScriptBlock(Owner.Page.GetType, m.Key, m.Value)
                Loop
                m = StartupScript.GetEnumerator()
                Do While m.MoveNext
                    If Not CS.IsStartupScriptRegistered(Owner.Page.GetType, m.Key) Then CS.RegisterStartupScript(Owner.Page.GetType, m.Key, m.Value)
                Loop
            Else
                Do While m.MoveNext
                    ScriptManager.RegisterClientScriptBlock(iUpdatePanel, GetType(String), m.Key, m.Value, False)
                Loop
                m = StartupScript.GetEnumerator()
                Do While m.MoveNext
                    ScriptManager.RegisterStartupScript(iUpdatePanel, GetType(String), m.Key, m.Value, False)
                Loop
            End If
        End Sub

        Public Function HasStartupScript(ByVal id As String) As Boolean
            Return StartupScript.ContainsKey(id)
        End Function

        Public Function GetStartupScript(ByVal id As String) As String
            Return CStr(StartupScript(id))
        End Function

        ''' <summary>
        ''' Queues one client call, e.g. Queue(ctl, "_AllowNull", "BelnerenScript.WebControls.AddSubmit(...)").
        ''' </summary>
        Public Sub Queue(ByVal Owner As Control, ByVal suffix As String, ByVal script As String)
            RegisterStartupScript(Owner.ClientID & suffix, "<script type='text/javascript'>" & vbCrLf & script & vbCrLf & "</script>" & vbCrLf)
        End Sub

        ''' <summary>
        ''' The required check of a control whose input has the id ElementID.
        ''' </summary>
        Public Sub AllowNull(ByVal Owner As Control, ByVal ElementID As String, ByVal AllowNull As Boolean, ByVal Title As String)
            If AllowNull Then
                RemoveStartupScript(Owner.ClientID & "_AllowNull")
            Else
                Queue(Owner, "_AllowNull", "BelnerenScript.WebControls.AddSubmit(document.getElementById(""" & ElementID & """),""" & JsText(Title) & """);")
            End If
        End Sub

        ''' <summary>
        ''' FocusOnPageLoad(True) focuses the input at start; FocusOnPageLoad(False) only defines
        ''' FocusOnPageLoad() for the page to call.
        ''' </summary>
        Public Sub Focus(ByVal Owner As Control, ByVal ElementID As String, ByVal FocusOnPageLoad As Boolean, ByVal ItemIsVisible As Boolean)
            If Not FocusOnPageLoad Then Return
            If ItemIsVisible Then
                RegisterStartupScript("FocusOnPageLoad", "<script type='text/javascript'>" & vbCrLf & "try{document.getElementById(""" & ElementID & """).focus();}catch(e){} " & vbCrLf & "</script>")
            Else
                RegisterClientScriptBlock("FocusOnPageLoad", "<script type='text/javascript'>" & vbCrLf & "function FocusOnPageLoad(){try{document.getElementById(""" & ElementID & """).focus();}catch(e){}}; " & vbCrLf & "</script>")
            End If
        End Sub

        Public Shared Function JsText(ByVal s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("\", "\\").Replace("""", "\""").Replace("'", "\'").Replace(vbCr, "").Replace(vbLf, "\n")
        End Function

        ''' <summary>
        ''' Makes sure the page includes the embedded Belneren.Web.Verify.js once.
        ''' </summary>
        Public Shared Sub RegisterVerify(ByVal Owner As Control)
            If Owner.Page Is Nothing Then Return
            If Not Owner.Page.ClientScript.IsClientScriptIncludeRegistered("Belneren.Web.Verify.js") Then
                Owner.Page.ClientScript.RegisterClientScriptInclude("Belneren.Web.Verify.js", Owner.Page.ClientScript.GetWebResourceUrl(GetType(iScriptQueue), "Belneren.Web.Verify.js"))
            End If
        End Sub

        ''' <summary>
        ''' Read-only inputs take the colour of the SystemSettings key readonlycolor, required ones
        ''' that of notallowemptycolor (an empty setting leaves the colour the page gave); cssStyle
        ''' is added to the inline style. Runs at render, after the view state is saved.
        ''' </summary>
        Public Shared Sub ApplyStyle(ByVal Owner As WebControl, ByVal [ReadOnly] As Boolean, ByVal AllowNull As Boolean, ByVal cssStyle As String)
            Dim colorName As String = ""
            If [ReadOnly] Then
                colorName = ReadOnlyColorString()
            ElseIf Not AllowNull Then
                colorName = NotAllowEmptyColorString()
            End If
            If colorName <> "" Then Owner.Style("background-color") = colorName
            If cssStyle <> "" Then Owner.Attributes("style") = Owner.Attributes("style") & ";" & cssStyle
        End Sub

        Public Shared Function ReadOnlyColorString() As String
            Try
                Return SystemSettings.ReadOnlyColorString
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Shared Function NotAllowEmptyColorString() As String
            Try
                Return SystemSettings.NotAllowEmptyColorString
            Catch ex As Exception
                Return ""
            End Try
        End Function
    End Class
End Namespace
