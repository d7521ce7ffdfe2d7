<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ass0102g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0102g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <oish:iHtmlInputHidden ID="compid" runat="server" />
    <table>
            <tr><td class="title">classhid</td><td><belneren:iDropDownInput ID="classhid" runat="server" OnSelectedChange="classhid_OnSelectedChange" /></td></tr>
            <tr><td class="title">classmid</td><td><belneren:iDropDownInput ID="classmid" runat="server" OnSelectedChange="classmid_OnSelectedChange" /></td></tr>
            <tr><td class="title">classbid</td><td><belneren:iDropDownInput ID="classbid" runat="server" /></td></tr>
            <tr><td class="title">meansid</td><td><belneren:iTextBox ID="meansid" runat="server" /></td></tr>
            <tr><td class="title">endmeansid</td><td><belneren:iTextBox ID="endmeansid" runat="server" /></td></tr>
            <tr><td class="title">meansname</td><td><belneren:iTextBox ID="meansname" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="ass0102f.aspx?{0}" DataTextField="meansid" HeaderText="meansid" Target="headform" />
            <belneren:iBoundColumn DataTextField="meansname" HeaderText="meansname" />
            <belneren:iBoundColumn DataTextField="spec" HeaderText="spec" />
            <belneren:iBoundColumn DataTextField="purchasedate" HeaderText="purchasedate" />
            <belneren:iBoundColumn DataTextField="deptid" HeaderText="deptid" />
            <belneren:iBoundColumn DataTextField="netvalue" HeaderText="netvalue" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
