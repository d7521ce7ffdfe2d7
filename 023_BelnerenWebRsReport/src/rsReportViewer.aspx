<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.RsReport.rsReportViewer" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>rsReportViewer</title>
</head>
<body>
    <form id="inc010303a" runat="server">
    <belneren:iImageButton ID="btnquery" runat="server" AlternateText="Query" />
    <belneren:iImageButton ID="btnprt" runat="server" AlternateText="Print" />
    <iframe id="openframe" name="openframe" style="visibility:hidden" frameborder="0"></iframe>
    </form>
</body>
</html>
