<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Right.POP010102g" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>pop010102g</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <asp:Image ID="ImgUser" runat="server" ImageUrl="~/EIPFREE/images/program/program2.png" AlternateText="roles" Width="32" />
    <%-- 角色列表:角色代號開啟其單筆(headform 框架) --%>
    <belneren:iDataGrid ID="Grid1" runat="server" PageSize="15" CssClass="datagrid">
        <Columns>
            <belneren:iHyperLinkColumn DataNavigateUrlField="roleid" DataNavigateUrlFormatString="POP010102f.aspx?RoleID={0}" DataTextField="roleid" HeaderText="roleid" Target="headform" />
            <belneren:iBoundColumn DataTextField="rolename" HeaderText="rolename" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
