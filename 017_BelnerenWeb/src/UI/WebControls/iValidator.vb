' Required-field, regular-expression and compare validators get localized error messages through
' identical Key and Colon properties. Each one sets ErrorMessage at render time, just before
' calling the base Render, so any ErrorMessage set earlier in markup or code is replaced. In the
' designer, the raw key and a plain ":" are shown instead of looked-up text.
Imports System
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Namespace UI.WebControls
<ToolboxItem(False)> _
Public Class iRequiredFieldValidator
    Inherits RequiredFieldValidator
    Implements ILocalized

    Private _colon As Boolean
    Public Property Colon() As Boolean Implements ILocalized.Colon
        Get
            Return _colon
        End Get
        Set(ByVal value As Boolean)
            _colon = value
        End Set
    End Property

    ''' <summary>
    ''' Message key that is looked up through iMessage.GetString at render time; in design mode the
    ''' key itself becomes the message text.
    ''' </summary>
    Private _key As String
    Public Property Key() As String Implements ILocalized.Key
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    ''' <summary>
    ''' ErrorMessage is reassigned from Key before the colon is appended, so repeated renders never
    ''' stack colons. For example, Key "name" with Colon True gives the text for "name" followed by
    ''' iMessage.Colon.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        If Me.DesignMode Then
            Me.ErrorMessage = Key
        Else
            Me.ErrorMessage = iMessage.GetString(Key)
        End If

        If Colon Then
            If Me.DesignMode Then
                Me.ErrorMessage &= ":"
            Else
                Me.ErrorMessage &= iMessage.Colon
            End If
        End If

        MyBase.Render(writer)
    End Sub
End Class

<ToolboxItem(False)> _
Public Class iRegularExpressionValidator
    Inherits RegularExpressionValidator
    Implements ILocalized

    Private _colon As Boolean
    Public Property Colon() As Boolean Implements ILocalized.Colon
        Get
            Return _colon
        End Get
        Set(ByVal value As Boolean)
            _colon = value
        End Set
    End Property

    Private _key As String
    Public Property Key() As String Implements ILocalized.Key
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same render-time lookup as the required-field validator, so Key and Colon must be
    ''' set before rendering.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        If Me.DesignMode Then
            Me.ErrorMessage = Key
        Else
            Me.ErrorMessage = iMessage.GetString(Key)
        End If

        If Colon Then
            If Me.DesignMode Then
                Me.ErrorMessage &= ":"
            Else
                Me.ErrorMessage &= iMessage.Colon
            End If
        End If

        MyBase.Render(writer)
    End Sub
End Class

<ToolboxItem(False)> _
Public Class iCompareValidator
    Inherits CompareValidator
    Implements ILocalized

    Private _colon As Boolean
    Public Property Colon() As Boolean Implements ILocalized.Colon
        Get
            Return _colon
        End Get
        Set(ByVal value As Boolean)
            _colon = value
        End Set
    End Property

    Private _key As String
    Public Property Key() As String Implements ILocalized.Key
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same rule: the localized message overwrites any ErrorMessage set in markup.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        If Me.DesignMode Then
            Me.ErrorMessage = Key
        Else
            Me.ErrorMessage = iMessage.GetString(Key)
        End If

        If Colon Then
            If Me.DesignMode Then
                Me.ErrorMessage &= ":"
            Else
                Me.ErrorMessage &= iMessage.Colon
            End If
        End If

        MyBase.Render(writer)
    End Sub
End Class
End Namespace
