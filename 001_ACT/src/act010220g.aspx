<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.act010220g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>act010220g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">courseid</td><td><belneren:iTextBox ID="courseid" runat="server" /></td></tr>
            <tr><td class="title">endcourseid</td><td><belneren:iTextBox ID="endcourseid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="act010220f.aspx?{0}" DataTextField="courseid" HeaderText="courseid" Target="headform" />
            <belneren:iBoundColumn DataTextField="name" HeaderText="name" />
            <belneren:iBoundColumn DataTextField="shortname" HeaderText="shortname" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
