<%@ Page Language="C#" AutoEventWireup="true" Inherits="ACT.act010220f" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>act010220f</title>
</head>
<body>
    <form id="form1" runat="server">
    <Belneren:sMasterFormToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="Panel1" runat="server">
        <table>
            <tr><td class="title">courseid</td><td><belneren:iTextBox ID="courseid" runat="server" /></td></tr>
            <tr><td class="title">name</td><td><belneren:iTextBox ID="name" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    </form>
</body>
</html>
