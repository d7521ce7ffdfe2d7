<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010202g" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010202g</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title"><asp:Label ID="FQ_INC010202g_ddate" runat="server" /></td><td><belneren:iSelectDate ID="begddate" runat="server" /> ~ <belneren:iSelectDate ID="endddate" runat="server" /></td></tr>
            <tr><td class="title"><asp:Label ID="FQ_INC010202g_vend" runat="server" /></td><td><belneren:iTextBox ID="begvendid" runat="server" /> ~ <belneren:iTextBox ID="endvendid" runat="server" /></td></tr>
    </table>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="15" OnPageIndexChanged="Grid1_PageIndexChanged" OnSearchData="Grid1_SearchData">
        <Columns>
            <asp:TemplateColumn><ItemTemplate><asp:CheckBox ID="sel" runat="server" /></ItemTemplate></asp:TemplateColumn>
            <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="INC010202f.aspx?{0}" DataTextField="hid" HeaderText="hid" Target="headform" />
            <belneren:iBoundColumn DataTextField="ddate" HeaderText="ddate" />
            <belneren:iBoundColumn DataTextField="vendid" HeaderText="vendid" />
            <belneren:iBoundColumn DataTextField="precheck" HeaderText="precheck" />
            <belneren:iBoundColumn DataTextField="total" HeaderText="total" />
            <belneren:iBoundColumn DataTextField="hid" HeaderText="hid" Visible="false" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
