Imports System.ComponentModel
Imports System.Web

Namespace UI.WebControls

    ''' <summary>
    ''' 報表工具列: 查詢/匯出/首頁/前頁/次頁/末頁/轉頁按鈕引發 ToolBarClick, 由頁面交給 iReport
    ''' </summary>
    Public Class iReportToolBar
        Inherits iToolBar

        ''' <summary>
        ''' A single flag gates the query button and all paging controls, including the Go box, in
        ''' PreRender.
        ''' </summary>
        <Category("AccessRight")> _
        Public Property IsQuery() As Boolean
            Get
                Return GetFlag("_IsQuery")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsQuery") = value
            End Set
        End Property

        <Category("AccessRight")> _
        Public Property IsExport() As Boolean
            Get
                ' The getter reads "_IsExport" through GetFlag, and PreRender uses it to gate only
                ' the "Export" item.
                Return GetFlag("_IsExport")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsExport") = value
            End Set
        End Property

        <Category("AccessRight")> _
        Public Property IsPrint() As Boolean
            Get
                Return GetFlag("_IsPrint")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsPrint") = value
            End Set
        End Property

        ''' <summary>
        ''' Only RightString is stored, and each read builds a new AccessReport from it. The setter
        ''' reads value's members, so it expects a non-Nothing AccessReport, and it overwrites all
        ''' three flags.
        ''' </summary>
        <Browsable(False)> _
        Public Property ButtonsRight() As Belneren.Web.Access.AccessReport
            Get
                If ViewState("_ButtonsRight") Is Nothing Then Return Nothing
                Return New Belneren.Web.Access.AccessReport(ViewState("_ButtonsRight"))
            End Get
            Set(ByVal value As Belneren.Web.Access.AccessReport)
                ViewState("_ButtonsRight") = value.RightString
                IsQuery = value.IsQuery
                IsExport = value.IsExport
                IsPrint = value.IsPrint
            End Set
        End Property

        ''' <summary>
        ''' 轉頁文字框輸入的頁次
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property PageIndex() As Integer
            Get
                ' The field name is the toolbar's ClientID plus "_GoText". For example, a posted
                ' "3" returns 3. An empty or non-numeric box returns 1, the first page, as
                ' iReport.toGotoPage counts from 1.
                Dim GoText As String = HttpContext.Current.Request(Me.ClientID & "_GoText")
                If IsNumeric(GoText) Then
                    Return CInt(GoText)
                End If
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' Seven items are built through NewItem, followed by a 30-pixel text box tagged "GoText",
        ''' then help and close.
        ''' </summary>
        Private Sub iReportToolBar_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
            mItems.Add(NewItem(New ItemQuery))
            mItems.Add(NewItem(New ItemExport))
            mItems.Add(NewItem(New ItemMoveFirst))
            mItems.Add(NewItem(New ItemMovePrevious))
            mItems.Add(NewItem(New ItemMoveNext))
            mItems.Add(NewItem(New ItemMoveLast))
            mItems.Add(NewItem(New ItemMoveGo))
            Dim GoText As New iToolBarItem(ToolBarItemType.TextBox)
            GoText.Tag = "GoText"
            GoText.Width = System.Web.UI.WebControls.Unit.Pixel(30)
            mItems.Add(GoText)
            mItems.Add(New ItemHelp)
            mItems.Add(New ItemClose)
        End Sub

        Private Sub iReportToolBar_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
            ' For example, when IsQuery is False, all seven tags, including the Go text box, are
            ' disabled together. Export follows its own flag.
            For Each _Tag As String In New String() {"Query", "First", "Pre", "Next", "Last", "Go", "GoText"}
                SetItemEnabled(_Tag, IsQuery)
            Next
            SetItemEnabled("Export", IsExport)
        End Sub

    End Class

End Namespace
