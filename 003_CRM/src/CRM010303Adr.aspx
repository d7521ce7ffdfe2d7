<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.CRM010303Adr" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CRM010303Adr</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <asp:Button ID="QueryBtn" runat="server" Text="查詢" OnClick="QueryBtn_Click" />
    <belneren:iPanel ID="iEditGridView_HiddenPanel" runat="server">
        <belneren:iTextBox ID="userid" runat="server" />
        <belneren:iTextBox ID="email" runat="server" />
        <belneren:iTextBox ID="memo" runat="server" />
    </belneren:iPanel>
    <belneren:iPanel ID="iEditGridView_ParentRequest" runat="server">
    </belneren:iPanel>
    <belneren:iEditGridView ID="Grid1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <belneren:iBoundField DataValueField="userid" HeaderText="姓名" />
            <belneren:iBoundField DataValueField="email" HeaderText="E-Mail" />
            <belneren:iBoundField DataValueField="memo" HeaderText="備註" />
        </Columns>
    </belneren:iEditGridView>
    </form>
</body>
</html>
