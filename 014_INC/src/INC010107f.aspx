<%@ Page Language="C#" AutoEventWireup="true" Inherits="INC.INC010107f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>INC010107f</title>
</head>
<body>
    <form id="Form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
            <oish:iHtmlInputHidden ID="type" runat="server" />
            <tr><td class="title">hid</td><td><belneren:iTextBox ID="hid" runat="server" /></td></tr>
            <tr><td class="title">name</td><td><belneren:iTextBox ID="name" runat="server" /></td></tr>
            <tr><td class="title">codeias</td><td><belneren:iRadioButtonList ID="codeias" runat="server" RepeatDirection="Horizontal" /></td></tr>
            <tr><td class="title">courseid</td><td><belneren:iDropDownInput ID="courseid" runat="server" /></td></tr>
            <tr><td class="title">codeity</td><td><belneren:iDropDownList ID="codeity" runat="server" /></td></tr>
            <tr><td class="title">cdit</td><td><belneren:iRadioButtonList ID="cdit" runat="server" RepeatDirection="Horizontal" /></td></tr>
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
