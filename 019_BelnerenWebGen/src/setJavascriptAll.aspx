<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="setJavascriptAll.aspx.vb" Inherits="Belneren.Web.Gen.setJavascriptAll" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>setJavascriptAll</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:CheckBox ID="CheckBox1" runat="server" AutoPostBack="true" Text="只列出有程式碼的欄位" />
        <div style="display:none">
            <belneren:iTextBox ID="gid" runat="server" /><belneren:iTextBox ID="pgid" runat="server" /><belneren:iTextBox ID="formtype" runat="server" />
            <belneren:iTextBox ID="tbname" runat="server" /><belneren:iTextBox ID="forproperty" runat="server" />
        </div>
        <table class="datagrid">
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate><tr><td><%# Eval("fid") %></td><td><%# Eval("fname") %></td><td><%# Eval("forproperty") %></td><td><pre><%# System.Web.HttpUtility.HtmlEncode(Convert.ToString(Eval("msgval"))) %></pre></td></tr></ItemTemplate>
            </asp:Repeater>
        </table>
    </form>
</body>
</html>
