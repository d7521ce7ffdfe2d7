<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.OpenAlerts" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <%-- the messages received (apmessageh), newest first --%>
    <asp:GridView ID="AlertsGV" runat="server" AutoGenerateColumns="false" CssClass="desk">
        <Columns>
            <asp:BoundField DataField="ddate" HeaderText="Date" />
            <asp:BoundField DataField="sender" HeaderText="From" />
            <asp:BoundField DataField="title" HeaderText="Title" />
            <asp:BoundField DataField="memo" HeaderText="Message" />
        </Columns>
    </asp:GridView>
    </form>
</body>
</html>
