<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ReportExcute.aspx.vb" Inherits="Belneren.Web.Gen.ReportExcute" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ReportExcute</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <belneren:iGridView ID="IGridView1" runat="server" CssClass="datagrid">
            <Columns>
                <asp:BoundField DataField="fid" />
                <asp:TemplateField><ItemTemplate><belneren:iTextBox ID="fvalue" runat="server" Text='<%# Eval("fvalue") %>' /></ItemTemplate></asp:TemplateField>
            </Columns>
        </belneren:iGridView>
        <asp:Button ID="BtnOK" runat="server" Text="執行" />
    </form>
</body>
</html>
