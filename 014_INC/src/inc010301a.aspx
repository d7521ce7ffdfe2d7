<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.inc010301a" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>inc010301a</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">yymm</td><td><belneren:iTextBox ID="yymm" runat="server" /></td></tr>
            <tr><td class="title">endyymm</td><td><belneren:iTextBox ID="endyymm" runat="server" /></td></tr>
            <tr><td class="title">custid</td><td><belneren:iTextBox ID="custid" runat="server" /></td></tr>
            <tr><td class="title">endcustid</td><td><belneren:iTextBox ID="endcustid" runat="server" /></td></tr>
            <tr><td class="title">empid</td><td><belneren:iTextBox ID="empid" runat="server" /></td></tr>
            <tr><td class="title">endempid</td><td><belneren:iTextBox ID="endempid" runat="server" /></td></tr>
            <tr><td class="title">ddate</td><td><belneren:iTextBox ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">endddate</td><td><belneren:iTextBox ID="endddate" runat="server" /></td></tr>
            <tr><td class="title">ordid</td><td><belneren:iTextBox ID="ordid" runat="server" /></td></tr>
            <tr><td class="title">endordid</td><td><belneren:iTextBox ID="endordid" runat="server" /></td></tr>
            <tr><td class="title">codequo</td><td><belneren:iTextBox ID="codequo" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
