<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPFREE.EIPPADDefault" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <title>EIP</title>
</head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
