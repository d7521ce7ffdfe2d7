' Shows one record in Panel1 for editing and saves it from the toolbar. On first load it sends
' pgid to the toolbar as pgid2 and, unless npg is newload, queries the record and switches to edit
' mode. Save then writes the panel back and reloads the body.
Imports Belneren.Web.Business
Imports Belneren.Web.UI
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Public Class GEN0201f
    Inherits System.Web.UI.Page


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' Schema and container are set on every request, postbacks included, because the toolbar
        ' click handler's db_Update relies on them.
        btn.DataSchema = "GEN0201f"
        btn.DataContainer = Panel1

        AccessRight.SetUserRight(btn)

        If Not IsPostBack Then

            Dim colct As New System.Collections.Specialized.NameValueCollection
            colct.Add("pgid2", Request.QueryString("pgid"))
            btn.Head2Body = colct
            ' Any npg other than newload, including a missing one, loads the record and sets edit
            ' mode. With newload, PgMode is left unchanged.
            If Request.QueryString("npg") <> "newload" Then
                Dim dr As DataRow = iXmlProcess.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                btn.PgMode = PageMode.Edit
            End If
            colct = Nothing

        End If
    End Sub

#Region " Web Form 設計工具產生的程式碼 "

    '開發工具需要此呼叫。
    Private Sub InitializeComponent()

    End Sub
#End Region

    Private Sub btn_ToolBarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.ToolBarClick
        ' Saving needs edit mode, which Page_Load sets only after it has loaded a record.
        If btn.ButtonID = iButtonID.Save And btn.PgMode = PageMode.Edit Then
            iXmlProcess.db_Update(Panel1, btn.DataSchema) '執行xml儲存，顯示儲存成功訊息
            btn.MsgBox(iMessage.GetString("Save_Success"), PageMode.Edit)

            Dim colct As New System.Collections.Specialized.NameValueCollection
            ' After the save, pgid2 comes from the pgid control, not from the query string, before
            ' the body is reloaded and user rights are applied again.
            colct.Add("pgid2", pgid.iValue)
            btn.Head2Body = colct
            btn.LoadBody()
            btn.SetUserRight()
        End If

    End Sub

End Class
