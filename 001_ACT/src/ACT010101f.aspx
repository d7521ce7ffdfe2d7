<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT010101f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT010101f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <tr><td class="title">groupid</td><td><belneren:iTextBox ID="groupid" runat="server" /></td></tr>
            <tr><td class="title">name</td><td><belneren:iTextBox ID="name" runat="server" /></td></tr>
            <tr><td class="title">cdit</td><td><belneren:iDropDownList ID="cdit" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
