<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="GEN0203.aspx.vb" Inherits="Belneren.Web.Gen.GEN0203" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>說明文件列印</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 列印一個元素的內容
        function ctrlPrint(el) {
            var w = window.open('', 'print');
            w.document.write('<html><head><meta charset="utf-8" /></head><body>' + el.innerHTML + '</body></html>');
            w.document.close();
            w.print();
        }
    </script>
</head>
<body>
    <form id="generate_batch" runat="server">
        <belneren:iBatchToolBar ID="btn" runat="server" />
        <table id="table5" runat="server" cellspacing="1" cellpadding="3" border="0">
            <tr>
                <td align="right"><belneren:iLiteral ID="ILiteral1" runat="server" Text="流程：" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td>
                <td><belneren:iButton ID="ExportBtn" runat="server" Text="列印所選" /> <belneren:iButton ID="ExportBtn2" runat="server" Text="全部列印" /></td>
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
        <div id="tableall">
        <asp:Repeater ID="DataRportHeader" runat="server">
            <ItemTemplate>
                <h3><%# ((System.Data.DataRow)Container.DataItem)["pgid"] %> <%# ((System.Data.DataRow)Container.DataItem)["name"] %></h3>
                <div class="playmemo"><%# ((System.Data.DataRow)Container.DataItem)["playmemo"] %></div>
                <asp:Repeater ID="OperateMemoRP" runat="server">
                    <HeaderTemplate><h4>操作說明</h4></HeaderTemplate>
                    <ItemTemplate><div class="helpmemo"><%# Eval("memo") %><br /><img src="<%# Eval("imagepath") %>" style="<%# Eval("ImageStyle") %>" alt="" /></div></ItemTemplate>
                </asp:Repeater>
                <asp:Repeater ID="Memo02RP" runat="server">
                    <HeaderTemplate><h4>注意事項</h4></HeaderTemplate>
                    <ItemTemplate><div class="helpmemo"><%# Eval("memo") %><br /><img src="<%# Eval("imagepath") %>" style="<%# Eval("ImageStyle") %>" alt="" /></div></ItemTemplate>
                </asp:Repeater>
                <asp:Repeater ID="Memo03RP" runat="server">
                    <HeaderTemplate><h4>相關作業</h4></HeaderTemplate>
                    <ItemTemplate><div class="helpmemo"><%# Eval("memo") %></div></ItemTemplate>
                </asp:Repeater>
                <asp:Repeater ID="FieldMemoRP" runat="server">
                    <HeaderTemplate><h4>欄位說明</h4><table border="1" cellspacing="0" cellpadding="2"></HeaderTemplate>
                    <ItemTemplate><tr><td><%# ((System.Data.DataRow)Container.DataItem)["fname"] %></td><td><%# ((System.Data.DataRow)Container.DataItem)["fieldtip"] %></td></tr></ItemTemplate>
                    <FooterTemplate></table></FooterTemplate>
                </asp:Repeater>
            </ItemTemplate>
        </asp:Repeater>
        </div>
    </form>
</body>
</html>
