Imports System.ComponentModel

Namespace UI.WebControls

    ''' <summary>
    ''' 統計分析工具列: 查詢按鈕引發 ToolBarClick, 由頁面處理
    ''' </summary>
    Public Class iStaToolBar
        Inherits iToolBar

        ''' <summary>
        ''' IsQuery reads as True until something sets it, so the Query button stays enabled by
        ''' default; the value is kept in ViewState and so lasts across postbacks.
        ''' </summary>
        <Category("AccessRight")> _
        Public Property IsQuery() As Boolean
            Get
                If ViewState("_IsQuery") Is Nothing Then Return True
                Return ViewState("_IsQuery")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsQuery") = value
            End Set
        End Property

        ''' <summary>
        ''' Only RightString is kept in ViewState, and each read builds a new AccessReport from it;
        ''' setting the property also copies the report's IsQuery into IsQuery.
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
            End Set
        End Property

        ''' <summary>
        ''' Only Query goes through NewItem, so only Query is forced to AutoPostBack; Help and Close
        ''' keep whatever their own constructors set.
        ''' </summary>
        Private Sub iStaToolBar_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
            mItems.Add(NewItem(New ItemQuery))
            mItems.Add(New ItemHelp)
            mItems.Add(New ItemClose)
        End Sub

        ''' <summary>
        ''' Enabled is applied at PreRender so that changes made to IsQuery during page events still
        ''' count before GetItemCell draws the button.
        ''' </summary>
        Private Sub iStaToolBar_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
            SetItemEnabled("Query", IsQuery)
        End Sub

    End Class

End Namespace
