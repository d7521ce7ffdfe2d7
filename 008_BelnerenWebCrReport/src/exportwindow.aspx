<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.CrReport.exportwindow" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>exportwindow</title>
</head>
<body>
    <form id="Form1" runat="server">
    <a id="file" href="tmp/<%: System.IO.Path.GetFileName(Request.QueryString["name"] ?? "") %>"><%: Request.QueryString["name"] %></a>
    </form>
</body>
</html>
