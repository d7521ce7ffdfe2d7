<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GEN0201f.aspx.vb" Inherits="Belneren.Web.Gen.GEN0201f" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>作業說明</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server">
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="作業代碼：" /></td>
                    <td><belneren:iTextBox ID="pgid" runat="server" /></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="Iliteral2" runat="server" Text="作業名稱：" /></td>
                    <td><belneren:iTextBox ID="name" runat="server" /></td>
                </tr>
                <tr>
                    <td align="right"><belneren:iLiteral ID="ILiteral17" runat="server" Text="說明標題：" /></td>
                    <td><belneren:iTextBox ID="abortname" runat="server" /> <belneren:iShowDialog ID="ishow1" runat="server" Visible="false" /></td>
                </tr>
                <tr>
                    <td align="right">作業說明：</td>
                    <td><belneren:iTextBox ID="playmemo" runat="server" TextMode="MultiLine" Rows="6" Columns="60" /></td>
                </tr>
                <tr>
                    <td></td>
                    <td><a href="#" onclick="window.location.href='gen010401.aspx?pgid='+encodeURIComponent(document.getElementById('pgid').value);return false;">相關作業</a></td>
                </tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
