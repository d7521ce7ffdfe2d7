' Supplies DataGrid columns and a grid for pages that list query results. The two column types
' keep header and body CSS class and inline style in view state and apply them to each cell as it
' is created. The identity column also writes a 1-based row number into each data cell when that
' cell binds. The grid binds a query's DataView through BindGrid after moving the page index back
' into range. OnItemCreated and OnItemDataBound add a leading tick-box column when ShowCheckBox is
' on. A postback with argument "SearchData" raises SearchData. After binding, RegisterScript walks
' the controls of every row and passes the grid's iUpdatePanel to each iWebControl it finds.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports Belneren.Web.DataAccess

Namespace UI.WebControls
    ''' <summary>
    ''' Bound column whose data cells show the row's position. The numbering handler is attached
    ''' after the base InitializeCell call, so it runs after any binding handler the base attached,
    ''' and its text is the one that stays in the cell.
    ''' </summary>
    Public Class iDentityColumn
        Inherits System.Web.UI.WebControls.BoundColumn
#Region "Title Description"

        Private _TitleCssClass As String = ""
        <Category("Belneren")> _
        Public Overridable Property TitleCssClass() As String
            Get
                ' ViewState returns Nothing for a key that was never set. The getter turns that
                ' into String.Empty, so the ="" tests in InitializeCell treat an unset value as
                ' absent.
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

            ' Only Item and AlternatingItem cells get the numbering handler; header, footer and
            ' pager cells keep the base behaviour.
            If Not cell Is Nothing And (itemType = ListItemType.Item Or itemType = ListItemType.AlternatingItem) Then
                AddHandler cell.DataBinding, AddressOf OnDataBindColumn
            End If

            ' Styles are applied only at run time, so the designer shows the base rendering.
            If (Not Me.DesignMode) Then
                Select Case itemType
                    Case ListItemType.Header
                        ' A non-empty value replaces the whole style attribute the base may have
                        ' set rather than merging with it; an empty one leaves the cell untouched.
                        If (Not (TitleStyle = "")) Then cell.Attributes("style") = TitleStyle
                        If (Not (TitleCssClass = "")) Then cell.CssClass = TitleCssClass
                    Case ListItemType.AlternatingItem, ListItemType.Item
                        If (Not (Style = "")) Then cell.Attributes("style") = Style
                        If (Not (CssClass = "")) Then cell.CssClass = CssClass
                End Select
            End If

        End Sub

        ''' <summary>
        ''' The sender is the cell being bound, and its NamingContainer is the DataGridItem that
        ''' owns it. ItemIndex counts from zero within the current page only, so the third row shows
        ''' 3 on every page, not PageSize + 3.
        ''' </summary>
        Private Sub OnDataBindColumn(ByVal sender As Object, ByVal e As EventArgs)
            Dim gi As DataGridItem = sender.NamingContainer
            Dim cell As TableCell = sender
            cell.Text = gi.ItemIndex + 1
        End Sub

    End Class

    ''' <summary>
    ''' Hyperlink column that also carries a DataValueField and exposes it, along with
    ''' DataTextField, as attributes on its header cell.
    ''' </summary>
    Public Class iHyperLinkColumn
        Inherits System.Web.UI.WebControls.HyperLinkColumn

        Private _DataTextField As String = ""

        Property DataValueField() As String
            Get
                ' Unlike the style properties below, an unset value comes back as Nothing rather
                ' than String.Empty.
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
                        ' Both field names are rendered as plain HTML attributes on the header
                        ' cell, where client-side code can read them.
                        cell.Attributes("DataValueField") = DataValueField
                        cell.Attributes("DataTextField") = DataTextField
                        If (Not (TitleStyle = "")) Then cell.Attributes("style") = TitleStyle
                        If (Not (TitleCssClass = "")) Then cell.CssClass = TitleCssClass
                    Case ListItemType.AlternatingItem, ListItemType.Item
                        If (Not (Style = "")) Then cell.Attributes("style") = Style
                        If (Not (CssClass = "")) Then cell.CssClass = CssClass
                End Select
            End If

        End Sub

    End Class

    ''' <summary>
    ''' 查詢表格: DataGrid bound to a query (BindGrid), paged by the page's PageIndexChanged handler.
    ''' With ShowCheckBox each data row gets a tick box named delRecord whose value is the row's hpstr
    ''' (key string like "compid=01&amp;hid=A1"); the grid toolbar's DeleteAction reads them from
    ''' Request("delRecord"). SearchData is raised by a postback to the grid with argument "SearchData".
    ''' </summary>
    <ToolboxData("<{0}:iDataGrid runat=server></{0}:iDataGrid>")> _
    Public Class iDataGrid
        Inherits System.Web.UI.WebControls.DataGrid
        Implements IPostBackEventHandler

        ''' <summary>
        ''' Raised only from RaisePostBackEvent.
        ''' </summary>
        Public Event SearchData As EventHandler

        Public Sub New()
            ' Columns always come from markup or code (iBoundColumn, iHyperLinkColumn, iDentityColumn).
            MyBase.AutoGenerateColumns = False
            ' Paging starts on, and BindGrid's page-index correction applies only while
            ' AllowPaging stays True.
            MyBase.AllowPaging = True
        End Sub

        <Category("Belneren"), DefaultValue(False)> _
        Public Property ShowCheckBox() As Boolean
            Get
                ' An unset value reads as False, which matches the DefaultValue attribute.
                If ViewState("_ShowCheckBox") Is Nothing Then Return False
                Return ViewState("_ShowCheckBox")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_ShowCheckBox") = value
            End Set
        End Property

        ''' <summary>
        ''' Background image of the header cells (021 Hdb gives its batch table's header the same).
        ''' </summary>
        <Category("Belneren")> _
        Public Property HeaderBackgroundImage() As String
            Get
                If ViewState("_HeaderBackgroundImage") Is Nothing Then Return String.Empty
                Return ViewState("_HeaderBackgroundImage")
            End Get
            Set(ByVal value As String)
                ViewState("_HeaderBackgroundImage") = value
            End Set
        End Property

        ''' <summary>
        ''' Runs the query and binds it. The page index is kept (PageIndexChanged sets it before
        ''' BindGrid); only when the rows no longer reach it (after a delete) it falls to the last page.
        ''' </summary>
        Public Sub BindGrid(ByVal SqlStr As String)
            ' The provider comes from DbSelector. The Finally block disconnects and disposes it
            ' even when the query or DataBind throws.
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Try
                Dim dv As DataView = db.GetDataView(SqlStr)
                ' With PageSize 10, 25 rows and CurrentPageIndex 3, 30 >= 25, so the index becomes
                ' (25 - 1) \ 10 = 2, the last page. With 0 rows it becomes 0. With index 2, 20 <
                ' 25, so it is left alone.
                If AllowPaging And CurrentPageIndex * PageSize >= dv.Count Then
                    CurrentPageIndex = IIf(dv.Count = 0, 0, (dv.Count - 1) \ PageSize)
                End If
                ' The index is corrected before DataSource and DataBind, because DataGrid throws
                ' when CurrentPageIndex is at or past the page count while paging.
                DataSource = dv
                DataBind()
            Finally
                db.Disconnect()
                db.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Runs for every item, including header, footer and pager, before the base raises
        ''' ItemCreated, so the page's own handlers already see the added cell.
        ''' </summary>
        Protected Overrides Sub OnItemCreated(ByVal e As DataGridItemEventArgs)
            If ShowCheckBox Then
                Select Case e.Item.ItemType
                    Case ListItemType.Pager
                        ' Widening the first pager cell by one keeps the pager spanning the extra
                        ' leading column.
                        If e.Item.Cells.Count > 0 Then e.Item.Cells(0).ColumnSpan += 1
                    Case Else
                        ' A leading cell on every other row; the header one ticks all boxes.
                        Dim cell As New TableCell
                        cell.HorizontalAlign = HorizontalAlign.Center
                        If e.Item.ItemType = ListItemType.Header Then
                            cell.Text = "<input type='checkbox' onclick=""var a=document.getElementsByName('delRecord');for(var i=0;i<a.length;i++){a[i].checked=this.checked;}"" />"
                        End If
                        ' Inserting at index 0 shifts every column's cell index by one. This is
                        ' why OnItemDataBound writes into Cells(0), and why page code that indexes
                        ' cells must add one while ShowCheckBox is on.
                        e.Item.Cells.AddAt(0, cell)
                End Select
            End If
            ' This runs after the tick-box cell is inserted, so that cell also gets the header
            ' background attribute.
            If e.Item.ItemType = ListItemType.Header And HeaderBackgroundImage <> "" Then
                For Each cell As TableCell In e.Item.Cells
                    cell.Attributes("background") = HeaderBackgroundImage
                Next
            End If
            MyBase.OnItemCreated(e)
        End Sub

        Protected Overrides Sub OnItemDataBound(ByVal e As DataGridItemEventArgs)
            ' The cell stays empty when DataItem is not a DataRowView, when its table has no hpstr
            ' column, or when the value is Nothing or DBNull.
            If ShowCheckBox And (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then
                Dim hpstr As Object = Nothing
                If TypeOf e.Item.DataItem Is DataRowView Then
                    If CType(e.Item.DataItem, DataRowView).DataView.Table.Columns.Contains("hpstr") Then hpstr = DataBinder.Eval(e.Item.DataItem, "hpstr")
                End If
                ' Before the key goes into the value attribute, HtmlAttributeEncode encodes its
                ' ampersands and quotes, as in a key like compid=01&hid=A1.
                If Not hpstr Is Nothing AndAlso Not IsDBNull(hpstr) Then
                    ' Cell.Text is kept in view state, so the box survives postbacks without a rebind.
                    e.Item.Cells(0).Text = "<input type='checkbox' name='delRecord' value='" & HttpUtility.HtmlAttributeEncode(hpstr.ToString) & "' />"
                End If
            End If
            MyBase.OnItemDataBound(e)
        End Sub

        ''' <summary>
        ''' Any other event argument is ignored.
        ''' </summary>
        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            If eventArgument = "SearchData" Then RaiseEvent SearchData(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Held only in memory, not in view state, so the page must set it again on every request
        ''' before calling RegisterScript.
        ''' </summary>
        Private _iUpdatePanel As UpdatePanel = Nothing

        ''' <summary>
        ''' The UpdatePanel the grid sits in (as iGridView's), set by the page before RegisterScript.
        ''' </summary>
        <Browsable(False)> _
        Public Property iUpdatePanel() As UpdatePanel
            Get
                Return _iUpdatePanel
            End Get
            Set(ByVal value As UpdatePanel)
                _iUpdatePanel = value
            End Set
        End Property

        ''' <summary>
        ''' Hands the scripts of the input controls that the page put into the grid's cells (an
        ''' iDropDownList per row ...) to the page, through iUpdatePanel when the grid is in one, so
        ''' a partial postback that rebinds the grid carries them too.
        ''' </summary>
        Public Sub RegisterScript()
            ' Items holds only the data rows of the current page, so controls in the header,
            ' footer and pager are not visited. Call this after binding, once the row controls
            ' exist.
            For Each item As DataGridItem In Items
                RegisterCellScripts(item)
            Next
        End Sub

        ''' <summary>
        ''' Searches depth-first. Once an iWebControl is found, its own child controls are not
        ''' searched.
        ''' </summary>
        Private Sub RegisterCellScripts(ByVal parent As Control)
            For Each c As Control In parent.Controls
                If TypeOf c Is iWebControl Then
                    CType(c, iWebControl).iUpdatePanel = iUpdatePanel
                    CType(c, iWebControl).RegisterScript()
                ElseIf c.HasControls Then
                    RegisterCellScripts(c)
                End If
            Next
        End Sub

    End Class
End Namespace
