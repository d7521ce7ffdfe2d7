<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ass0306" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0306</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">inclasshid</td><td><belneren:iDropDownList ID="inclasshid" runat="server" /></td></tr>
            <tr><td class="title">inmeansid</td><td><belneren:iTextBox ID="inmeansid" runat="server" /></td></tr>
            <tr><td class="title">endinmeansid</td><td><belneren:iTextBox ID="endinmeansid" runat="server" /></td></tr>
            <tr><td class="title">inmeansname</td><td><belneren:iTextBox ID="inmeansname" runat="server" /></td></tr>
            <tr><td class="title">indate</td><td><belneren:iSelectDate ID="indate" runat="server" /></td></tr>
            <tr><td class="title">endindate</td><td><belneren:iSelectDate ID="endindate" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
