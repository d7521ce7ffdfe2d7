<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.MeansMasterFormPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0104f</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <tr><td class="title">meansid</td><td><belneren:iTextBox ID="meansid" runat="server" /></td></tr>
            <tr><td class="title">meansname</td><td><belneren:iTextBox ID="meansname" runat="server" /></td></tr>
            <tr><td class="title">deptid</td><td><belneren:iDropDownList ID="deptid" runat="server" /></td></tr>
            <tr><td class="title">spec</td><td><belneren:iTextBox ID="spec" runat="server" /></td></tr>
            <tr><td class="title">codeuni</td><td><belneren:iDropDownList ID="codeuni" runat="server" /></td></tr>
            <tr><td class="title">qty</td><td><belneren:iTextBoxNumeric ID="qty" runat="server" /></td></tr>
            <tr><td class="title">codeasv</td><td><belneren:iDropDownList ID="codeasv" runat="server" /></td></tr>
            <tr><td class="title">codeasc</td><td><belneren:iDropDownList ID="codeasc" runat="server" /></td></tr>
            <tr><td class="title">purchaseamt</td><td><belneren:iTextBoxNumeric ID="purchaseamt" runat="server" /></td></tr>
            <tr><td class="title">improveval</td><td><belneren:iTextBoxNumeric ID="improveval" runat="server" /></td></tr>
            <tr><td class="title">cumulatedis</td><td><belneren:iTextBoxNumeric ID="cumulatedis" runat="server" /></td></tr>
            <tr><td class="title">netvalue</td><td><belneren:iTextBoxNumeric ID="netvalue" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
