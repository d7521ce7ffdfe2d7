<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01PageSelectFields.aspx.vb" Inherits="Belneren.Web.Gen.gen01PageSelectFields" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>gen01PageSelectFields</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        頁籤 <belneren:iTextBox ID="tabid" runat="server" ReadOnly="true" /> <belneren:iTextBox ID="tabtitle" runat="server" /> 欄數 <belneren:iTextBoxNumeric ID="tabnum" runat="server" NumericType="ItemIsInt" />
        <asp:CheckBox ID="btnCheck" runat="server" AutoPostBack="true" />
        <belneren:iGridView ID="GridView1" runat="server" CssClass="datagrid">
            <Columns>
                <asp:TemplateField><ItemTemplate><input type="checkbox" name="fields" value='<%# Eval("fid") %>' /></ItemTemplate></asp:TemplateField>
                <asp:BoundField DataField="fid" />
                <asp:BoundField DataField="fname" />
                <asp:BoundField DataField="colspan" />
                <asp:BoundField DataField="porder" />
            </Columns>
        </belneren:iGridView>
        <belneren:iTextBox ID="gid" runat="server" style="display:none" />
        <input type="button" value="確定" onclick="PageFieldsBack()" />
    </form>
    <script type="text/javascript">
        function PageFieldsBack() {
            var a = document.getElementsByName('fields'), v = [];
            for (var i = 0; i < a.length; i++) if (a[i].checked) v.push(a[i].value);
            GenDialog.back(v.join(','));
        }
    </script>
</body>
</html>
