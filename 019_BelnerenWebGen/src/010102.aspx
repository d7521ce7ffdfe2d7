<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="010102.aspx.vb" Inherits="Belneren.Web.Gen.gen010102" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>資料庫備份</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server">
        <table cellspacing="1" cellpadding="3" border="0">
            <tr><td align="right">資料庫：</td><td><belneren:iTextBox ID="dbName" runat="server" /></td></tr>
            <tr><td align="right">備份路徑：</td><td><belneren:iTextBox ID="backupPath" runat="server" Width="300px" /></td></tr>
            <tr><td colspan="2"><asp:Button ID="btnBackUp" runat="server" Text="備份" /> <asp:Label ID="msg" runat="server" ForeColor="Red" /></td></tr>
        </table>
    </form>
</body>
</html>
