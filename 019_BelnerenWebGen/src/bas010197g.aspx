<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="bas010197g.aspx.vb" Inherits="Belneren.Web.Gen.bas010197g" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>資料表字典</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iMasterGridToolBar ID="btn" runat="server">
            <Items><belneren:ItemExport AutoPostBack="true" /></Items>
        </belneren:iMasterGridToolBar>
        <table cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="流程：" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
                <td align="right"><belneren:iLiteral ID="ILiteral2" runat="server" Text="資料表：" /></td>
                <td><belneren:iTextBox ID="Tbid" runat="server" /></td>
                <td><belneren:iButton ID="ImportBtn" runat="server" Text="匯入資料庫的資料表" /> <belneren:iButton ID="PrintSelectBtn" runat="server" Text="列印所選" /> <belneren:iButton ID="PrintAllBtn" runat="server" Text="全部列印" /></td>
            </tr>
        </table>
        <belneren:iDataGrid ID="Grid1" runat="server" AllowPaging="true" PageSize="20" BorderWidth="1">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><input type="checkbox" name="delRecord" value="<%# Eval("hpstr") %>" /></ItemTemplate></asp:TemplateColumn>
                <belneren:iHyperLinkColumn DataNavigateUrlField="hpstr" DataNavigateUrlFormatString="bas010197f.aspx?{0}" DataTextField="tbid" HeaderText="tbid" Target="headform" />
                <belneren:iBoundColumn DataTextField="tbname" HeaderText="tbname" />
                <belneren:iBoundColumn DataTextField="pid" HeaderText="pid" />
            </Columns>
        </belneren:iDataGrid>
        <asp:Repeater ID="TableRP" runat="server">
            <ItemTemplate>
                <table border="1" cellspacing="0" cellpadding="2" style="width:100%;margin-top:8px">
                    <tr><td colspan="6"><b><%# Eval("Title") %></b> <%# Eval("tbid") %> <%# Eval("tbname") %> (<%# Eval("pid") %> <%# Eval("pname") %>) <%# Eval("pgids") %></td></tr>
                    <tr><th>欄位</th><th>名稱</th><th>型態</th><th>長度</th><th>可空白</th><th>主鍵</th></tr>
                    <asp:Repeater ID="tableCol" runat="server">
                        <ItemTemplate><tr><td><%# Eval("fid") %></td><td><%# Eval("fname") %></td><td><%# Eval("ftype") %></td><td><%# Eval("flength") %></td><td><%# Eval("fnull") %></td><td><%# Eval("fkeys") %></td></tr></ItemTemplate>
                    </asp:Repeater>
                </table>
            </ItemTemplate>
        </asp:Repeater>
    </form>
</body>
</html>
