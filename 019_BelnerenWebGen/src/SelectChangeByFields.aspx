<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SelectChangeByFields.aspx.vb" Inherits="Belneren.Web.Gen.SelectChangeByFields" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SelectChangeByFields</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <belneren:iDataGrid ID="DataGrid1" runat="server" AllowPaging="false" CssClass="datagrid">
            <Columns>
                <asp:TemplateColumn><ItemTemplate><belneren:iCheckBox ID="selected" runat="server" iValue='<%# Eval("selected") %>' /></ItemTemplate></asp:TemplateColumn>
                <asp:BoundColumn DataField="fid" HeaderText="欄位代號" />
                <asp:BoundColumn DataField="fname" HeaderText="欄位名稱" />
            </Columns>
        </belneren:iDataGrid>
        <belneren:iTextBox ID="changeByStr" runat="server" style="display:none" />
        <belneren:iTextBox ID="gid" runat="server" style="display:none" />
        <belneren:iTextBox ID="pagetype" runat="server" style="display:none" />
        <asp:Button ID="btnOK" runat="server" Text="確定" />
    </form>
</body>
</html>
