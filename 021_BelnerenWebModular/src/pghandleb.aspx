<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.pghandle" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>pghandleb</title>
    <link href="styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="common.js"></script>
</head>
<body class="pghandle">
    <asp:Literal ID="Frames" runat="server" />
</body>
</html>
