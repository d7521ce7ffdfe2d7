<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.EisSetting" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <div class="desk">
        <belneren:iCheckBox ID="CloseFrontMenu" runat="server" Text="Close the front menu" />
        <asp:Button ID="SaveBtn" runat="server" OnClick="SaveBtn_Click" />
    </div>
    </form>
</body>
</html>
