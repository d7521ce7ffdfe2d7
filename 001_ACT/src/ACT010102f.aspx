<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.ACT010102f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ACT010102f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="codeacp" runat="server" />
            <tr><td class="title">compid</td><td><belneren:iTextBox ID="compid" runat="server" /></td></tr>
            <tr><td class="title">codeact</td><td><belneren:iDropDownList ID="codeact" runat="server" /></td></tr>
            <tr><td class="title">codeaci</td><td><belneren:iDropDownList ID="codeaci" runat="server" /></td></tr>
            <tr><td class="title">deptid</td><td><belneren:iDropDownList ID="deptid" runat="server" /></td></tr>
            <tr><td class="title">actno31</td><td><belneren:iCheckBox ID="actno31" runat="server" /></td></tr>
            <tr><td class="title">codeacz</td><td><belneren:iDropDownList ID="codeacz" runat="server" /></td></tr>
            <tr><td class="title">actno01</td><td><belneren:iTextBox ID="actno01" runat="server" /></td></tr>
            <tr><td class="title">actno03</td><td><belneren:iTextBox ID="actno03" runat="server" /></td></tr>
            <tr><td class="title">actno04</td><td><belneren:iTextBox ID="actno04" runat="server" /></td></tr>
            <tr><td class="title">actno06</td><td><belneren:iTextBox ID="actno06" runat="server" /></td></tr>
            <tr><td class="title">actno07</td><td><belneren:iTextBox ID="actno07" runat="server" /></td></tr>
            <tr><td class="title">actno08</td><td><belneren:iTextBox ID="actno08" runat="server" /></td></tr>
            <tr><td class="title">actno15</td><td><belneren:iTextBox ID="actno15" runat="server" /></td></tr>
            <tr><td class="title">actno16</td><td><belneren:iTextBox ID="actno16" runat="server" /></td></tr>
            <tr><td class="title">actno21</td><td><belneren:iTextBox ID="actno21" runat="server" /></td></tr>
            <tr><td class="title">actno25</td><td><belneren:iTextBox ID="actno25" runat="server" /></td></tr>
            <tr><td class="title">actno26</td><td><belneren:iTextBox ID="actno26" runat="server" /></td></tr>
            <tr><td class="title">actno27</td><td><belneren:iTextBox ID="actno27" runat="server" /></td></tr>
            <tr><td class="title">actno29</td><td><belneren:iTextBox ID="actno29" runat="server" /></td></tr>
            <tr><td class="title">actno30</td><td><belneren:iTextBox ID="actno30" runat="server" /></td></tr>
            <tr><td class="title">actno02</td><td><belneren:iTextBox ID="actno02" runat="server" /></td></tr>
            <tr><td class="title">closeddate</td><td><belneren:iTextBoxDate ID="closeddate" runat="server" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
