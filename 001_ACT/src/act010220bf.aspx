<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.act010220bf" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>act010220bf</title>
</head>
<body>
    <form id="Form1" runat="server">
    <Belneren:sDetailFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <tr><td class="title">compid</td><td><belneren:iTextBox ID="compid" runat="server" /></td></tr>
            <tr><td class="title">courseid</td><td><belneren:iTextBox ID="courseid" runat="server" /></td></tr>
            <tr><td class="title">deptid</td><td><belneren:iTextBox ID="deptid" runat="server" /></td></tr>
            <tr><td class="title">yymm</td><td><belneren:iTextBox ID="yymm" runat="server" /></td></tr>
            <tr><td class="title">deval</td><td><belneren:iTextBoxNumeric ID="deval" runat="server" /></td></tr>
            <tr><td class="title">crval</td><td><belneren:iTextBoxNumeric ID="crval" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
