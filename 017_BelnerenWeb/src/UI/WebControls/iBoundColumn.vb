' Extends a DataGrid bound column so that header and data cells carry extra HTML attributes and
' CSS. DataTextField is another name for the base DataField, and DataValueField is held in a plain
' field. The CSS class and inline style settings live in ViewState. When each cell is initialized
' outside design mode, InitializeCell copies the header or item settings onto that cell.
Imports System.ComponentModel
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls

Namespace UI.WebControls
    Public Class iBoundColumn
        Inherits System.Web.UI.WebControls.BoundColumn

        ''' <summary>
        ''' Of these fields, only _DataValueField is read by the code. The style settings use
        ''' ViewState instead.
        ''' </summary>
        Dim _DataTextField As String = "", _DataValueField As String = "", _TitleCssClass As String = "", _TitleStyle As String = "", _CssClass As String = "", _Style As String = ""

        Public Property DataTextField() As String
            Get
                ' Reads and writes the base DataField directly, so setting either property changes
                ' both.
                Return Me.DataField
            End Get
            Set(ByVal Value As String)
                Me.DataField = Value
            End Set
        End Property

        Public Property DataValueField() As String
            Get
                Return _DataValueField
            End Get
            Set(ByVal Value As String)
                _DataValueField = Value
            End Set
        End Property

        <Category("Belneren")> _
        Public Overridable Property TitleCssClass() As String
            Get
                ' An unset ViewState key yields Nothing, which is returned as an empty string.
                ' InitializeCell treats an empty string as meaning no setting was given.
                Return If(ViewState("_TitleCssClass") Is Nothing, String.Empty, ViewState("_TitleCssClass"))
            End Get
            Set(ByVal value As String)
                ViewState("_TitleCssClass") = value
            End Set
        End Property

        <Category("Belneren")> _
        Public Overridable Property TitleStyle() As String
            Get
                Return If(ViewState("_TitleStyle") Is Nothing, String.Empty, ViewState("_TitleStyle"))
            End Get
            Set(ByVal value As String)
                ViewState("_TitleStyle") = value
            End Set
        End Property

        <Category("Belneren")> _
        Public Overridable Property CssClass() As String
            Get
                Return If(ViewState("_CssClass") Is Nothing, String.Empty, ViewState("_CssClass"))
            End Get
            Set(ByVal value As String)
                ViewState("_CssClass") = value
            End Set
        End Property
        <Category("Belneren")> _
        Public Overridable Property Style() As String
            Get
                Return If(ViewState("_Style") Is Nothing, String.Empty, ViewState("_Style"))
            End Get
            Set(ByVal value As String)
                ViewState("_Style") = value
            End Set
        End Property
        Public Overrides Sub InitializeCell(cell As System.Web.UI.WebControls.TableCell, columnIndex As Integer, itemType As System.Web.UI.WebControls.ListItemType)
            ' The base class fills the cell first, and the attributes are added on top of its
            ' output.
            MyBase.InitializeCell(cell, columnIndex, itemType)
            If Not Me.DesignMode Then
                Select Case itemType
                    Case ListItemType.Header
                        ' Both field names are written on every header cell, even when they are
                        ' empty.
                        cell.Attributes("DataValueField") = DataValueField
                        cell.Attributes("DataTextField") = DataTextField
                        ' A non-empty value replaces any existing style attribute. For example,
                        ' with TitleCssClass "hdr" the header renders with class="hdr".
                        If Not TitleStyle = "" Then cell.Attributes("style") = TitleStyle
                        If Not TitleCssClass = "" Then cell.CssClass = TitleCssClass
                    ' Other item types, such as Footer, get no extra attributes.
                    Case ListItemType.Item, ListItemType.AlternatingItem
                        If Not Style = "" Then cell.Attributes("style") = Style
                        If Not CssClass = "" Then cell.CssClass = CssClass
                End Select
            End If
        End Sub
    End Class
End Namespace
