<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010104f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010104f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <oish:iHtmlInputHidden ID="name" runat="server" />
            <tr><td class="title">codent</td><td><belneren:iDropDownList ID="codent" runat="server" AutoPostBack="true" OnSelectedIndexChanged="codent_SelectedIndexChanged" /></td></tr>
            <tr><td class="title">hid</td><td><belneren:iDropDownList ID="hid" runat="server" /></td></tr>
            <tr><td class="title">tablename</td><td><belneren:iTextBox ID="tablename" runat="server" /></td></tr>
            <tr><td class="title">hidname</td><td><belneren:iTextBox ID="hidname" runat="server" /></td></tr>
            <tr><td class="title">bodynoname</td><td><belneren:iTextBox ID="bodynoname" runat="server" /></td></tr>
            <tr><td class="title">custidname</td><td><belneren:iTextBox ID="custidname" runat="server" /></td></tr>
            <tr><td class="title">ddatename</td><td><belneren:iTextBox ID="ddatename" runat="server" /></td></tr>
            <tr><td class="title">proidname</td><td><belneren:iTextBox ID="proidname" runat="server" /></td></tr>
            <tr><td class="title">unipname</td><td><belneren:iTextBox ID="unipname" runat="server" /></td></tr>
            <tr><td class="title">qtyname</td><td><belneren:iTextBox ID="qtyname" runat="server" /></td></tr>
            <tr><td class="title">amtname</td><td><belneren:iTextBox ID="amtname" runat="server" /></td></tr>
            <tr><td class="title">taxvalname</td><td><belneren:iTextBox ID="taxvalname" runat="server" /></td></tr>
            <tr><td class="title">creditname</td><td><belneren:iTextBox ID="creditname" runat="server" /></td></tr>
            <tr><td class="title">closedname</td><td><belneren:iTextBox ID="closedname" runat="server" /></td></tr>
            <tr><td class="title">salesname</td><td><belneren:iTextBox ID="salesname" runat="server" /></td></tr>
            <tr><td class="title">screditname</td><td><belneren:iTextBox ID="screditname" runat="server" /></td></tr>
            <tr><td class="title">ncreditname</td><td><belneren:iTextBox ID="ncreditname" runat="server" /></td></tr>
            <tr><td class="title">ordidname</td><td><belneren:iTextBox ID="ordidname" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
