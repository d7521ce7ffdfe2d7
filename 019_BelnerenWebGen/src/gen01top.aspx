<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01top.aspx.vb" Inherits="Belneren.Web.Gen.gen01top" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>程式設計器</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body class="gentop">
    <b>程式設計器</b>
    <a href="gen01g.aspx" target="left">程式樹</a>
    <a href="gen01Grid.aspx" target="left">程式樹(單頁模型)</a>
    <a href="gen01process.aspx?npg=newload" target="right">新增系統</a>
</body>
</html>
