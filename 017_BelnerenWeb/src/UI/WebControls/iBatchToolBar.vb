Imports System.ComponentModel

Namespace UI.WebControls

    ''' <summary>
    ''' 批次作業工具列: 查詢/執行按鈕引發 ToolBarClick, 由頁面處理
    ''' </summary>
    Public Class iBatchToolBar
        Inherits iToolBar

        <Category("AccessRight")> _
        Public Property IsQuery() As Boolean
            Get
                ' The setter writes the same ViewState key that GetFlag reads.
                Return GetFlag("_IsQuery")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsQuery") = value
            End Set
        End Property

        <Category("AccessRight")> _
        Public Property IsExecute() As Boolean
            Get
                Return GetFlag("_IsExecute")
            End Get
            Set(ByVal value As Boolean)
                ViewState("_IsExecute") = value
            End Set
        End Property

        <Browsable(False)> _
        Public Property ButtonsRight() As Belneren.Web.Access.AccessBatch
            Get
                If ViewState("_ButtonsRight") Is Nothing Then Return Nothing
                ' Builds a new AccessBatch from the stored right string on every get. Changing the
                ' returned object has no effect unless it is assigned back.
                Return New Belneren.Web.Access.AccessBatch(ViewState("_ButtonsRight"))
            End Get
            Set(ByVal value As Belneren.Web.Access.AccessBatch)
                ' Needs a non-Nothing value. It also copies IsQuery and IsExecute, which PreRender
                ' uses; setting either flag afterwards overrides the copy.
                ViewState("_ButtonsRight") = value.RightString
                IsQuery = value.IsQuery
                IsExecute = value.IsExecute
            End Set
        End Property

        Private Sub iBatchToolBar_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
            ' The items are added in order: Query, Execute, Help, Close. Only Query and Execute go
            ' through NewItem.
            mItems.Add(NewItem(New ItemQuery))
            mItems.Add(NewItem(New ItemExecute))
            mItems.Add(New ItemHelp)
            mItems.Add(New ItemClose)
        End Sub

        Private Sub iBatchToolBar_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreRender
            ' The items are enabled at PreRender, so flag changes made during load or in event
            ' handlers still take effect.
            SetItemEnabled("Query", IsQuery)
            SetItemEnabled("Execute", IsExecute)
        End Sub

    End Class

End Namespace
