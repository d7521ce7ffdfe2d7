<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.VerifyDpwd" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Dynamic password</title>
    <link href="eis.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <p><asp:Literal ID="LB_INPUT" runat="server" /></p>
    <asp:TextBox ID="dpwd" runat="server" MaxLength="6" autocomplete="one-time-code" />
    <asp:Button ID="btnVerify" runat="server" Text="OK" OnClick="btnVerify_Click" />
    <p><asp:Literal ID="LBmyTimer" runat="server" Text="Timer" /> <span id="timer">300</span> <asp:Literal ID="LBS" runat="server" Text="s" /></p>
    <script type="text/javascript">
        var left = 300;
        window.setInterval(function () { if (left > 0) document.getElementById('timer').innerHTML = --left; }, 1000);
    </script>
    </form>
</body>
</html>
