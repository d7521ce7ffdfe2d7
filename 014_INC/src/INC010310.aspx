<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010310" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010310</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">inbegdate</td><td><belneren:iSelectDate ID="inbegdate" runat="server" /></td></tr>
            <tr><td class="title">inenddate</td><td><belneren:iSelectDate ID="inenddate" runat="server" /></td></tr>
            <tr><td class="title">inbegcustid</td><td><belneren:iTextBox ID="inbegcustid" runat="server" /></td></tr>
            <tr><td class="title">inendcustid</td><td><belneren:iTextBox ID="inendcustid" runat="server" /></td></tr>
            <tr><td class="title">inbegordid</td><td><belneren:iTextBox ID="inbegordid" runat="server" /></td></tr>
            <tr><td class="title">inendordid</td><td><belneren:iTextBox ID="inendordid" runat="server" /></td></tr>
            <tr><td class="title">inbegempid</td><td><belneren:iTextBox ID="inbegempid" runat="server" /></td></tr>
            <tr><td class="title">inendempid</td><td><belneren:iTextBox ID="inendempid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
