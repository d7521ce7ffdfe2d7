<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen03modelg.aspx.vb" Inherits="Belneren.Web.Gen.gen03modelg" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>表單</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="gen01.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iMasterFormToolBar ID="btn" runat="server" />
        <belneren:iPanel ID="Panel1" runat="server">
            <table class="form">
                <tr><td><belneren:iLiteral ID="ILiteral1" runat="server" Text="表單代號" /></td><td><belneren:iTextBox ID="gid" runat="server" AllowNull="False" Title="表單代號" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral2" runat="server" Text="系統" /></td><td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="True" DataTextField="name" DataValueField="pid" /></td></tr>
                <tr><td><belneren:iLiteral ID="ILiteral3" runat="server" Text="程式" /></td><td><belneren:iDropDownList ID="pgid" runat="server" DataTextField="name" DataValueField="pgid" /></td></tr>
            </table>
        </belneren:iPanel>
        <belneren:iButton ID="Btn1" runat="server" Text="新增欄位" />
    </form>
</body>
</html>
