<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="HelpFieldTitle.aspx.vb" Inherits="Belneren.Web.Gen.HelpFieldTitle" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>HelpFieldTitle</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        系統 <belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" />
        程式 <belneren:iDropDownList ID="pgid" runat="server" DataTextField="name" DataValueField="pgid" />
        <asp:Button ID="QueryBtn" runat="server" Text="查詢" /> <asp:Button ID="SaveBtn" runat="server" Text="存檔" />
        <asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" CssClass="datagrid">
            <Columns>
                <asp:TemplateField><ItemTemplate><asp:CheckBox ID="ck" runat="server" /></ItemTemplate></asp:TemplateField>
                <asp:BoundField DataField="fname" HeaderText="欄位名稱" />
                <asp:BoundField DataField="fid" HeaderText="欄位代號" />
                <asp:BoundField DataField="gid" HeaderText="群組" />
                <asp:TemplateField HeaderText="提示"><ItemTemplate><asp:TextBox ID="ft" runat="server" Width="300px" Text='<%# Eval("fieldtip") %>' onchange="this.parentNode.parentNode.getElementsByTagName('input')[0].checked=true" /></ItemTemplate></asp:TemplateField>
            </Columns>
        </asp:GridView>
    </form>
</body>
</html>
