<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.DateRangeReportPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0401</title>
</head>
<body>
    <form id="form1" runat="server">
    <belneren:iReportToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <belneren:iPanel ID="InputTable" runat="server">
        <table>
            <tr><td class="title">inddate</td><td><belneren:iSelectDate ID="inddate" runat="server" /></td></tr>
            <tr><td class="title">endinddate</td><td><belneren:iSelectDate ID="endinddate" runat="server" /></td></tr>
            <oish:iHtmlInputHidden ID="compid" runat="server" />
        </table>
    </belneren:iPanel>
    <belneren:iReport ID="iReport1" runat="server" />
    </form>
</body>
</html>
