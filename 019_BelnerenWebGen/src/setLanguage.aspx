<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="setLanguage.aspx.vb" Inherits="Belneren.Web.Gen.setLanguage" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>setLanguage</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iLiteral ID="ILiteral40" runat="server" Text="語系鍵值" />
        <asp:TextBox ID="lgkey" runat="server" Width="250px" /> <asp:Label ID="lbl" runat="server" />
        <div style="display:none">
            <asp:TextBox ID="pid" runat="server" /><asp:TextBox ID="pgid" runat="server" /><asp:TextBox ID="gid" runat="server" /><asp:TextBox ID="fid" runat="server" />
            <asp:TextBox ID="tbname" runat="server" /><asp:TextBox ID="code" runat="server" /><asp:TextBox ID="pt" runat="server" />
        </div>
        <belneren:iDataGrid ID="DataGrid1" runat="server" AllowPaging="false" CssClass="datagrid">
            <Columns>
                <asp:BoundColumn DataField="lgtype" />
                <asp:BoundColumn DataField="lgname" />
                <asp:TemplateColumn><ItemTemplate><asp:TextBox ID="lgvalue" runat="server" Width="250px" Text='<%# Eval("lgvalue") %>' /></ItemTemplate></asp:TemplateColumn>
            </Columns>
        </belneren:iDataGrid>
        <asp:Button ID="btnSave" runat="server" />
    </form>
</body>
</html>
