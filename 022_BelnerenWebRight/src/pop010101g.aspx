<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Right.POP010101g" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>pop010101g</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <asp:Image ID="ImgUser" runat="server" ImageUrl="~/EIPFREE/images/program/program1.png" AlternateText="users" Width="32" />
    <%-- 使用者列表:使用者代號開啟其單筆(headform 框架) --%>
    <belneren:iDataGrid ID="Grid1" runat="server" PageSize="15" CssClass="datagrid">
        <Columns>
            <asp:TemplateColumn HeaderText="userid">
                <ItemTemplate><a target="headform" href='pop010101f.aspx?userid=<%# HttpUtility.UrlEncode(Eval("userid").ToString()) %>&amp;username=<%# HttpUtility.UrlEncode(Eval("username").ToString()) %>'><%# HttpUtility.HtmlEncode(Eval("userid")) %></a></ItemTemplate>
            </asp:TemplateColumn>
            <belneren:iBoundColumn DataTextField="username" HeaderText="username" />
        </Columns>
    </belneren:iDataGrid>
    </form>
</body>
</html>
