<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="bas010109f.aspx.vb" Inherits="Belneren.Web.Gen.bas010109f" %>
<%@ Register TagPrefix="uc" TagName="btnbf" Src="../common/btnbf.ascx" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>自動編號</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="../common/common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <uc:btnbf ID="btnhandle1" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr><td align="right">編號代碼：</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
                <tr><td align="right">名稱：</td><td><belneren:iTextBox ID="name" runat="server" /></td></tr>
                <tr><td align="right">目前編號：</td><td><belneren:iTextBox ID="maxid" runat="server" /></td></tr>
                <tr><td align="right">長度：</td><td><belneren:iTextBox ID="idlength" runat="server" /></td></tr>
            </table>
        </belneren:iPanel>
    </form>
</body>
</html>
