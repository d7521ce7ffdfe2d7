<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010305a" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010305a</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">endddate</td><td><belneren:iSelectDate ID="endddate" runat="server" /></td></tr>
            <tr><td class="title">begyymm</td><td><belneren:iTextBoxMonth ID="begyymm" runat="server" /></td></tr>
            <tr><td class="title">endyymm</td><td><belneren:iTextBoxMonth ID="endyymm" runat="server" /></td></tr>
            <tr><td class="title">begvendid</td><td><belneren:iTextBox ID="begvendid" runat="server" /></td></tr>
            <tr><td class="title">endvendid</td><td><belneren:iTextBox ID="endvendid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
