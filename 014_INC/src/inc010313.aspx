<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.inc010313" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>inc010313</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">endyymm</td><td><belneren:iTextBoxMonth ID="endyymm" runat="server" /></td></tr>
            <tr><td class="title">vendid</td><td><belneren:iTextBox ID="vendid" runat="server" /></td></tr>
            <tr><td class="title">endvendid</td><td><belneren:iTextBox ID="endvendid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
