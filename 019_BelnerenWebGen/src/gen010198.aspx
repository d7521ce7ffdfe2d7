<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen010198.aspx.vb" Inherits="Belneren.Web.Gen.gen010198" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>gen010198</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
