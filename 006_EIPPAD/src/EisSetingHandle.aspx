<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.EisSetingHandle" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <div class="worktitle"><belneren:iLabel ID="iUserName" runat="server" /></div>
    <iframe src="EisSetting.aspx" style="width:100%;height:200px;border:0"></iframe>
    </form>
</body>
</html>
