<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010303a" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010303a</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">begyymm</td><td><belneren:iTextBoxMonth ID="begyymm" runat="server" /></td></tr>
            <tr><td class="title">endyymm</td><td><belneren:iTextBoxMonth ID="endyymm" runat="server" /></td></tr>
            <tr><td class="title">begcustid</td><td><belneren:iTextBox ID="begcustid" runat="server" /></td></tr>
            <tr><td class="title">endcustid</td><td><belneren:iTextBox ID="endcustid" runat="server" /></td></tr>
            <tr><td class="title">begddate</td><td><belneren:iTextBoxDate ID="begddate" runat="server" /></td></tr>
            <tr><td class="title">endddate</td><td><belneren:iTextBoxDate ID="endddate" runat="server" /></td></tr>
            <tr><td class="title">begordid</td><td><belneren:iTextBox ID="begordid" runat="server" /></td></tr>
            <tr><td class="title">endordid</td><td><belneren:iTextBox ID="endordid" runat="server" /></td></tr>
            <tr><td class="title">begempid</td><td><belneren:iTextBox ID="begempid" runat="server" /></td></tr>
            <tr><td class="title">endempid</td><td><belneren:iTextBox ID="endempid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
