<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GEN0201bg.aspx.vb" Inherits="Belneren.Web.Gen.GEN0201bg" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>說明文字</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server">
        <belneren:iDetailGridToolBar ID="btn" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right">類別：</td>
                <td><belneren:iDropDownList ID="codetype" runat="server" AutoPostBack="true"><asp:ListItem Value="" Text="" /></belneren:iDropDownList></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="Grid1" runat="server" AllowPaging="true" PageSize="15" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="delRecord" value="<%# Eval("bodyno") %>" /></ItemTemplate></asp:TemplateColumn>
                <belneren:iHyperLinkColumn DataNavigateUrlField="bodyno" DataNavigateUrlFormatString="GEN0201bf.aspx?bodyno={0}" DataTextField="porder" HeaderText="porder" Target="bodyform" />
                <belneren:iBoundColumn DataTextField="memo" HeaderText="memo" />
                <belneren:iBoundColumn DataTextField="porder" HeaderText="porder" />
                <belneren:iBoundColumn DataTextField="codetype" HeaderText="codetype" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
