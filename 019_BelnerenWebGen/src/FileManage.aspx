<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="FileManage.aspx.vb" Inherits="Belneren.Web.Gen.FileManage" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>檔案管理</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body style="margin:0">
    <iframe name="headgrid" id="headgrid" src="FileTree.aspx" frameborder="0" style="width:28%;height:96vh"></iframe>
    <iframe name="formframe" id="formframe" src="FileList.aspx" frameborder="0" style="width:70%;height:96vh"></iframe>
</body>
</html>
