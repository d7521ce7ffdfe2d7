<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SetNextLevelLinkSta.aspx.vb" Inherits="Belneren.Web.Gen.SetNextLevelLinkSta" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SetNextLevelLinkSta</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <table class="form">
            <tr><td class="title"><belneren:iLiteral ID="ILiteral1" runat="server" Text="系統" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate><belneren:iDropDownList ID="pgid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pgid" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral3" runat="server" Text="群組" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate><belneren:iDropDownList ID="gid" runat="server" DataTextField="gid" DataValueField="gid" /></ContentTemplate></asp:UpdatePanel></td></tr>
        </table>
        <asp:Button ID="BtnOK" runat="server" Text="確定" />
    </form>
</body>
</html>
