<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen010105.aspx.vb" Inherits="Belneren.Web.Gen.gen010105" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>作業設定匯入與複製</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server" enctype="multipart/form-data">
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="匯入檔案：" /></td>
                <td><input id="ImportFile" type="file" runat="server" /></td>
            </tr>
            <tr>
                <td align="right">內容：</td>
                <td><belneren:iRadioButtonList ID="Code" runat="server" RepeatDirection="Horizontal" /></td>
            </tr>
            <tr>
                <td align="right">店家代號：</td>
                <td><belneren:iTextBox ID="Storeid" runat="server" /></td>
            </tr>
            <tr>
                <td colspan="2"><belneren:iButton ID="btnImport" runat="server" Text="匯入" /> <asp:Label ID="msg" runat="server" ForeColor="Red" /></td>
            </tr>
        </table>
        <hr />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral2" runat="server" Text="流程：" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
            </tr>
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral3" runat="server" Text="複製作業：" /></td>
                <td><belneren:iDropDownList ID="OldProgId" runat="server" DataTextField="name" DataValueField="pgid" /></td>
            </tr>
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral4" runat="server" Text="新作業代碼：" /></td>
                <td><belneren:iTextBox ID="NewProgId" runat="server" /></td>
            </tr>
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral5" runat="server" Text="新作業名稱：" /></td>
                <td><belneren:iTextBox ID="ProgName" runat="server" /></td>
            </tr>
            <tr>
                <td align="right">店家代號：</td>
                <td><belneren:iTextBox ID="StoreidCopy" runat="server" /></td>
            </tr>
            <tr>
                <td colspan="2"><belneren:iButton ID="CopyBtn" runat="server" Text="複製" /> <asp:Label ID="msg2" runat="server" ForeColor="Red" /></td>
            </tr>
        </table>
    </form>
</body>
</html>
