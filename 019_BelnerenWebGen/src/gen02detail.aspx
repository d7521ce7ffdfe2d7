<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen02Detail.aspx.vb" Inherits="Belneren.Web.Gen.gen02Detail" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>步驟</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="gen01.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iPanel ID="IPanel1" runat="server">
            <table class="form">
                <tr>
                    <td>名稱</td>
                    <td><belneren:iTextBox ID="maintitle" runat="server" />
                        <belneren:iShowDialog ID="ishow" runat="server" DialogUrl="setStyle.aspx" />
                        <belneren:iTextBox ID="dbname" runat="server" style="display:none" /></td>
                </tr>
                <tr>
                    <td>目標</td>
                    <td><belneren:iDropDownList ID="targetchild" runat="server">
                        <asp:ListItem Value="1">程式</asp:ListItem>
                        <asp:ListItem Value="2">連結</asp:ListItem>
                    </belneren:iDropDownList></td>
                </tr>
                <tr>
                    <td>程式</td>
                    <td><belneren:iDropDownList ID="pid2" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid" />
                        <belneren:iDropDownList ID="ghid" runat="server" DataTextField="name" DataValueField="pgid" /></td>
                </tr>
                <tr>
                    <td>連結</td>
                    <td><belneren:iTextBox ID="updid" runat="server" Columns="50" /></td>
                </tr>
                <tr>
                    <td>順序</td>
                    <td><belneren:iTextBox ID="updtime" runat="server" /></td>
                </tr>
                <tr>
                    <td>條件</td>
                    <td><belneren:iTextBox ID="addcondition" runat="server" Columns="50" />
                        <belneren:iTextBox ID="pid" runat="server" style="display:none" />
                        <belneren:iTextBox ID="pgid" runat="server" style="display:none" />
                        <belneren:iTextBox ID="gid" runat="server" style="display:none" /></td>
                </tr>
            </table>
        </belneren:iPanel>
        <asp:Button ID="btnSave" runat="server" />
    </form>
</body>
</html>
