<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPFREE.tbMainMenu" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIP</title>
    <link href="eipfree.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <%-- the portal's main menu bar: desktop, settings, logout --%>
    <div class="topbar">
        EIP
        <a href="Default.aspx" target="_top">Desktop</a>
        <a href="Settings.aspx" target="_top">Settings</a>
        <a href="Logout.aspx" target="_top">Logout</a>
    </div>
    </form>
</body>
</html>
