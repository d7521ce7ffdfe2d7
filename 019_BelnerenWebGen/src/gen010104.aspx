<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Gen010104.aspx.vb" Inherits="Belneren.Web.Gen.gen010104" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>作業設定匯出</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server">
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="流程：" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
            </tr>
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral2" runat="server" Text="匯出內容：" /></td>
                <td><belneren:iRadioButtonList ID="Code" runat="server" RepeatDirection="Horizontal" /></td>
            </tr>
            <tr>
                <td colspan="2"><belneren:iButton ID="exportprog" runat="server" Text="匯出" /> <asp:Label ID="msg" runat="server" ForeColor="Red" /></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="apmodelGrid" runat="server" AllowPaging="false" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="pgid" value="<%# Eval("pgid") %>" /></ItemTemplate></asp:TemplateColumn>
                <belneren:iBoundColumn DataTextField="pid" HeaderText="pid" />
                <belneren:iBoundColumn DataTextField="name" HeaderText="name" />
                <belneren:iBoundColumn DataTextField="pgid" HeaderText="pgid" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
