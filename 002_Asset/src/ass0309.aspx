<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ass0309" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0309</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">classhid</td><td><belneren:iDropDownList ID="classhid" runat="server" AutoPostBack="true" OnSelectedIndexChanged="classhid_SelectedIndexChanged" /></td></tr>
            <tr><td class="title">classmid</td><td><asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate><belneren:iDropDownList ID="classmid" runat="server" AutoPostBack="true" OnSelectedIndexChanged="classmid_SelectedIndexChanged" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title">classbid</td><td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate><belneren:iDropDownList ID="classbid" runat="server" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title">deptid</td><td><belneren:iDropDownList ID="deptid" runat="server" /></td></tr>
            <tr><td class="title">codeasc</td><td><belneren:iDropDownList ID="codeasc" runat="server" /></td></tr>
            <tr><td class="title">meansid</td><td><belneren:iTextBox ID="meansid" runat="server" /></td></tr>
            <tr><td class="title">endmeansid</td><td><belneren:iTextBox ID="endmeansid" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
