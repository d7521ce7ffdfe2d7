<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ass0304" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0304</title>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">inclasshid</td><td><belneren:iDropDownList ID="inclasshid" runat="server" AutoPostBack="true" OnSelectedIndexChanged="inclasshid_SelectedIndexChanged" /></td></tr>
            <tr><td class="title">inclassmid</td><td><asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate><belneren:iDropDownList ID="inclassmid" runat="server" AutoPostBack="true" OnSelectedIndexChanged="inclassmid_SelectedIndexChanged" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title">inclassbid</td><td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate><belneren:iDropDownList ID="inclassbid" runat="server" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title">date</td><td><belneren:iSelectDate ID="date" runat="server" /></td></tr>
            <tr><td class="title">enddate</td><td><belneren:iSelectDate ID="enddate" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
