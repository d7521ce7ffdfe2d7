<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SetExpression.aspx.vb" Inherits="Belneren.Web.Gen.SetExpression" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SetExpression</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="gid" runat="server" />
        <belneren:iShowDialog ID="ishowmt" runat="server" />
    </form>
</body>
</html>
