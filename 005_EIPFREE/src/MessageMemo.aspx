<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPFREE.MessageMemo" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Memo</title>
    <link href="eipfree.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="Form1" runat="server">
        <asp:TextBox ID="memo" runat="server" TextMode="MultiLine" ReadOnly="true" Rows="16" Style="width: 98%" />
    </form>
</body>
</html>
