<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.GongGao" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <div class="desk"><asp:Literal ID="Memo" runat="server" /></div>
    </form>
</body>
</html>
