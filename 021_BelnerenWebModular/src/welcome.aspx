<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.welcome" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>welcome</title>
    <link href="styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <div class="welcome">Belneren</div>
    </form>
</body>
</html>
