Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

Namespace UI.WebControls
''' <summary>
''' Look-up input: like iSelectForm, but typing in it (or the image) asks URL for the matching records
''' of DataSchema/FieldID (BelnerenScript.WebControls.DropDownInput, query string gid, fid, q and
''' Parameters) and lists them under the box. Gid is DataSchema under the name some callers use. A
''' posted value that differs from iValue raises OnSelectedChange.
''' </summary>
Public Class iDropDownInput
    Inherits iSelectForm

    Public Event OnSelectedChange As EventHandler

    <Category("Belneren")> _
    Public Property Gid() As String
        Get
            Return DataSchema
        End Get
        Set(ByVal value As String)
            DataSchema = value
        End Set
    End Property

    <Category("Belneren")> _
    Public Property GridViewId() As String
        Get
            Return CStr(ViewState("_GridViewId"))
        End Get
        Set(ByVal value As String)
            ViewState("_GridViewId") = value
        End Set
    End Property

    Friend Overrides Sub QueueChecks(ByVal Script As iScriptQueue)
        Script.Queue(Me, "_Search", "BelnerenScript.WebControls.HookDropDownInput('" & Me.ClientID & "');")
    End Sub

    Public Overrides Sub RaisePostDataChangedEvent()
        RaiseEvent OnSelectedChange(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        Dim onSearch As String = "BelnerenScript.WebControls.DropDownInput('" & Me.ClientID & "','" & iScriptQueue.JsText(URL) & "?gid=" & HttpUtility.UrlEncode(DataSchema) & "&fid=" & iScriptQueue.JsText(FieldID) & "','" & iScriptQueue.JsText(Parameters) & "'," & IIf(AutoPostBack, "true", "false") & ");"
        RenderPair(writer, Me, iValue, Text, DisplayType, [ReadOnly], AutoPostBack, ImageUrl, onSearch, False)
        If Not [ReadOnly] Then
            writer.AddAttribute(HtmlTextWriterAttribute.Id, Me.ClientID & "_List")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Position, "absolute")
            writer.AddAttribute("onsearch", onSearch)
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            writer.RenderEndTag()
        End If
    End Sub
End Class
End Namespace
