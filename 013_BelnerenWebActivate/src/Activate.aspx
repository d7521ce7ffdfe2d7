<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Activate.aspx.vb" Inherits="Belneren.Web.Activate.Activate" %>
<%@ Register TagPrefix="belneren" Namespace="Belneren.Web.UI.WebControls" Assembly="Belneren.Web" %>
<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html>
<head>
    <title>产品激活</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet">
</head>
<body>
    <form id="Form1" method="post" runat="server">
        <table cellspacing="1" cellpadding="3" border="0" align="center">
            <tr>
                <td colspan="2">
                    <asp:DataGrid ID="ProductGrid" runat="server" AutoGenerateColumns="False" CellPadding="3" BorderWidth="1px">
                        <Columns>
                            <asp:BoundColumn DataField="ProductCode" HeaderText="产品号"></asp:BoundColumn>
                            <asp:BoundColumn DataField="ProductNameCN" HeaderText="产品名称"></asp:BoundColumn>
                            <asp:BoundColumn DataField="ProductVersion" HeaderText="版本"></asp:BoundColumn>
                            <asp:BoundColumn DataField="productno" HeaderText="产品序列号"></asp:BoundColumn>
                            <asp:BoundColumn DataField="islicensed" HeaderText="激活状态"></asp:BoundColumn>
                        </Columns>
                    </asp:DataGrid>
                </td>
            </tr>
            <tr>
                <td align="right">产品号：</td>
                <td><belneren:iTextBox ID="productcode" runat="server" Width="240px"></belneren:iTextBox></td>
            </tr>
            <tr>
                <td align="right">产品序列号：</td>
                <td><belneren:iTextBox ID="productno" runat="server" Width="240px"></belneren:iTextBox></td>
            </tr>
            <tr>
                <td colspan="2" align="center"><belneren:iLabel ID="msgErr" runat="server" ForeColor="Red"></belneren:iLabel></td>
            </tr>
            <tr>
                <td colspan="2" align="center"><asp:Button ID="btnActviate" runat="server" Text="激活"></asp:Button></td>
            </tr>
        </table>
    </form>
</body>
</html>
