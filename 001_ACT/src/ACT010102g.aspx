<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT010102g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT010102g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">compid</td><td><belneren:iDropDownList ID="compid" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="ACT010102f.aspx?{0}" DataTextField="compid" HeaderText="compid" Target="headform" />
            <belneren:iBoundColumn DataTextField="comp_name" HeaderText="comp_name" />
            <belneren:iBoundColumn DataTextField="comp_longname" HeaderText="comp_longname" />
            <belneren:iBoundColumn DataTextField="closeddate" HeaderText="closeddate" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
