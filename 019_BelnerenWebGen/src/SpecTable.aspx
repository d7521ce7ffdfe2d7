<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SpecTable.aspx.vb" Inherits="Belneren.Web.Gen.SpecTableg" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>虛擬資料表</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iMasterGridToolBar ID="btn" runat="server"></belneren:iMasterGridToolBar>
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="流程："></belneren:iLiteral></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid"></belneren:iDropDownList></td>
                <td align="right"><belneren:iLiteral ID="ILiteral2" runat="server" Text="資料表："></belneren:iLiteral></td>
                <td><belneren:iTextBox ID="tbid" runat="server"></belneren:iTextBox></td>
                <td><a href="SpecHandle.aspx?mode=table&amp;tbid=" target="_blank">新增</a></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="Grid1" runat="server" AllowPaging="true" PageSize="15">
            <Columns>
                <asp:TemplateColumn>
                    <ItemTemplate><input type="checkbox" name="delRecord" value="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("tbid"))) %>" /></ItemTemplate>
                </asp:TemplateColumn>
                <belneren:iHyperLinkColumn DataNavigateUrlField="tbid" DataNavigateUrlFormatString="SpecHandle.aspx?mode=table&amp;tbid={0}" DataTextField="tbid" Target="_blank" />
                <asp:BoundColumn DataField="name"></asp:BoundColumn>
                <asp:BoundColumn DataField="pid"></asp:BoundColumn>
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
