<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SetNextLevelLink.aspx.vb" Inherits="Belneren.Web.Gen.SetNextLevelLink" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SetNextLevelLink</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <table class="form">
            <tr><td class="title"><belneren:iLiteral ID="ILiteral1" runat="server" Text="系統" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate><belneren:iDropDownList ID="pgid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pgid" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral3" runat="server" Text="群組" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate><belneren:iDropDownList ID="gid" runat="server" AutoPostBack="true" DataTextField="gid" DataValueField="gid" /></ContentTemplate></asp:UpdatePanel></td></tr>
        </table>
        <div style="display:none"><belneren:iDropDownList ID="QueryDDL" runat="server" /><belneren:iDropDownList ID="ContentDDL" runat="server" /></div>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
            <belneren:iGridView ID="IGridView1" runat="server" CssClass="datagrid">
                <Columns>
                    <asp:BoundField DataField="fid" />
                    <asp:BoundField DataField="fname" />
                    <asp:TemplateField />
                    <asp:TemplateField />
                </Columns>
            </belneren:iGridView>
            <belneren:iTextBox ID="NextLevelLink" runat="server" Width="400px" />
        </ContentTemplate></asp:UpdatePanel>
        <input type="button" value="確定" onclick="NextLevelLinkBack()" />
    </form>
    <script type="text/javascript">
        // 參數的來源(Q 查詢條件、T 表格欄位、C 常數、S Session)改變時換上對應的值欄位
        function ftypeChange(sel) {
            var cell = sel.parentNode.nextSibling, box;
            while (cell && cell.nodeName !== 'TD') cell = cell.nextSibling;
            if (sel.value === 'C' || sel.value === 'S') { box = document.createElement('input'); box.type = 'text'; box.style.width = '70px'; }
            else box = document.getElementById(sel.value === 'Q' ? 'QueryDDL' : 'ContentDDL').cloneNode(true);
            box.removeAttribute('id'); box.removeAttribute('name');
            cell.innerHTML = ''; cell.appendChild(box);
        }
        // 連結:目標頁?gid=群組&參數=值@來源...(021 iFunctions.GetNextLevelLink 依來源取值)
        function NextLevelLinkBack() {
            var link = document.getElementById('NextLevelLink').value, gid = document.getElementById('gid').value, rows = document.getElementById('IGridView1');
            if (link !== '' && gid !== '') {
                link += '?gid=' + gid;
                for (var i = 1; rows && i < rows.rows.length; i++) {
                    var c = rows.rows[i].cells, t = c[2].getElementsByTagName('select')[0], v = c[3].getElementsByTagName('select')[0] || c[3].getElementsByTagName('input')[0];
                    if (t && v && v.value !== '') link += '&' + c[0].innerText + '=' + v.value + '@' + t.value;
                }
            }
            var o = GenDialog.opener(), target = o ? o.document.getElementById(GenDialog.query('ctlid')) : null;
            if (target) target.value = link;
            GenDialog.back();
        }
    </script>
</body>
</html>
