<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010107g" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010107g</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <oish:iHtmlInputHidden ID="type" runat="server" />
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">endhid</td><td><belneren:iTextBox ID="endhid" runat="server" /></td></tr>
            <tr><td class="title">name</td><td><belneren:iTextBox ID="name" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" ShowCheckBox="true" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="INC010107f.aspx?{0}" DataTextField="hid" HeaderText="hid" Target="headform" />
            <belneren:iBoundColumn DataTextField="name" HeaderText="name" />
            <belneren:iBoundColumn DataTextField="codeias" HeaderText="codeias" />
            <belneren:iBoundColumn DataTextField="courseid" HeaderText="courseid" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
