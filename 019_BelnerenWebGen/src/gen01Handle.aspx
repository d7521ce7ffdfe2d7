<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01Handle.aspx.vb" Inherits="Belneren.Web.Gen.gen01Handle" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body class="pghandle">
    <iframe name="handle" id="handle" src="<%= HttpUtility.HtmlAttributeEncode(srcf) %>" frameborder="0" class="framerow" style="height:100vh"></iframe>
</body>
</html>
