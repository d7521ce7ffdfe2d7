<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GEN0202.aspx.vb" Inherits="Belneren.Web.Gen.GEN0202" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>作業規格書</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="generate_batch" runat="server">
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <table id="table5" runat="server" cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="流程：" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
                <td><belneren:iButton ID="ExportBtn" runat="server" Text="匯出規格書" /> <belneren:iButton ID="ExportBtn2" runat="server" Text="全部匯出" Visible="false" /></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="apmodelGrid" runat="server" AllowPaging="false" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="pgid" value="<%# Eval("pgid") %>" /></ItemTemplate></asp:TemplateColumn>
                <belneren:iBoundColumn DataTextField="pid" HeaderText="pid" />
                <belneren:iBoundColumn DataTextField="name" HeaderText="name" />
                <belneren:iBoundColumn DataTextField="pgid" HeaderText="pgid" />
            </Columns>
        </belneren:iDataGrid>
        <asp:Repeater ID="DataRportHeader" runat="server">
            <ItemTemplate>
                <table border="1" cellspacing="0" cellpadding="3" style="width:100%;margin-top:8px">
                    <tr><td colspan="2"><b><%# Eval("custname") %></b></td></tr>
                    <tr><td>作業</td><td><%# Eval("pgid") %> <%# Eval("name") %></td></tr>
                    <tr><td>流程</td><td><%# Eval("pid") %> <%# Eval("pname") %></td></tr>
                    <tr><td>類型</td><td><%# Eval("codept") %></td></tr>
                    <tr><td>資料表</td><td><%# Eval("TableName") %></td></tr>
                    <tr><td>說明</td><td><%# Eval("pgmemo") %></td></tr>
                    <tr><td colspan="2">
                        <asp:Repeater ID="DataRportBody" runat="server">
                            <HeaderTemplate><table border="1" cellspacing="0" cellpadding="2" style="width:100%"><tr><th>欄位</th><th>名稱</th><th>順序</th><th>類型</th><th>元件</th><th>可空白</th><th>停用</th><th>自動回傳</th><th>說明</th></tr></HeaderTemplate>
                            <ItemTemplate><tr><td><%# Eval("fid") %></td><td><%# Eval("fname") %></td><td><%# Eval("porder") %></td><td><%# Eval("fieldtype") %></td><td><%# Eval("codeft") %></td><td><%# Eval("allownull") %></td><td><%# Eval("isdisable") %></td><td><%# Eval("autopb") %></td><td><%# Eval("memo") %></td></tr></ItemTemplate>
                            <FooterTemplate></table></FooterTemplate>
                        </asp:Repeater>
                    </td></tr>
                </table>
            </ItemTemplate>
        </asp:Repeater>
    </form>
</body>
</html>
