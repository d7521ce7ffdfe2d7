<%@ Page Language="C#" AutoEventWireup="true" Inherits="PurchaseOrder.ExportBkhQueryPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>por0204g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <oish:iHtmlInputHidden ID="compid" runat="server" />
    <table>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">endddate</td><td><belneren:iSelectDate ID="endddate" runat="server" /></td></tr>
            <tr><td class="title">userid</td><td><belneren:iDropDownInput ID="userid" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="por0204f.aspx?{0}" DataTextField="hid" HeaderText="hid" Target="headform" />
            <belneren:iBoundColumn DataTextField="ddate" HeaderText="ddate" />
            <belneren:iBoundColumn DataTextField="cust_shortname" HeaderText="cust_shortname" />
            <belneren:iBoundColumn DataTextField="apuser_uname" HeaderText="apuser_uname" />
            <belneren:iBoundColumn DataTextField="exhid" HeaderText="exhid" />
            <belneren:iBoundColumn DataTextField="amt" HeaderText="amt" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
