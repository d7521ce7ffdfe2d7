<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.MeansTransactionEditPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0204f</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <oish:iHtmlInputHidden ID="bodyno" runat="server" />
            <oish:iHtmlInputHidden ID="IHtmlInputHidden1" runat="server" />
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">empid</td><td><belneren:iDropDownInput ID="empid" runat="server" /></td></tr>
            <tr><td class="title">meansid</td><td><belneren:iDropDownInput ID="meansid" runat="server" /></td></tr>
            <tr><td class="title">odeptid</td><td><belneren:iDropDownInput ID="odeptid" runat="server" /></td></tr>
            <tr><td class="title">ddeptid</td><td><belneren:iDropDownInput ID="ddeptid" runat="server" /></td></tr>
            <tr><td class="title">ocodeasw</td><td><belneren:iDropDownInput ID="ocodeasw" runat="server" /></td></tr>
            <tr><td class="title">dcodeasw</td><td><belneren:iDropDownInput ID="dcodeasw" runat="server" /></td></tr>
            <tr><td class="title">memo</td><td><belneren:iTextBox ID="memo" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
