<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SysErrorDetail.aspx.vb" Inherits="Belneren.Web.Gen.SysErrorDetail" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>系統錯誤記錄</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <pre><belneren:iLabel ID="Content" runat="server" /></pre>
    </form>
</body>
</html>
