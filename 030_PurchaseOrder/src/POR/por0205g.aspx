<%@ Page Language="C#" AutoEventWireup="true" Inherits="POR.por0205g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>por0205g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <oish:iHtmlInputHidden ID="compid" runat="server" />
    <table>
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">endhid</td><td><belneren:iTextBox ID="endhid" runat="server" /></td></tr>
            <tr><td class="title">custid</td><td><belneren:iDropDownInput ID="custid" runat="server" /></td></tr>
    </table>
    <div style="display:none">
        <belneren:iSelectDate ID="ddate" runat="server" />
        <belneren:iTextBox ID="productid" runat="server" />
        <belneren:iTextBoxNumeric ID="num" runat="server" />
        <belneren:iTextBoxNumeric ID="amt" runat="server" />
    </div>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="por0205f.aspx?{0}" DataTextField="hid" HeaderText="hid" Target="headform" />
            <belneren:iBoundColumn DataTextField="ddate" HeaderText="ddate" />
            <belneren:iBoundColumn DataTextField="cust_shortname" HeaderText="cust_shortname" />
            <belneren:iBoundColumn DataTextField="products_productname" HeaderText="products_productname" />
            <belneren:iBoundColumn DataTextField="num" HeaderText="num" />
            <belneren:iBoundColumn DataTextField="amt" HeaderText="amt" />
            <belneren:iBoundColumn DataTextField="reason" HeaderText="reason" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
