<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.tmpRole" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <div class="worktitle">
        <asp:Button ID="AddBtn" runat="server" OnClick="AddBtn_Click" />
        <asp:Button ID="SaveBtn" runat="server" OnClick="SaveBtn_Click" />
        <asp:Button ID="DelBtn" runat="server" OnClick="DelBtn_Click" />
    </div>
    <%-- desktop roles (desktoprole); isdis "true" marks a new row, whose code may be typed --%>
    <belneren:iDataGrid ID="IDataGrid1" runat="server" AutoGenerateColumns="false" OnItemDataBound="IDataGrid1_ItemDataBound">
        <Columns>
            <asp:TemplateColumn>
                <ItemTemplate><input type="checkbox" name="delRecord" value="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("roleid"))) %>" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="roleid">
                <ItemTemplate><belneren:iTextBox ID="RoleId" runat="server" Text='<%# Eval("roleid") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="rolename">
                <ItemTemplate>
                    <belneren:iTextBox ID="RoleName" runat="server" Text='<%# Eval("rolename") %>' />
                    <belneren:iTextBox ID="isdis" runat="server" Text='<%# Eval("isdis") %>' style="display:none" />
                </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
