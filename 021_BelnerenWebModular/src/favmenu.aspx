<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.favmenu" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>favmenu</title>
    <link href="styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <%-- 使用者的捷徑(apfavorates.isshortcut) --%>
        <asp:Table ID="MenuGrid" runat="server" CellPadding="0" CellSpacing="0" />
    </form>
</body>
</html>
