<%@ Page Language="C#" AutoEventWireup="true" Inherits="POR.por0205f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>por0205f</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">empid</td><td><belneren:iDropDownInput ID="empid" runat="server" /></td></tr>
            <tr><td class="title">custid</td><td><belneren:iDropDownInput ID="custid" runat="server" /></td></tr>
            <tr><td class="title">productid</td><td><belneren:iDropDownInput ID="productid" runat="server" /></td></tr>
            <tr><td class="title">num</td><td><belneren:iTextBoxNumeric ID="num" runat="server" /></td></tr>
            <tr><td class="title">amt</td><td><belneren:iTextBoxNumeric ID="amt" runat="server" /></td></tr>
            <tr><td class="title">reason</td><td><belneren:iTextBox ID="reason" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
