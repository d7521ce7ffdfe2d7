<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="setALLHandle.aspx.vb" Inherits="Belneren.Web.Gen.setAllHandle" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>setALLHandle</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body style="margin:0">
    <iframe src="<%= srcf %>" style="width:100%;height:98vh;border:0"></iframe>
</body>
</html>
