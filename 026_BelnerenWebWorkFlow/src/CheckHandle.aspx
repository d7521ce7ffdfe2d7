<%@ Page Language="C#" AutoEventWireup="true" Inherits="Belneren.Web.WorkFlow.CheckHandle" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CheckHandle</title>
</head>
<body style="margin:0">
    <form id="form1" runat="server">
    <iframe id="HeadFrame" src="<%= srcHead %>" style="width:100%;height:420px;border:0"></iframe>
    <iframe id="CheckFrame" src="<%= srcCheck %>" style="width:100%;height:260px;border:0"></iframe>
    </form>
</body>
</html>
