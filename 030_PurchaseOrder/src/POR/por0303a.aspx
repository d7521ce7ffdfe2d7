<%@ Page Language="C#" AutoEventWireup="true" Inherits="PurchaseOrder.ProductReportPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>por0303a</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">endddate</td><td><belneren:iTextBox ID="endddate" runat="server" /></td></tr>
            <tr><td class="title">productid</td><td><belneren:iTextBox ID="productid" runat="server" /></td></tr>
            <tr><td class="title">endproductid</td><td><belneren:iTextBox ID="endproductid" runat="server" /></td></tr>
            <tr><td class="title">custid</td><td><belneren:iTextBox ID="custid" runat="server" /></td></tr>
            <tr><td class="title">endcustid</td><td><belneren:iTextBox ID="endcustid" runat="server" /></td></tr>
            <tr><td class="title">yymm</td><td><belneren:iTextBox ID="yymm" runat="server" /></td></tr>
            <tr><td class="title">endyymm</td><td><belneren:iTextBox ID="endyymm" runat="server" /></td></tr>
            <tr><td class="title">userid</td><td><belneren:iTextBox ID="userid" runat="server" /></td></tr>
            <tr><td class="title">enduserid</td><td><belneren:iTextBox ID="enduserid" runat="server" /></td></tr>
            <tr><td class="title">compid</td><td><belneren:iTextBox ID="compid" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
