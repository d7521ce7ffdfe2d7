<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="genw01.aspx.vb" Inherits="Belneren.Web.Gen.genw01" %>
<%@ Register TagPrefix="belneren" Namespace="Belneren.Web.UI.WebControls" Assembly="Belneren.Web" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>程序产生向导</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td colspan="2"><b>第一步：选择或新增系统</b></td>
            </tr>
            <tr>
                <td align="right">选择系统：</td>
                <td><belneren:iDropDownList ID="opid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid"></belneren:iDropDownList></td>
            </tr>
        </table>
        <belneren:iPanel ID="panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr>
                    <td align="right">系统代号：</td>
                    <td><belneren:iTextBox ID="pid" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right">系统名称：</td>
                    <td><belneren:iTextBox ID="name" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right">顺序：</td>
                    <td><belneren:iTextBox ID="porder" runat="server"></belneren:iTextBox></td>
                </tr>
            </table>
        </belneren:iPanel>
        <asp:Button ID="btnsave" runat="server" Text="下一步"></asp:Button>
        <br />
        <asp:Label ID="Label1" runat="server" ForeColor="Red"></asp:Label>
    </form>
</body>
</html>
