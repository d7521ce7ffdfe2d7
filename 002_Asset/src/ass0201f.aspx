<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.AssetRecordEditPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0201f</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <oish:iHtmlInputHidden ID="isimprove" runat="server" />
            <oish:iHtmlInputHidden ID="courseidc" runat="server" />
            <oish:iHtmlInputHidden ID="courseidd" runat="server" />
            <oish:iHtmlInputHidden ID="credit" runat="server" />
            <oish:iHtmlInputHidden ID="scredit" runat="server" />
            <oish:iHtmlInputHidden ID="ncredit" runat="server" />
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">ddate</td><td><belneren:iSelectDate ID="ddate" runat="server" /></td></tr>
            <tr><td class="title">codeasr</td><td><belneren:iDropDownList ID="codeasr" runat="server" /></td></tr>
            <tr><td class="title">meansid</td><td><belneren:iDropDownInput ID="meansid" runat="server" OnSelectedChange="meansid_OnSelectedChange" /></td></tr>
            <tr><td class="title">deptid</td><td><belneren:iDropDownInput ID="deptid" runat="server" /></td></tr>
            <tr><td class="title">amount</td><td><belneren:iTextBoxNumeric ID="amount" runat="server" /></td></tr>
            <tr><td class="title">codetx</td><td><belneren:iDropDownList ID="codetx" runat="server" /></td></tr>
            <tr><td class="title">taxrate</td><td><belneren:iTextBoxNumeric ID="taxrate" runat="server" /></td></tr>
            <tr><td class="title">taxvalue</td><td><belneren:iTextBoxNumeric ID="taxvalue" runat="server" /></td></tr>
            <tr><td class="title">memo</td><td><belneren:iTextBox ID="memo" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
