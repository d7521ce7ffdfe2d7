<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ApList.aspx.vb" Inherits="Belneren.Web.Gen.GEN010201" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>作業清單</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right">流程：</td>
                <td><belneren:iDropDownList ID="pid" runat="server" DataTextField="name" DataValueField="pid" /></td>
            </tr>
            <tr>
                <td align="right">作業代碼：</td>
                <td><belneren:iTextBox ID="pgid" runat="server" /> ~ <belneren:iTextBox ID="endpgid" runat="server" /></td>
            </tr>
            <tr>
                <td colspan="2"><belneren:iButton ID="BtnExcute" runat="server" Text="匯出Excel" /></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="Grid1" runat="server" AllowPaging="false" BorderWidth="1">
            <Columns>
                <belneren:iBoundColumn DataTextField="pgid" HeaderText="pgid" />
                <belneren:iBoundColumn DataTextField="name" HeaderText="name" />
                <belneren:iBoundColumn HeaderText="ddate" />
                <belneren:iBoundColumn DataTextField="pid" HeaderText="pid" />
                <belneren:iBoundColumn DataTextField="pname" HeaderText="pname" />
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
