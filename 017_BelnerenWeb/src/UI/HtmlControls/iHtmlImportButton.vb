' Renders a fixed-size HTML input button whose background is one of three images (normal, pressed,
' disabled), and can emit a startup script that opens a modal dialog. Most settings live in
' ViewState, and Value, Title and iValue all read and write one ViewState string. On Load, a
' non-empty XmlSettings is parsed into a DataSet to get the dialog size and query parameters.
' Those become a startup script that is queued in the StartupScript table and then flushed by
' subScriptExpress. The flush goes through Page.ClientScript, or through ScriptManager when
' iUpdatePanel is set.
Imports System.ComponentModel
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
Namespace UI.HtmlControls
  <ToolboxItem(False)> _
  Public Class iHtmlImportButton
        Inherits System.Web.UI.HtmlControls.HtmlImage
        Implements Belneren.Web.UI.WebControls.iWebControl
        ''' <summary>
        ''' When this is set, subScriptExpress registers scripts through ScriptManager against this
        ''' panel instead of through Page.ClientScript.
        ''' </summary>
        Private _iUpdatePanel As UpdatePanel = Nothing
        ''' <summary>
        ''' Pending script blocks keyed by id; entries stay here after subScriptExpress runs, so a
        ''' second flush sees them again.
        ''' </summary>
        Private ClientScript As New Hashtable
        Private StartupScript As New Hashtable
        Public Property iUpdatePanel() As UpdatePanel Implements iWebControl.iUpdatePanel
            Get
                Return _iUpdatePanel
            End Get
            Set(ByVal value As UpdatePanel)
                _iUpdatePanel = value
            End Set
        End Property

        ''' <summary>
        ''' Maps onto the inherited Disabled flag, which Render checks to choose the disabled
        ''' markup.
        ''' </summary>
        Public Overridable Shadows Property [ReadOnly]() As Boolean Implements iWebControl.ReadOnly
            Get
                Return Disabled
            End Get
            Set(ByVal Value As Boolean)
                Disabled = Value
            End Set
        End Property

        ''' <summary>
        ''' Delegates to Title, which delegates to the shadowed Value, so iValue, Title and Value
        ''' share the ViewState key "_Value".
        ''' </summary>
        <Category("Belneren"), DescriptionAttribute("")> _
        Public Overridable Property iValue() As String Implements iWebControl.iValue
            Get
                Return Title
            End Get
            Set(ByVal Value As String)
                Title = Value
            End Set
        End Property

        Public Shadows Property Title() As String Implements iWebControl.Title
            Get
                Return Me.Value
            End Get
            Set(ByVal Value As String)
                Me.Value = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a string attribute and parsed back on read; -1 means no attribute, and a
        ''' non-numeric attribute value makes CInt throw.
        ''' </summary>
        <Description(""), Category("Belneren")> Public Overridable Property TabIndex() As Integer
            Get
                If Me.Attributes("tabIndex") Is Nothing Then
                    Return -1
                End If
                Return CInt(Me.Attributes("tabIndex"))
            End Get
            Set(ByVal value As Integer)
                Me.Attributes("tabIndex") = value.ToString
            End Set
        End Property

        ''' <summary>
        ''' Explicit interface members that forward to the inherited ID, ClientID and Page.
        ''' </summary>
        Private ReadOnly Property iWebControl_ID() As String Implements iWebControl.ID
            Get
                Return Me.ID
            End Get
        End Property

        Private ReadOnly Property iWebControl_ClientID() As String Implements iWebControl.ClientID
            Get
                Return Me.ClientID
            End Get
        End Property

        Private ReadOnly Property iWebControl_Page() As Page Implements iWebControl.Page
            Get
                Return Me.Page
            End Get
        End Property

        Public Sub RegisterScript() Implements iWebControl.RegisterScript
        End Sub
        ''' <summary>
        ''' Removing first lets a repeated id replace the earlier script, since Hashtable.Add throws
        ''' on a duplicate key and Remove ignores a missing one.
        ''' </summary>
        Public Sub RegisterClientScriptBlock(ByVal id As String, ByVal ScriptContent As String) Implements iWebControl.RegisterClientScriptBlock
            ClientScript.Remove(id)
            ClientScript.Add(id, ScriptContent)
        End Sub
        Public Sub RemoveClientScriptBlock(ByVal id As String) Implements iWebControl.RemoveClientScriptBlock
            ClientScript.Remove(id)
        End Sub

        ''' <summary>
        ''' Same replace-on-repeat behaviour as RegisterClientScriptBlock, but for the startup
        ''' table.
        ''' </summary>
        Public Sub RegisterStartupScript(ByVal id As String, ByVal ScriptContent As String) Implements iWebControl.RegisterStartupScript
            StartupScript.Remove(id)
            StartupScript.Add(id, ScriptContent)
        End Sub

        Public Sub RemoveStartupScript(ByVal id As String) Implements iWebControl.RemoveStartupScript
            StartupScript.Remove(id)
        End Sub

        ''' <summary>
        ''' Both branches register content as given without adding script tags (the three-argument
        ''' ClientScript overloads and addScriptTags False), so each queued entry must carry its own
        ''' script element, as the one built in Load does.
        ''' </summary>
        Protected Sub subScriptExpress()
            Dim Scripting As IDictionaryEnumerator = ClientScript.GetEnumerator
            If iUpdatePanel Is Nothing Then
                With Page.ClientScript
                    While Scripting.MoveNext
                        ' Without an update panel, a key already registered under the page type is
                        ' an error; calling this twice in one request throws, because the tables
                        ' still hold the first run's entries.
                        If .IsClientScriptBlockRegistered(Scripting.Key) Then
                            Throw New Exception("'" & Scripting.Key & "'" & Belneren.Web.Utility.iMessage.GetString("Script_Registered"))
                        Else
                            .RegisterClientScriptBlock(Page.GetType, Scripting.Key, Scripting.Value)
                        End If
                    End While
                    Scripting = StartupScript.GetEnumerator
                    While Scripting.MoveNext
                        If .IsStartupScriptRegistered(Scripting.Key) Then
                            Throw New Exception("'" & Scripting.Key & "'" & Belneren.Web.Utility.iMessage.GetString("Script_Registered"))
                        Else
                            .RegisterStartupScript(Page.GetType, Scripting.Key, Scripting.Value)
                        End If
                    End While
                End With
            Else
                While Scripting.MoveNext
                    ' With a panel, re-registration of a key is not checked here, and
                    ' GetType(String) is the type passed for every key.
                    ScriptManager.RegisterClientScriptBlock(iUpdatePanel, GetType(String), Scripting.Key, Scripting.Value, False)
                End While
                Scripting = StartupScript.GetEnumerator
                While Scripting.MoveNext
                    ScriptManager.RegisterStartupScript(iUpdatePanel, GetType(String), Scripting.Key, Scripting.Value, False)
                End While
            End If
        End Sub

        ''' <summary>
        ''' Adds the shared script include once per page; the URL comes from the resource embedded
        ''' in the assembly that holds iTextBox.
        ''' </summary>
        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            '确保Ois.Web.Verify.js被引用
            If Not Page.ClientScript.IsClientScriptIncludeRegistered("Belneren.Web.Verify.js") Then
                Page.ClientScript.RegisterClientScriptInclude("Belneren.Web.Verify.js", Page.ClientScript.GetWebResourceUrl(GetType(iTextBox), "Belneren.Web.Verify.js"))
            End If
            MyBase.OnPreRender(e)
        End Sub

        ''' <summary>
        ''' Builds the markup by hand instead of the inherited img rendering, so only ID, Value and
        ''' the image URLs from these properties reach the client, at a fixed 106 by 28 pixel size.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            If Disabled Then
                writer.Write("<input type='button' style=""" & _
                             String.Concat("background:url(", DisabledSrc, ") no-repeat;", _
                                           "background-position: center center; ", _
                                           "cursor:pointer;", _
                                           "width:106px;", _
                                           "height:28px;", _
                                           "color:#FFFFFF;", _
                                           "border:0 0 0 0;") & """ " & _
                             "disabled id=""" & Me.ID & """ value='" & Value & "' />")
            Else
                ' Pressing swaps the background to MouseDownSrc and releasing restores Src, giving
                ' a pressed look without postback.
                writer.Write("<input type='button' style=""" & _
                             String.Concat("background:url(", Src, ") no-repeat;", _
                                           "background-position: center center;", _
                                           " cursor:pointer;", _
                                           "width:106px;", _
                                           "height:28px;", _
                                           "color:#FFFFFF;", _
                                           "border:0 0 0 0;") & """ " & _
                             "onmousedown=""this.style.backgroundImage='url(" & MouseDownSrc & ")'"" " & _
                             "onmouseup=""this.style.backgroundImage='url(" & Src & ")'""" & _
                             " id=""" & Me.ID & """ value='" & Value & "' />")
            End If
        End Sub

        Public Shadows Property Src() As String
            Get
                ' An unset or empty base Src falls back to the relative default image, so the
                ' button always has a background.
                If String.IsNullOrEmpty(MyBase.Src) Then
                    Return "../common/images/sub2/importbg.gif"
                Else
                    Return MyBase.Src
                End If
            End Get
            Set(ByVal value As String)
                MyBase.Src = value
            End Set
        End Property
        Public Property MouseDownSrc() As String
            Get
                ' Defaults apply only while the ViewState entry is Nothing; setting an empty
                ' string stores it and overrides the default.
                If ViewState("_MouseDownSrc") Is Nothing Then
                    Return "../common/images/sub2/importbg-d.gif"
                End If
                Return CStr(ViewState("_MouseDownSrc"))
            End Get
            Set(ByVal value As String)
                ViewState("_MouseDownSrc") = value
            End Set
        End Property
        Public Property DisabledSrc() As String
            Get
                If ViewState("_DisabledSrc") Is Nothing Then
                    Return "../common/images/sub2/importbg-e.gif"
                End If
                Return CStr(ViewState("_DisabledSrc"))
            End Get
            Set(ByVal value As String)
                ViewState("_DisabledSrc") = value
            End Set
        End Property

        Public Shadows Property Value() As String
            Get
                ' Unset reads as an empty string rather than Nothing, so Render and the interface
                ' properties never see Nothing.
                If ViewState("_Value") Is Nothing Then
                    Return String.Empty
                End If
                Return CStr(ViewState("_Value"))
            End Get
            Set(ByVal value As String)
                ViewState("_Value") = value
            End Set
        End Property

        Private Sub iHtmlImportButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' An unset XmlSettings returns Nothing, which compares equal to "" in Visual Basic, so
            ' the whole block is skipped.
            If XmlSettings <> "" Then
                Dim str As String = "<script type='text/javascript'>" & vbCrLf
                Dim ds As New DataSet
                Dim ss As New StringReader(XmlSettings)
                ' The XML must yield an RVOTHER table with at least one row holding tWidth and
                ' tHeight; otherwise indexing throws. Inferred values are strings converted by the
                ' Integer setters, and they replace any size set before Load.
                ds.ReadXml(ss, XmlReadMode.InferSchema)
                DailogWidth = ds.Tables("RVOTHER").Rows(0).Item("tWidth")
                DailogHeight = ds.Tables("RVOTHER").Rows(0).Item("tHeight")
                str &= "var Array_Parameters='';" & vbCrLf
                ' RVQUERY is optional; each row with a non-null fid2 adds "fid=fid2," so fid Code
                ' and fid2 A01 give Array_Parameters ending in "Code=A01," with a trailing comma.
                If ds.Tables.IndexOf("RVQUERY") > -1 Then
                    Dim iRow As DataRow
                    For Each iRow In ds.Tables("RVQUERY").Rows
                        If Not IsDBNull(iRow("fid2")) Then
                            str += "Array_Parameters+='" & iRow("fid") & "=" & iRow("fid2") & ",';" & vbCrLf
                        End If
                    Next
                End If
                ds.Dispose()
                ' Passes the client id, FieldID, DataSchema, the size and the collected parameter
                ' string to the client-side dialog function.
                str &= "BelnerenScript_WebControls_ImportButton_ShowModelDailogs(""" & Me.ClientID & """,""" & FieldID & """,""" & DataSchema & """,""" & DailogWidth.ToString & """,""" & DailogHeight.ToString & """, Array_Parameters)" & vbCrLf
                str &= "</" & "script>" & vbCrLf
                ' Keyed by ClientID so several buttons on one page queue separate entries; the
                ' flush that follows happens during Load, not PreRender.
                RegisterStartupScript(Me.ClientID & "_OpenModelDailog", str)
                subScriptExpress()
                If [ReadOnly] Then Me.Attributes("disabled") = "true"
            End If
        End Sub
        Public Property XmlSettings() As String
            Get
                ' Returns the raw ViewState object, so an unset value is Nothing.
                Return ViewState("_XmlSettings")
            End Get
            Set(ByVal value As String)
                ViewState("_XmlSettings") = value
            End Set
        End Property
        Public Property DataSchema() As String
            Get
                Return ViewState("_DataSchema")
            End Get
            Set(ByVal value As String)
                ViewState("_DataSchema") = value
            End Set
        End Property
        Public Property FieldID() As String
            Get
                ' Without an explicit FieldID, the script in Load receives this control's
                ' ClientID.
                If ViewState("_FieldID") Is Nothing Then Return Me.ClientID
                Return ViewState("_FieldID")
            End Get
            Set(ByVal value As String)
                ViewState("_FieldID") = value
            End Set
        End Property
        Public Property DailogWidth() As Integer
            Get
                ' 300 is used only until a value is stored, which Load does whenever XmlSettings
                ' is present.
                If ViewState("_DailogWidth") Is Nothing Then Return 300
                Return ViewState("_DailogWidth")
            End Get
            Set(ByVal value As Integer)
                ViewState("_DailogWidth") = value
            End Set
        End Property

        Public Property DailogHeight() As Integer
            Get
                ' Same 300 default as DailogWidth, also replaced by tHeight from RVOTHER during
                ' Load.
                If ViewState("_DailogHeight") Is Nothing Then Return 300
                Return ViewState("_DailogHeight")
            End Get
            Set(ByVal value As Integer)
                ViewState("_DailogHeight") = value
            End Set
        End Property
    End Class
End Namespace
