<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.ModifyPwd" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eis.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <%-- the first login of a store (?storeid=): the user's new password --%>
    <div class="loginbox">
        <h1>EIS</h1>
        <table border="0" cellpadding="0" cellspacing="0">
            <tr><td>User</td><td><belneren:iTextBox ID="Userid" runat="server" /></td></tr>
            <tr><td>Password</td><td><asp:TextBox ID="OldPwd" runat="server" TextMode="Password" /></td></tr>
            <tr><td>New password</td><td><asp:TextBox ID="NewPwd" runat="server" TextMode="Password" /></td></tr>
            <tr><td>Again</td><td><asp:TextBox ID="NewPwd2" runat="server" TextMode="Password" /></td></tr>
            <tr><td></td><td><asp:Button ID="SaveBtn" runat="server" OnClick="SaveBtn_Click" /></td></tr>
        </table>
    </div>
    </form>
</body>
</html>
