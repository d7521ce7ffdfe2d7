<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT0202g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT0202g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">endhid</td><td><belneren:iTextBox ID="endhid" runat="server" /></td></tr>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">endddate</td><td><belneren:iSelectDate ID="endddate" runat="server" /></td></tr>
            <tr><td class="title">empid</td><td><belneren:iDropDownList ID="empid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="ACT0202f.aspx?{0}" DataTextField="hid" HeaderText="hid" Target="headform" />
            <belneren:iBoundColumn DataTextField="ddate" HeaderText="ddate" />
            <belneren:iBoundColumn DataTextField="apcodeb_othername" HeaderText="apcodeb_othername" />
            <belneren:iBoundColumn DataTextField="apuser_uname" HeaderText="apuser_uname" />
            <belneren:iBoundColumn DataTextField="deval" HeaderText="deval" />
            <belneren:iBoundColumn DataTextField="crval" HeaderText="crval" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
