<%@ Page Language="C#" AutoEventWireup="true" Inherits="PurchaseOrder.ProductQueryPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>por0101g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <oish:iHtmlInputHidden ID="compid" runat="server" />
    <table>
            <tr><td class="title">productid</td><td><belneren:iTextBox ID="productid" runat="server" /></td></tr>
            <tr><td class="title">endproductid</td><td><belneren:iTextBox ID="endproductid" runat="server" /></td></tr>
            <tr><td class="title">codequo</td><td><belneren:iDropDownInput ID="codequo" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="por0101f.aspx?{0}" DataTextField="productid" HeaderText="productid" Target="headform" />
            <belneren:iBoundColumn DataTextField="productname" HeaderText="productname" />
            <belneren:iBoundColumn DataTextField="spec" HeaderText="spec" />
            <belneren:iBoundColumn DataTextField="apcodeb_othername" HeaderText="apcodeb_othername" />
            <belneren:iBoundColumn DataTextField="stprice" HeaderText="stprice" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
