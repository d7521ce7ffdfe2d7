Imports System.ComponentModel
Imports Belneren.Web.UI.WebControls

''' <summary>
''' 報表工具列: 頁面沒有設定權限時, 第一次載入依使用者與程式代號套用權限(AccessRight.SetUserRight)
''' </summary>
<Designer(GetType(sReportToolBarDesigner))> _
Public Class sReportToolBar
    Inherits iReportToolBar

    Private Sub sReportToolBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This runs only at run time, on the first request, when no rights were set on the toolbar
        ' beforehand and a program ID is given. Postbacks do not apply the rights again.
        If Not Me.DesignMode AndAlso Not Page.IsPostBack AndAlso ButtonsRight Is Nothing AndAlso ProgramID <> "" Then
            AccessRight.SetUserRight(Me)
        End If
    End Sub

End Class
