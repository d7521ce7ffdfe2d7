<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010304" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010304</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">yymm</td><td><belneren:iTextBoxMonth ID="yymm" runat="server" /></td></tr>
            <tr><td class="title">empid</td><td><belneren:iTextBox ID="empid" runat="server" /></td></tr>
            <tr><td class="title">endempid</td><td><belneren:iTextBox ID="endempid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
