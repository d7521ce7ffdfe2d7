<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.RiCheng" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <table class="desk">
        <tr><td>Title</td><td><belneren:iTextBox ID="RLTitle" runat="server" Width="300px" /></td></tr>
        <tr><td>Memo</td><td><belneren:iTextBox ID="Memo" runat="server" TextMode="MultiLine" Rows="8" Width="300px" /></td></tr>
        <tr><td></td><td><asp:Button ID="SaveBtn" runat="server" Text="Save" OnClick="SaveBtn_Click" /></td></tr>
    </table>
    </form>
</body>
</html>
