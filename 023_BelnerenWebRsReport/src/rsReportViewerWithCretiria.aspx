<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.RsReport.rsReportViewerWithCretiria" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>rsReportViewerWithCretiria</title>
</head>
<body>
    <form id="inc010306" runat="server">
    <asp:Table ID="InputTable" runat="server" />
    <belneren:iImageButton ID="btnquery" runat="server" AlternateText="Query" />
    <belneren:iImageButton ID="btnprt" runat="server" AlternateText="Print" />
    <iframe id="openframe" name="openframe" style="visibility:hidden" frameborder="0"></iframe>
    </form>
</body>
</html>
