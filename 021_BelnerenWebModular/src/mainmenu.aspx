<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Modular.mainmenu" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>mainmenu</title>
    <link href="styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="common.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <%-- 首頁:前五個捷徑、選單、訊息、預設桌面(DefaultDeskTop) --%>
        <asp:Panel ID="menuPanel" runat="server">
            <table class="favbar"><tr>
                <td id="fav1" runat="server" class="fav"></td><td id="fav2" runat="server" class="fav"></td><td id="fav3" runat="server" class="fav"></td>
                <td id="fav4" runat="server" class="fav"></td><td id="fav5" runat="server" class="fav"></td>
            </tr></table>
            <asp:Table ID="tbmainmenu" runat="server" CellPadding="0" CellSpacing="0" />
            <asp:Table ID="MenuGrid" runat="server" CellPadding="0" CellSpacing="0" />
        </asp:Panel>
        <asp:DataGrid ID="msgGrid" runat="server" CssClass="datagrid" />
        <iframe id="welcomeiframe" name="welcomeiframe" src="welcome.aspx" frameborder="0" style="width:100%;height:60vh"></iframe>
    </form>
</body>
</html>
