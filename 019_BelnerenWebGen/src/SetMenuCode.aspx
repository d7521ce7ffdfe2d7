<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SetMenuCode.aspx.vb" Inherits="Belneren.Web.Gen.SetMenuCode" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>子選單</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="Form1" runat="server">
        <belneren:iDataGrid ID="DataGrid1" runat="server" AllowPaging="false" CssClass="datagrid">
            <Columns>
                <asp:TemplateColumn HeaderText="刪除">
                    <ItemTemplate><asp:CheckBox ID="Del" runat="server" /></ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn>
                    <ItemTemplate><asp:TextBox ID="Code" runat="server" Text='<%# Eval("Code") %>' /></ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn>
                    <ItemTemplate><asp:TextBox ID="Name" runat="server" Text='<%# Eval("Name") %>' /></ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn>
                    <ItemTemplate><asp:TextBox ID="Porder" runat="server" Text='<%# Eval("Porder") %>' Width="40" /></ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn Visible="false">
                    <ItemTemplate><asp:TextBox ID="Status" runat="server" Text='<%# Eval("Status") %>' /></ItemTemplate>
                </asp:TemplateColumn>
            </Columns>
        </belneren:iDataGrid>
        <belneren:iButton ID="BtnAdd" runat="server" Text="新增" />
        <belneren:iButton ID="BtnDel" runat="server" Text="刪除" />
        <belneren:iButton ID="BtnOK" runat="server" Text="存檔" />
        <belneren:iDropDownList ID="Gid" runat="server" Visible="false" />
        <asp:Label ID="Msg" runat="server" ForeColor="Red" />
    </form>
</body>
</html>
