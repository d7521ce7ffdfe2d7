<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.FixedAssetDetailPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0104bf</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sDetailFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table id="pagebf">
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <oish:iHtmlInputHidden ID="meansid" runat="server" />
            <oish:iHtmlInputHidden ID="bodyno" runat="server" />
            <oish:iHtmlInputHidden ID="mntfixhid" runat="server" />
            <tr><td class="title">codeasi</td><td><belneren:iDropDownList ID="codeasi" runat="server" /></td></tr>
            <tr><td class="title">purchasedate</td><td><belneren:iTextBoxDate ID="purchasedate" runat="server" /></td></tr>
            <tr><td class="title">purchaseamt</td><td><belneren:iTextBoxNumeric ID="purchaseamt" runat="server" /></td></tr>
            <tr><td class="title">usefixed</td><td><belneren:iTextBoxNumeric ID="usefixed" runat="server" /></td></tr>
            <tr><td class="title">useperiod</td><td><belneren:iTextBoxNumeric ID="useperiod" runat="server" /></td></tr>
            <tr><td class="title">overmeasure</td><td><belneren:iTextBoxNumeric ID="overmeasure" runat="server" /></td></tr>
            <tr><td class="title">begdismonth</td><td><belneren:iTextBoxDate ID="begdismonth" runat="server" DateType="ItemIsMonth" /></td></tr>
            <tr><td class="title">enddismonth</td><td><belneren:iTextBoxDate ID="enddismonth" runat="server" DateType="ItemIsMonth" /></td></tr>
            <tr><td class="title">perioddis</td><td><belneren:iTextBoxNumeric ID="perioddis" runat="server" /></td></tr>
            <tr><td class="title">cumulatedis</td><td><belneren:iTextBoxNumeric ID="cumulatedis" runat="server" /></td></tr>
            <tr><td class="title">netvalue</td><td><belneren:iTextBoxNumeric ID="netvalue" runat="server" /></td></tr>
            <tr><td class="title">memo</td><td><belneren:iTextBox ID="memo" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
