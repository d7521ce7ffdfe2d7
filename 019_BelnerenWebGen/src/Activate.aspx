<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="activate.aspx.vb" Inherits="Belneren.Web.Gen.Activate" %>
<%@ Register TagPrefix="belneren" Namespace="Belneren.Web.UI.WebControls" Assembly="Belneren.Web" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>系統啓用</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <table cellspacing="1" cellpadding="3" border="0" align="center">
            <tr>
                <td colspan="2" align="center"><b>系統啓用</b></td>
            </tr>
            <tr>
                <td align="right">產品代號：</td>
                <td><belneren:iLabel ID="ProductCode" runat="server" Text="BELNEREN.WEB"></belneren:iLabel></td>
            </tr>
            <tr>
                <td align="right">產品名稱：</td>
                <td><belneren:iLabel ID="ProductNameCN" runat="server" Text="Belneren Web"></belneren:iLabel></td>
            </tr>
            <tr>
                <td align="right">產品版本：</td>
                <td><belneren:iLabel ID="ProductVersion" runat="server"></belneren:iLabel></td>
            </tr>
            <tr>
                <td align="right">授權編號：</td>
                <td><belneren:iTextBox ID="custid" runat="server" Width="240px"></belneren:iTextBox></td>
            </tr>
            <tr>
                <td align="right">註冊碼：</td>
                <td><belneren:iTextBox ID="ProductNo" runat="server" Width="240px"></belneren:iTextBox></td>
            </tr>
            <tr>
                <td align="right">啓用碼：</td>
                <td><belneren:iTextBox ID="ProductNoRuntime" runat="server" Width="240px"></belneren:iTextBox></td>
            </tr>
            <tr>
                <td colspan="2" align="center"><belneren:iLabel ID="msgErr" runat="server" ForeColor="Red"></belneren:iLabel></td>
            </tr>
            <tr>
                <td colspan="2" align="center">
                    <belneren:iButton ID="ActivateBtn" runat="server" Text="啓用"></belneren:iButton>
                    <asp:Button ID="NoActivateBtn" runat="server" Text="停用"></asp:Button>
                </td>
            </tr>
        </table>
    </form>
</body>
</html>
