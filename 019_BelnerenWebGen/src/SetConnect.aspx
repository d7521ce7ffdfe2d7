<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SetConnect.aspx.vb" Inherits="Belneren.Web.Gen.setConnect" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>資料庫連線</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:DataGrid ID="Grid1" runat="server" AutoGenerateColumns="false" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn HeaderText="代號"><ItemTemplate><asp:Label ID="cntid" runat="server" Text='<%# Eval("cntid") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="名稱"><ItemTemplate><asp:TextBox ID="cntName" runat="server" Text='<%# Eval("cntname") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="資料庫類型"><ItemTemplate>
                    <belneren:iDropDownList ID="databasetype" runat="server" SelectedValue='<%# Eval("databasetype") %>'>
                        <asp:ListItem Value="" Text="" />
                        <asp:ListItem Value="sqlserver" Text="SQL Server" />
                        <asp:ListItem Value="oracle" Text="Oracle" />
                        <asp:ListItem Value="mysql" Text="MySQL" />
                        <asp:ListItem Value="pgsql" Text="PostgreSQL" />
                    </belneren:iDropDownList></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="連線字串"><ItemTemplate><asp:TextBox ID="connectstring" runat="server" Width="400px" Text='<%# Eval("connectstring") %>' /></ItemTemplate></asp:TemplateColumn>
            </Columns>
        </asp:DataGrid>
        <asp:Button ID="SaveBtn" runat="server" Text="儲存" /> <asp:Button ID="DelBtn" runat="server" Text="刪除" />
    </form>
</body>
</html>
