<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010106g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010106g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">compid</td><td><belneren:iTextBox ID="compid" runat="server" /></td></tr>
            <tr><td class="title">endcompid</td><td><belneren:iTextBox ID="endcompid" runat="server" /></td></tr>
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">endhid</td><td><belneren:iTextBox ID="endhid" runat="server" /></td></tr>
            <tr><td class="title">rownum</td><td><belneren:iTextBoxNumeric ID="rownum" runat="server" /></td></tr>
            <tr><td class="title">headbr</td><td><belneren:iTextBoxNumeric ID="headbr" runat="server" /></td></tr>
            <tr><td class="title">headbrsize</td><td><belneren:iTextBoxNumeric ID="headbrsize" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="INC010106f.aspx?{0}" DataTextField="hid" HeaderText="hid" Target="headform" />
            <belneren:iBoundColumn DataTextField="compid" HeaderText="compid" />
            <belneren:iBoundColumn DataTextField="pagesize" HeaderText="pagesize" />
            <belneren:iBoundColumn DataTextField="rownum" HeaderText="rownum" />
            <belneren:iBoundColumn DataTextField="prfont" HeaderText="prfont" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
