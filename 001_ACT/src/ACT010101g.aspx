<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT010101g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT010101g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">groupid</td><td><belneren:iTextBox ID="groupid" runat="server" /></td></tr>
            <tr><td class="title">endgroupid</td><td><belneren:iTextBox ID="endgroupid" runat="server" /></td></tr>
            <tr><td class="title">cdit</td><td><belneren:iDropDownList ID="cdit" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="ACT010101f.aspx?{0}" DataTextField="groupid" HeaderText="groupid" Target="headform" />
            <belneren:iBoundColumn DataTextField="name" HeaderText="name" />
            <belneren:iBoundColumn DataTextField="apcodeb_othername" HeaderText="apcodeb_othername" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
