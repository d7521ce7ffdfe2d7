Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel

Namespace UI.WebControls
    ''' <summary>
    ''' A BoundColumn that replaces each data row's text with its 1-based row number and adds
    ''' optional header and body styling.
    ''' </summary>
    Public Class iDentityColumn
        Inherits System.Web.UI.WebControls.BoundColumn
#Region "Title Description"

        Private _TitleCssClass As String = ""
        <Category("Belneren")> _
        Public Overridable Property TitleCssClass() As String
            Get
                ' Unset returns empty, which InitializeCell treats as "leave the cell as it is".
                ' The other style properties behave the same way.
                Dim s As Object = Me.ViewState("_TitleCssClass")
                If (s Is Nothing) Then
                Else
                    Return CType(s, String)
                End If

                Return String.Empty
            End Get
            Set(ByVal Value As String)
                Me.ViewState("_TitleCssClass") = Value
            End Set
        End Property

        Private _TitleStyle As String = ""
        <Category("Belneren")> _
        Public Overridable Property TitleStyle() As String
            Get
                Dim s As Object = Me.ViewState("_TitleStyle")
                If (s Is Nothing) Then
                Else
                    Return CType(s, String)
                End If

                Return String.Empty
            End Get
            Set(ByVal Value As String)
                Me.ViewState("_TitleStyle") = Value
            End Set
        End Property
#End Region

#Region "Body Description"

        Private _CssClass As String = ""
        <Category("Belneren")> _
        Public Overridable Property CssClass() As String
            Get
                Dim s As Object = Me.ViewState("_CssClass")
                If (s Is Nothing) Then
                Else
                    Return CType(s, String)
                End If

                Return String.Empty
            End Get
            Set(ByVal Value As String)
                Me.ViewState("_CssClass") = Value
            End Set
        End Property


        Private _Style As String = ""
        <Category("Belneren")> _
        Public Overridable Property Style() As String
            Get
                Dim s As Object = Me.ViewState("_Style")
                If (s Is Nothing) Then
                Else
                    Return CType(s, String)
                End If

                Return String.Empty
            End Get
            Set(ByVal Value As String)
                Me.ViewState("_Style") = Value
            End Set
        End Property
#End Region

        Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As System.Web.UI.WebControls.ListItemType)
            MyBase.InitializeCell(cell, columnIndex, itemType)

            ' Only Item and AlternatingItem rows are numbered; selected, edit, header and footer
            ' rows are not. The handler is added after the base call, so it runs after
            ' BoundColumn's own binding and its number replaces the bound text.
            If Not cell Is Nothing And (itemType = ListItemType.Item Or itemType = ListItemType.AlternatingItem) Then
                AddHandler cell.DataBinding, AddressOf OnDataBindColumn
            End If

            ' An empty style property leaves the cell untouched, so any styling set elsewhere
            ' stays. The header uses the Title values and data rows use the body values.
            If (Not Me.DesignMode) Then
                Select Case itemType
                    Case ListItemType.Header
                        If (Not (TitleStyle = "")) Then cell.Attributes("style") = TitleStyle
                        If (Not (TitleCssClass = "")) Then cell.CssClass = TitleCssClass
                    Case ListItemType.AlternatingItem, ListItemType.Item
                        If (Not (Style = "")) Then cell.Attributes("style") = Style
                        If (Not (CssClass = "")) Then cell.CssClass = CssClass
                End Select
            End If

        End Sub

        Private Sub OnDataBindColumn(ByVal sender As Object, ByVal e As EventArgs)
            Dim gi As DataGridItem = sender.NamingContainer
            Dim cell As TableCell = sender
            ' ItemIndex counts within the current page's items, so with paging the numbering
            ' restarts at 1 on every page. For example, ItemIndex 2 shows 3.
            cell.Text = gi.ItemIndex + 1
        End Sub

    End Class

    ''' <summary>
    ''' A HyperLinkColumn with optional header and body styling. Its header cell also carries the
    ''' bound field names as attributes.
    ''' </summary>
    Public Class iHyperLinkColumn
        Inherits System.Web.UI.WebControls.HyperLinkColumn

        Private _DataTextField As String = ""

        Property DataValueField() As String
            Get
                ' Unlike the other properties, this returns Nothing when unset.
                Return ViewState("_DataValueField")
            End Get
            Set(ByVal value As String)
                ViewState("_DataValueField") = value
            End Set
        End Property

#Region "Title Description"
        Private _TitleCssClass As String = ""
        <Category("Belneren")> _
        Public Overridable Property TitleCssClass() As String
            Get
                Dim s As Object = Me.ViewState("_TitleCssClass")
                If (s Is Nothing) Then
                Else
                    Return CType(s, String)
                End If

                Return String.Empty
            End Get
            Set(ByVal Value As String)
                Me.ViewState("_TitleCssClass") = Value
            End Set
        End Property

        Private _TitleStyle As String = ""
        <Category("Belneren")> _
        Public Overridable Property TitleStyle() As String
            Get
                Dim s As Object = Me.ViewState("_TitleStyle")
                If (s Is Nothing) Then
                Else
                    Return CType(s, String)
                End If

                Return String.Empty
            End Get
            Set(ByVal Value As String)
                Me.ViewState("_TitleStyle") = Value
            End Set
        End Property
#End Region

#Region "Body Description"

        Private _CssClass As String = ""
        <Category("Belneren")> _
        Public Overridable Property CssClass() As String
            Get
                Dim s As Object = Me.ViewState("_CssClass")
                If (s Is Nothing) Then
                Else
                    Return CType(s, String)
                End If

                Return String.Empty
            End Get
            Set(ByVal Value As String)
                Me.ViewState("_CssClass") = Value
            End Set
        End Property


        Private _Style As String = ""
        <Category("Belneren")> _
        Public Overridable Property Style() As String
            Get
                Dim s As Object = Me.ViewState("_Style")
                If (s Is Nothing) Then
                Else
                    Return CType(s, String)
                End If

                Return String.Empty
            End Get
            Set(ByVal Value As String)
                Me.ViewState("_Style") = Value
            End Set
        End Property
#End Region

        Public Overrides Sub InitializeCell(ByVal cell As System.Web.UI.WebControls.TableCell, ByVal columnIndex As Integer, ByVal itemType As System.Web.UI.WebControls.ListItemType)
            MyBase.InitializeCell(cell, columnIndex, itemType)

            If (Not Me.DesignMode) Then
                Select Case itemType
                    Case ListItemType.Header
                        ' The base column never reads DataValueField. It reaches the page only as
                        ' this header attribute, next to DataTextField.
                        cell.Attributes("DataValueField") = DataValueField
                        cell.Attributes("DataTextField") = DataTextField
                        If (Not (TitleStyle = "")) Then cell.Attributes("style") = TitleStyle
                        If (Not (TitleCssClass = "")) Then cell.CssClass = TitleCssClass
                    Case ListItemType.AlternatingItem, ListItemType.Item
                        ' Same rule as the header: an empty value leaves the data cell as the base
                        ' column rendered it.
                        If (Not (Style = "")) Then cell.Attributes("style") = Style
                        If (Not (CssClass = "")) Then cell.CssClass = CssClass
                End Select
            End If

        End Sub

    End Class
End Namespace
