<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.headform" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>headform</title>
    <link href="styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div class="toolbar">
            <asp:Button ID="btnupdate" runat="server" Text="存檔" />
            <asp:Button ID="btndelete" runat="server" Text="刪除" OnClientClick="return confirm('刪除?');" />
            <asp:HyperLink ID="addnew" runat="server" Text="新增" />
        </div>
        <asp:Label ID="msg" runat="server" CssClass="msg" />
        <asp:Table ID="FormTable" runat="server" CssClass="form" />
    </form>
</body>
</html>
