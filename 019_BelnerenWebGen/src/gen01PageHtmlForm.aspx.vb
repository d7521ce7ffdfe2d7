Imports System
Imports System.Web
Imports System.Web.UI
Imports Belneren.Web.DataAccess
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility
Imports System.Data

Partial Class gen01PageHtmlForm
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The apmodelg row for the gid query value is loaded only on the first request, so
            ' text typed before a postback is not overwritten. A null document column shows as
            ' empty.
            Dim dr As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", ModularService.GetPgid(Request.QueryString("gid")), Request.QueryString("gid"))
            document.Text = IIf(IsDBNull(dr("document")), "", dr("document"))
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim dr As DataRow = iXmlProvider.SelectSingleRecordRunTime("apmodelg", ModularService.GetPgid(Request.QueryString("gid")), Request.QueryString("gid"))
        ' The row is re-read on each click. The text box content is written into its document
        ' column, and then a message box is shown.
        dr("document") = document.Text
        iMessage.MsgBox(Me, "保存成功！")
    End Sub
End Class
