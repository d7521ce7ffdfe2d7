<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GenSource.aspx.vb" Inherits="Belneren.Web.Gen.GenSource" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>產生程式</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iBatchToolBar ID="btn" runat="server"></belneren:iBatchToolBar>
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="流程："></belneren:iLiteral></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid"></belneren:iDropDownList></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="apmodelGrid" runat="server" AllowPaging="false">
            <Columns>
                <asp:TemplateColumn>
                    <ItemTemplate><input type="checkbox" name="pgid" value="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("pgid"))) %>" /></ItemTemplate>
                </asp:TemplateColumn>
                <asp:BoundColumn DataField="pgid"></asp:BoundColumn>
                <asp:BoundColumn DataField="name"></asp:BoundColumn>
                <asp:BoundColumn DataField="codept"></asp:BoundColumn>
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
