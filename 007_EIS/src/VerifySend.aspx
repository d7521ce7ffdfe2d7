<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.VerifySend" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Send</title>
    <link href="eis.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <asp:RadioButtonList ID="sendRBL" runat="server">
        <asp:ListItem Value="mail" Selected="True">E-mail</asp:ListItem>
        <asp:ListItem Value="sms">SMS</asp:ListItem>
    </asp:RadioButtonList>
    <asp:Button ID="BtnSend" runat="server" Text="OK" OnClick="BtnSend_Click" />
    </form>
</body>
</html>
