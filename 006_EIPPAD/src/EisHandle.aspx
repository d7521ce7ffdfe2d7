<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPPAD.EisHandle" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIP</title>
</head>
<body style="margin:0">
    <form id="form1" runat="server">
    <%-- the dialog of HD=RiCheng|GongGao|Alerts|set|tmp|RoleSet --%>
    <iframe id="handleframe" src="<%= HttpUtility.HtmlAttributeEncode(src) %>" style="width:100%;height:440px;border:0"></iframe>
    </form>
</body>
</html>
