<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="setRequestQueryString.aspx.vb" Inherits="Belneren.Web.Gen.SetRequestQueryString" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>setRequestQueryString</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iDataGrid ID="DataGrid1" runat="server" AllowPaging="false" CssClass="datagrid">
            <Columns>
                <asp:BoundColumn DataField="Status" />
                <asp:TemplateColumn><ItemTemplate><belneren:iDropDownList ID="ParentGid2" runat="server" /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate><belneren:iDropDownList ID="BodyGid" runat="server" /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate><belneren:iDropDownList ID="ParentKey" runat="server" /></ItemTemplate></asp:TemplateColumn>
                <asp:TemplateColumn><ItemTemplate><belneren:iDropDownList ID="BodyKey" runat="server" /></ItemTemplate></asp:TemplateColumn>
            </Columns>
        </belneren:iDataGrid>
    </form>
</body>
</html>
