<%@ Page Language="C#" AutoEventWireup="true" Inherits="Belneren.Web.WorkFlow.CheckForm" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CheckForm</title>
</head>
<body>
    <form id="form1" runat="server">
    <table>
        <tr><td>審核</td><td><belneren:iDropDownList ID="codek" runat="server" DataTextField="othername" DataValueField="code" /></td>
            <td>原因</td><td><belneren:iDropDownList ID="codekc" runat="server" DataTextField="othername" DataValueField="code" /></td></tr>
        <tr><td>意見</td><td colspan="3"><belneren:iTextBox ID="memo" runat="server" Width="400px" /></td></tr>
    </table>
    <div style="display:none"><belneren:iTextBox ID="bodyno" runat="server" /></div>
    <asp:Button ID="SaveBtn" runat="server" OnClick="SaveBtn_Click" />
    <belneren:iGridView ID="IGridView1" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:BoundField DataField="stepno" />
            <asp:BoundField DataField="uname" />
            <asp:BoundField DataField="ddate" />
            <asp:BoundField DataField="codek" />
            <asp:BoundField DataField="memo" />
        </Columns>
    </belneren:iGridView>
    </form>
</body>
</html>
