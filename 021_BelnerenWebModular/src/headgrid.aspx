<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.headgrid" %>
<%@ Register TagPrefix="iw" Namespace="Belneren.Web.UI.WebControls" Assembly="Belneren.Web" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>headgrid</title>
    <link href="styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div class="toolbar">
            <asp:Button ID="btnquery" runat="server" Text="查詢" />
            <asp:HyperLink ID="addnew" runat="server" Target="headform" Text="新增" />
        </div>
        <asp:Table ID="InputTable" runat="server" CssClass="form" />
        <asp:Label ID="msg" runat="server" CssClass="msg" />
        <iw:iDataGrid ID="Grid1" runat="server" CssClass="datagrid" AutoGenerateColumns="false" AllowPaging="true" />
    </form>
</body>
</html>
