<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT010210" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT010210</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sBatchToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">endddate</td><td><belneren:iSelectDate ID="endddate" runat="server" /></td></tr>
            <tr><td class="title">oldcourseid</td><td><belneren:iTextBox ID="oldcourseid" runat="server" /></td></tr>
            <tr><td class="title">newcourseid</td><td><belneren:iDropDownInput ID="newcourseid" runat="server" /></td></tr>
    </table>
    </form>
</body>
</html>
