<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01g.aspx.vb" Inherits="Belneren.Web.Gen.gen01g" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>程式樹</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript" src="gen01.js"></script>
</head>
<body class="gentree">
    <form id="Form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div id="tree"></div>
    </form>
    <script type="text/javascript">GenTree.show('g');</script>
</body>
</html>
