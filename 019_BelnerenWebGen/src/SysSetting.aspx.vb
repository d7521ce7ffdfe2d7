' Lets an administrator view and change site-wide settings. Some live as appSettings entries in
' web.config and the rest go through SystemSettings. On the first request the toolbar is set up
' and QueryAction fills the form from both stores. A Run click on the toolbar reaches RunAction,
' which writes the form back to the same places, saving web.config only after the SystemSettings
' values. A separate upload button stores a GIF file as the site logo.
Imports System.Data
Imports System.Data.OleDb
Imports Belneren.Web.Utility
Imports System.Web.UI.WebControls
Imports Belneren.Web.DataAccess
Imports System.Web.UI
Imports System.Web.Util
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Business
Imports System.Xml


Partial Public Class SysSetting1
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setup and loading happen only on the first request, so values a user edits are not
        ' overwritten on postback.
        If Not IsPostBack Then
            btn.DataSchema = "SysSetting"
            btn.UserID = Belneren.Web.Business.Business.Userid
            btn.IsExecute = True
            btn.IsQuery = False
            QueryAction()
        End If

    End Sub


    Private Sub RunAction()
        Dim doc As New XmlDocument
        Dim xmlpath As String = System.IO.Path.Combine(Me.Server.MapPath("~/"), "web.config")

        doc.Load(xmlpath)
        Dim node As XmlNode
        For Each node In doc("configuration")("appSettings")
            ' Comments and whitespace inside appSettings are skipped because they carry no key or
            ' value attributes.
            If node.NodeType <> XmlNodeType.Element Then Continue For
            ' Keys are compared in lower case, so key="ConnectString" matches "connectstring".
            ' Entries with other keys are left as they are, and a listed key missing from the file
            ' is not added.
            Select Case node.Attributes.GetNamedItem("key").Value.ToLower
                Case "connectstring"
                    node.Attributes.GetNamedItem("value").Value = ConnectString.iValue
                Case "databasetype"
                    node.Attributes.GetNamedItem("value").Value = DataBaseType.iValue
                Case "defaultdesktop"
                    node.Attributes.GetNamedItem("value").Value = DefaultDeskTop.iValue
                Case "helpurl"
                    node.Attributes.GetNamedItem("value").Value = HelpUrl.iValue
                Case "uselanguage"
                    node.Attributes.GetNamedItem("value").Value = UseLanguage.iValue
            End Select
        Next
        ' These values go through SystemSettings rather than web.config, so they are stored before
        ' the file save that restarts the site.
        SystemSettings.SaveSetting("longname", LongName.iValue)
        SystemSettings.SaveSetting("shortname", ShortName.iValue)
        SystemSettings.UserField = UserField.iValue
        SystemSettings.CompField = CompField.iValue
        SystemSettings.GroupField = GroupField.iValue
        SystemSettings.isSingleUserLogin = SingleUserLogin.Checked
        SystemSettings.CookieTimeOut = CookiesTimeOut.iValue
        SystemSettings.SaveSetting("EIP", EIP.iValue)
        ' web.config last: the host restarts the site as soon as it changes
        doc.Save(xmlpath)
        doc = Nothing

        ' The confirmation is shown only after both stores are written; an exception above skips
        ' it.
        btn.MsgBox(iMessage.GetString("Save_Success"))

    End Sub

    Private Sub QueryAction()
        Dim doc As New XmlDocument
        Dim xmlpath As String = System.IO.Path.Combine(Me.Server.MapPath("~/"), "web.config")

        doc.Load(xmlpath)
        Dim node As XmlNode
        ' The same walk as in RunAction, with each matching entry copied into its form control
        ' instead.
        For Each node In doc("configuration")("appSettings")
            If node.NodeType <> XmlNodeType.Element Then Continue For
            Select Case node.Attributes.GetNamedItem("key").Value.ToLower
                Case "connectstring"
                    ConnectString.iValue = node.Attributes.GetNamedItem("value").Value
                Case "databasetype"
                    DataBaseType.iValue = node.Attributes.GetNamedItem("value").Value
                Case "defaultdesktop"
                    DefaultDeskTop.iValue = node.Attributes.GetNamedItem("value").Value
                Case "uselanguage"
                    UseLanguage.iValue = node.Attributes.GetNamedItem("value").Value
                Case "helpurl"
                    HelpUrl.iValue = node.Attributes.GetNamedItem("value").Value
            End Select
        Next

        doc = Nothing

        ' These reads mirror the writes in RunAction, so a setting added to one method needs the
        ' matching line in the other.
        LongName.Text = SystemSettings.GetSetting("longname")
        ShortName.Text = SystemSettings.GetSetting("shortname")
        UserField.Text = SystemSettings.UserField
        CompField.Text = SystemSettings.CompField
        GroupField.iValue = SystemSettings.GroupField
        SingleUserLogin.Checked = SystemSettings.isSingleUserLogin
        CookiesTimeOut.iValue = SystemSettings.CookieTimeOut
        EIP.iValue = SystemSettings.GetSetting("EIP")
    End Sub

    Protected Sub UpLoadBtn_Click(sender As Object, e As EventArgs) Handles UpLoadBtn.Click
        If FileUpload1.HasFile = True Then
            ' The extension is compared in lower case, so ".GIF" is accepted as well.
            Select Case System.IO.Path.GetExtension(FileUpload1.PostedFile.FileName).ToLower
                Case ".gif"
                    ' The upload is always saved under the same name, replacing any earlier logo.
                    FileUpload1.PostedFile.SaveAs(Request.PhysicalApplicationPath + "images/DefaultLogo.gif")
                Case Else

                    ' Any other file type is rejected without being saved.
                    btn.MsgBox("")

            End Select
        End If
    End Sub

    Private Sub btn_ToolBarClick(sender As Object, e As EventArgs) Handles btn.ToolBarClick
        ' Only the Run button is handled; other toolbar buttons do nothing on this page.
        Select Case btn.ButtonID
            Case iButtonID.Run
                RunAction()
        End Select
    End Sub
End Class
