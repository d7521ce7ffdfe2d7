<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010306" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010306</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">begcustid</td><td><belneren:iTextBox ID="begcustid" runat="server" /></td></tr>
            <tr><td class="title">endcustid</td><td><belneren:iTextBox ID="endcustid" runat="server" /></td></tr>
            <tr><td class="title">begordid</td><td><belneren:iTextBox ID="begordid" runat="server" /></td></tr>
            <tr><td class="title">endordid</td><td><belneren:iTextBox ID="endordid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
