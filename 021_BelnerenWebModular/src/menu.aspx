<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.a" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>menu</title>
    <link href="styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <%-- 程式分類選單(approcess);點選開子選單 submenu.aspx?pid= --%>
        <asp:Table ID="tbmainmenu" runat="server" CellPadding="0" CellSpacing="0" />
    </form>
</body>
</html>
