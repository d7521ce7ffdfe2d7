<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="genw_model1.aspx.vb" Inherits="Belneren.Web.Gen.genw_model1" %>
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
                <td colspan="2"><b>第二步：新增程序</b>（系统：<asp:Label ID="processname" runat="server"></asp:Label>）</td>
            </tr>
        </table>
        <belneren:iPanel ID="panel1" runat="server">
            <table cellspacing="1" cellpadding="3" border="0">
                <tr>
                    <td align="right">系统代号：</td>
                    <td><belneren:iTextBox ID="pid" runat="server" ReadOnly="true"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right">程序代码：</td>
                    <td><belneren:iTextBox ID="pgid" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right">程序名称：</td>
                    <td><belneren:iTextBox ID="name" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right">程序类型：</td>
                    <td>
                        <belneren:iDropDownList ID="codept" runat="server">
                            <asp:ListItem Value="01">单档维护</asp:ListItem>
                            <asp:ListItem Value="06">单档查询</asp:ListItem>
                            <asp:ListItem Value="02">单头单身维护</asp:ListItem>
                            <asp:ListItem Value="07">单头单身查询</asp:ListItem>
                        </belneren:iDropDownList>
                    </td>
                </tr>
                <tr>
                    <td align="right">主档：</td>
                    <td><belneren:iDropDownList ID="tbnamem" runat="server"></belneren:iDropDownList></td>
                </tr>
                <tr>
                    <td align="right">明细档：</td>
                    <td><belneren:iDropDownList ID="tbnames" runat="server"></belneren:iDropDownList></td>
                </tr>
                <tr>
                    <td align="right">顺序：</td>
                    <td><belneren:iTextBox ID="porder" runat="server"></belneren:iTextBox></td>
                </tr>
                <tr>
                    <td align="right">日期：</td>
                    <td><belneren:iTextBoxDate ID="ddate" runat="server"></belneren:iTextBoxDate></td>
                </tr>
                <tr>
                    <td align="right">应用类型：</td>
                    <td><belneren:iTextBox ID="codeap" runat="server" Text="01" ReadOnly="true"></belneren:iTextBox></td>
                </tr>
            </table>
            <oish:iHtmlInputHidden ID="isdisplay" runat="server" Value="1" />
        </belneren:iPanel>
        <input type="hidden" id="oPid" runat="server" />
        <asp:Button ID="btnsave" runat="server" Text="上一步" OnClientClick="location.href='genw01.aspx';return false;"></asp:Button>
        <asp:Button ID="Btn1" runat="server" Text="下一步"></asp:Button>
        <br />
        <asp:Label ID="Label1" runat="server" ForeColor="Red"></asp:Label>
    </form>
</body>
</html>
