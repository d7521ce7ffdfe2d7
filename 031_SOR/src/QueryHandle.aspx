<%@ Page Language="C#" AutoEventWireup="true" Inherits="SOR.QueryHandle" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>QueryHandle</title>
</head>
<body>
    <form id="Form1" runat="server">
    </form>
</body>
</html>
