<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ClassCascadePage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0302</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">inclasshid</td><td><belneren:iDropDownInput ID="inclasshid" runat="server" OnSelectedChange="inclasshid_OnSelectedChange" /></td></tr>
            <tr><td class="title">inclassmid</td><td><asp:UpdatePanel ID="up1" runat="server"><ContentTemplate><belneren:iDropDownInput ID="inclassmid" runat="server" OnSelectedChange="inclassmid_OnSelectedChange" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title">inclassbid</td><td><asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate><belneren:iDropDownInput ID="inclassbid" runat="server" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title">indeptid</td><td><belneren:iDropDownList ID="indeptid" runat="server" /></td></tr>
            <tr><td class="title">incodeasc</td><td><belneren:iDropDownList ID="incodeasc" runat="server" /></td></tr>
            <tr><td class="title">begmeansid</td><td><belneren:iTextBox ID="begmeansid" runat="server" /></td></tr>
            <tr><td class="title">endmeansid</td><td><belneren:iTextBox ID="endmeansid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
