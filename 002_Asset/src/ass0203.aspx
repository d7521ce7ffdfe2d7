<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.BatchProcessPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0203</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sBatchToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">YearMonth</td><td><belneren:iTextBoxMonth ID="YearMonth" runat="server" /></td></tr>
    </table>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
    </belneren:iPanel>
    <belneren:iDataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" OnPageIndexChanged="Grid1_PageIndexChanged">
        <Columns>
            <belneren:iBoundColumn DataTextField="meansid" HeaderText="meansid" />
            <belneren:iBoundColumn DataTextField="meansname" HeaderText="meansname" />
            <belneren:iBoundColumn DataTextField="begdismonth" HeaderText="begdismonth" />
            <belneren:iBoundColumn DataTextField="purchaseamt" HeaderText="purchaseamt" />
            <belneren:iBoundColumn DataTextField="perioddis" HeaderText="perioddis" />
            <belneren:iBoundColumn DataTextField="cumulatedis" HeaderText="cumulatedis" />
            <belneren:iBoundColumn DataTextField="netvalue" HeaderText="netvalue" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
