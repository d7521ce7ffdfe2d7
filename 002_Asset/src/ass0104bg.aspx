<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ass0104bg" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0104bg</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sDetailGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="ass0104bf.aspx?{0}" DataTextField="bodyno" HeaderText="bodyno" Target="bodyform" />
            <belneren:iBoundColumn DataTextField="apcodeb_othername" HeaderText="apcodeb_othername" />
            <belneren:iBoundColumn DataTextField="purchasedate" HeaderText="purchasedate" />
            <belneren:iBoundColumn DataTextField="purchaseamt" HeaderText="purchaseamt" />
            <belneren:iBoundColumn DataTextField="usefixed" HeaderText="usefixed" />
            <belneren:iBoundColumn DataTextField="netvalue" HeaderText="netvalue" />
            <belneren:iBoundColumn DataTextField="memo" HeaderText="memo" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
