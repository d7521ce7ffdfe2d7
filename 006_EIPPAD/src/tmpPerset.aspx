<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.tmpPerset" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <%-- one area (tmpType Area1..Area4) of a role's (tablename desktoproleh) or the user's (desktoph) desktop:
         F1/F2 fixed parts, F3 a list of programs (ticked pgids in delRecord), HIS the history, URL a link, GRA one program --%>
    <table class="desk">
        <tr><td>Code</td><td>
            <belneren:iDropDownList ID="Code" runat="server">
                <asp:ListItem Value="F1">F1</asp:ListItem>
                <asp:ListItem Value="F2">F2</asp:ListItem>
                <asp:ListItem Value="F3">F3</asp:ListItem>
                <asp:ListItem Value="HIS">HIS</asp:ListItem>
                <asp:ListItem Value="URL">URL</asp:ListItem>
                <asp:ListItem Value="GRA">GRA</asp:ListItem>
            </belneren:iDropDownList>
        </td></tr>
        <tr><td>F3</td><td><belneren:iDropDownList ID="Pid" runat="server" AutoPostBack="true" OnSelectedIndexChanged="Pid_SelectedIndexChanged" /></td></tr>
        <tr><td></td><td>
            <belneren:iGridView ID="GridView1" runat="server" AutoGenerateColumns="false">
                <Columns>
                    <asp:TemplateField>
                        <ItemTemplate><input type="checkbox" name="delRecord" value="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("pgid"))) %>" <%# Eval("ischeck") %> /></ItemTemplate>
                    </asp:TemplateField>
                    <asp:BoundField DataField="name" HeaderText="name" />
                </Columns>
            </belneren:iGridView>
        </td></tr>
        <tr><td>URL</td><td><belneren:iTextBox ID="URL" runat="server" Width="300px" /></td></tr>
        <tr><td>GRA</td><td>
            <belneren:iDropDownList ID="Pid2" runat="server" AutoPostBack="true" OnSelectedIndexChanged="Pid2_SelectedIndexChanged" />
            <belneren:iDropDownList ID="Pgid" runat="server" />
        </td></tr>
        <tr><td></td><td><asp:Button ID="SaveBtn" runat="server" Text="Save" OnClick="SaveBtn_Click" /></td></tr>
    </table>
    </form>
</body>
</html>
