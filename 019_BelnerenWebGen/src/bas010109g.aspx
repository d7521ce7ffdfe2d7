<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="bas010109g.aspx.vb" Inherits="Belneren.Web.Gen.bas010109g" %>
<%@ Register TagPrefix="uc" TagName="btnbg" Src="../common/btnbg.ascx" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>自動編號</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="../common/common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <uc:btnbg ID="btnhandle1" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right">編號代碼：</td>
                <td><belneren:iTextBox ID="beghid" runat="server" /> ~ <belneren:iTextBox ID="endhid" runat="server" /></td>
            </tr>
        </table>
        <asp:DataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="20" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="delRecord" value="<%# Eval("hid") %>" /></ItemTemplate></asp:TemplateColumn>
                <asp:HyperLinkColumn DataNavigateUrlField="hid" DataNavigateUrlFormatString="bas010109f.aspx?hid={0}" DataTextField="hid" HeaderText="編號代碼" Target="headform" />
                <asp:BoundColumn DataField="name" HeaderText="名稱" />
                <asp:BoundColumn DataField="maxid" HeaderText="目前編號" />
                <asp:BoundColumn DataField="idlength" HeaderText="長度" />
            </Columns>
        </asp:DataGrid>
    </form>
</body>
</html>
