<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SpecHandle.aspx.vb" Inherits="Belneren.Web.Gen.SpecHandle" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>
</head>
<body style="margin:0">
    <iframe id="handleframe" name="handleframe" src="<%= HttpUtility.HtmlAttributeEncode(srcf) %>" style="width:100%;height:560px;border:0"></iframe>
</body>
</html>
