<%@ Page Language="C#" AutoEventWireup="true" Inherits="SOR.SYJ0205g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SYJ0205g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" DataSchema="SYJ0205g" OnToolBarClick="btn_ToolBarClick" />
    <oish:iHtmlInputHidden ID="compid" runat="server" />
    <table>
            <tr><td class="title">matid</td><td><belneren:iTextBox ID="matid" runat="server" /></td></tr>
            <tr><td class="title">endmatid</td><td><belneren:iTextBox ID="endmatid" runat="server" /></td></tr>
            <tr><td class="title">matname</td><td><belneren:iTextBox ID="matname" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="SYJ0205f.aspx?{0}" DataTextField="matid" HeaderText="matid" Target="headform" />
            <belneren:iBoundColumn DataTextField="matname" HeaderText="matname" />
            <belneren:iBoundColumn DataTextField="safeqty" HeaderText="safeqty" />
            <belneren:iBoundColumn DataTextField="memo" HeaderText="memo" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
