<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.CRM010303Set" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CRM010303Set</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iPanel ID="IPanel1" runat="server">
    <table>
        <tr><td>帳號</td><td><belneren:iTextBox ID="userid" runat="server" ReadOnly="true" /></td></tr>
        <tr><td>E-Mail</td><td><belneren:iTextBox ID="mail" runat="server" /></td></tr>
        <tr><td>SMTP 帳號</td><td><belneren:iTextBox ID="mailuser" runat="server" /></td></tr>
        <tr><td>SMTP 密碼</td><td><belneren:iTextBox ID="mailpwd" runat="server" /></td></tr>
        <tr><td>SMTP 伺服器</td><td><belneren:iTextBox ID="mailsmtp" runat="server" /></td></tr>
        <tr><td>SMTP 連接埠</td><td><belneren:iTextBox ID="mailport" runat="server" /></td></tr>
    </table>
    </belneren:iPanel>
    <asp:Button ID="OKBtn" runat="server" Text="存檔" OnClick="OKBtn_Click" />
    </form>
</body>
</html>
