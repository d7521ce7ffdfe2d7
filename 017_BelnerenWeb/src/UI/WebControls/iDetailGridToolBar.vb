Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI.WebControls

Namespace UI.WebControls

    ''' <summary>
    ''' 表身清單工具列: 與主檔清單相同, 刪除權限取表身刪除; 刪除後可重新整理表頭
    ''' </summary>
    Public Class iDetailGridToolBar
        Inherits iMasterGridToolBar

        ''' <summary>
        ''' The base setter runs first, then only the delete right is replaced by the detail delete
        ''' right.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property ButtonsRight() As Belneren.Web.Access.AccessWork
            Get
                Return MyBase.ButtonsRight
            End Get
            Set(ByVal value As Belneren.Web.Access.AccessWork)
                MyBase.ButtonsRight = value
                IsDelete = value.IsDeleteDetail
            End Set
        End Property

        ''' <summary>
        ''' 重新載入表頭(上層框架)
        ''' </summary>
        Public Sub LoadHead()
            ' Reloads the whole parent window rather than a named frame; in a top-level window the
            ' condition fails and nothing happens.
            Page.ClientScript.RegisterStartupScript(GetType(iToolBar), Me.ClientID & "_LoadHead", "if(parent!=window){parent.location.href=parent.location.href;}", True)
        End Sub

    End Class

End Namespace
