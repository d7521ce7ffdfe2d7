<%@ Page Language="C#" AutoEventWireup="true" Inherits="Belneren.Web.WorkFlow.CheckHandle2" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CheckHandle2</title>
</head>
<body style="margin:0">
    <form id="form1" runat="server">
    <iframe id="srcHead" src="<%= srcHead %>" style="width:100%;height:400px;border:0"></iframe>
    </form>
</body>
</html>
