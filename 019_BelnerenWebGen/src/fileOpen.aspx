<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="fileOpen.aspx.vb" Inherits="Belneren.Web.Gen.fileopen" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>檔案內容</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="openText" runat="server" TextMode="MultiLine" Width="98%" Rows="40" />
    </form>
</body>
</html>
