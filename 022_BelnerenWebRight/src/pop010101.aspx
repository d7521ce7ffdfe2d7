<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Right.POP010101" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>pop010101</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
</head>
<body class="pghandle">
    <%-- 使用者:列表與單筆,框架名稱同程式容器(pghandle)的 --%>
    <iframe name="headgrid" id="headgrid" src="pop010101g.aspx" frameborder="0" class="framerow"></iframe>
    <iframe name="headform" id="headform" src="pop010101f.aspx?npg=newload" frameborder="0" class="framerow"></iframe>
</body>
</html>
