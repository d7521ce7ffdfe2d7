<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.bodyform" %>
<%@ Register TagPrefix="uc" TagName="btnhandleb" Src="btnhandleb.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>bodyform</title>
    <link href="stylesbf.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <uc:btnhandleb ID="btnhandle1" runat="server" />
        <asp:Table ID="FormTable" runat="server" CssClass="form" />
    </form>
</body>
</html>
