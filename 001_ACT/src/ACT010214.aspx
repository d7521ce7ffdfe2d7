<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT010214" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT010214</title>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <Belneren:sBatchToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">beghid</td><td><belneren:iTextBox ID="beghid" runat="server" /></td></tr>
            <tr><td class="title">endhid</td><td><belneren:iTextBox ID="endhid" runat="server" /></td></tr>
            <tr><td class="title">begddate</td><td><belneren:iSelectDate ID="begddate" runat="server" /></td></tr>
            <tr><td class="title">endddate</td><td><belneren:iSelectDate ID="endddate" runat="server" /></td></tr>
    </table>
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
    </belneren:iPanel>
        <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false">
            <Columns>
                <belneren:iBoundField DataValueField="hid" HeaderText="hid" />
                <belneren:iBoundField DataValueField="ddate" HeaderText="ddate" />
                <belneren:iBoundField DataValueField="deval" HeaderText="deval" />
                <belneren:iBoundField DataValueField="crval" HeaderText="crval" />
            </Columns>
        </belneren:iEditGridView>
    </form>
</body>
</html>
