<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.UserInfo" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eis.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <table class="desk">
        <tr><td>User</td><td><belneren:iLabel ID="Userid" runat="server" /></td></tr>
        <tr><td>Name</td><td><belneren:iLabel ID="UserName" runat="server" /></td></tr>
        <tr><td>Role</td><td><belneren:iLabel ID="UserRole" runat="server" /></td></tr>
    </table>
    </form>
</body>
</html>
