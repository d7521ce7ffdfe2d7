<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ass0102bf" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0102bf</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sDetailFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table id="pagebf">
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <oish:iHtmlInputHidden ID="meansid" runat="server" />
            <tr><td class="title">bodyno</td><td><belneren:iTextBox ID="bodyno" runat="server" /></td></tr>
            <tr><td class="title">deptid</td><td><belneren:iDropDownList ID="deptid" runat="server" /></td></tr>
            <tr><td class="title">codeasw</td><td><belneren:iDropDownList ID="codeasw" runat="server" /></td></tr>
            <tr><td class="title">codeasc</td><td><belneren:iDropDownList ID="codeasc" runat="server" /></td></tr>
            <tr><td class="title">userid</td><td><belneren:iDropDownList ID="userid" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
