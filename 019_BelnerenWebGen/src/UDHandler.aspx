<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="UDHandler.aspx.vb" Inherits="Belneren.Web.Gen.UDHandler" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="HEAD1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>報表定義(執行環境)</title>
</head>
<body style="margin:0">
    <form id="form1" runat="server">
        <iframe id="udframe" src="<%= srcf %>" frameborder="0" style="width:100%;height:96vh"></iframe>
    </form>
</body>
</html>
