<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SetiSelectForm.aspx.vb" Inherits="Belneren.Web.Gen.SetiSelectForm" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SetiSelectForm</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:TextBox ID="XmlSetting" runat="server" TextMode="MultiLine" Rows="3" Width="500px" /> <asp:Button ID="XmlBtn" runat="server" Text="讀取設定" />
        <table class="form">
            <tr><td class="title">來源</td><td><belneren:iRadioButtonList ID="SelectFormType" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow"><asp:ListItem Value="0" Text="SQL" Selected="True" /><asp:ListItem Value="1" Text="程式" /></belneren:iRadioButtonList></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral4" runat="server" Text="查詢" /></td><td><belneren:iCheckBox ID="IsQuery" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral5" runat="server" Text="寬度" /></td><td><belneren:iTextBoxNumeric ID="tWidth" runat="server" NumericType="ItemIsInt" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral6" runat="server" Text="高度" /></td><td><belneren:iTextBoxNumeric ID="tHeight" runat="server" NumericType="ItemIsInt" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral19" runat="server" Text="SQL" /></td><td><belneren:iTextBox ID="DDLConditions" runat="server" TextMode="MultiLine" Rows="3" Width="400px" /> <asp:Button ID="ExecuteBtn" runat="server" /></td></tr>
        </table>
        <asp:UpdatePanel ID="UpdatePanel5" runat="server"><ContentTemplate>
            <belneren:iDataGrid ID="ContentGrid" runat="server" AllowPaging="false" CssClass="datagrid">
                <Columns><asp:BoundColumn DataField="fid" /><asp:TemplateColumn /><asp:TemplateColumn HeaderText="順序" /></Columns>
            </belneren:iDataGrid>
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel6" runat="server"><ContentTemplate>
            <belneren:iDataGrid ID="QueryGrid" runat="server" AllowPaging="false" CssClass="datagrid">
                <Columns><asp:BoundColumn DataField="fid" /><asp:TemplateColumn /><asp:TemplateColumn HeaderText="必填" /><asp:TemplateColumn HeaderText="順序" /></Columns>
            </belneren:iDataGrid>
        </ContentTemplate></asp:UpdatePanel>
        <table class="form">
            <tr><td class="title"><belneren:iLiteral ID="ILiteral1" runat="server" Text="系統" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate><belneren:iDropDownList ID="pgid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pgid" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral3" runat="server" Text="群組" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate><belneren:iDropDownList ID="gid" runat="server" AutoPostBack="true" DataTextField="gid" DataValueField="gid" /></ContentTemplate></asp:UpdatePanel></td></tr>
        </table>
        <asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
            <belneren:iDataGrid ID="ContentGrid2" runat="server" AllowPaging="false" CssClass="datagrid">
                <Columns><asp:BoundColumn DataField="fid" /><asp:BoundColumn DataField="fname" /></Columns>
            </belneren:iDataGrid>
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel4" runat="server"><ContentTemplate>
            <belneren:iDataGrid ID="QueryGrid2" runat="server" AllowPaging="false" CssClass="datagrid">
                <Columns><asp:BoundColumn DataField="fid" /><asp:BoundColumn DataField="fname" /></Columns>
            </belneren:iDataGrid>
        </ContentTemplate></asp:UpdatePanel>
        <table class="form">
            <tr><td class="title"><belneren:iLiteral ID="Iliteral18" runat="server" Text="值欄位" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel8" runat="server"><ContentTemplate><belneren:iDropDownList ID="datavalued" runat="server" DataTextField="fname" DataValueField="fid" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral17" runat="server" Text="顯示欄位" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel7" runat="server"><ContentTemplate><belneren:iDropDownList ID="datatextd" runat="server" DataTextField="fname" DataValueField="fid" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral7" runat="server" Text="來源資料表" /></td><td><belneren:iTextBox ID="extbname" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral23" runat="server" Text="關聯欄位" /></td><td><belneren:iTextBox ID="datatextl" runat="server" Width="300px" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral24" runat="server" Text="關聯條件" /></td><td><belneren:iTextBox ID="JoinConditions" runat="server" Width="300px" /></td></tr>
        </table>
        <input type="button" value="確定" onclick="SelectFormBack()" />
    </form>
    <script type="text/javascript">
        // 設定以 XML 存於欄位的 msgval(021 Hdb 讀 RVOTHER/RVFIELD/RVQUERY);開啟時帶入欄位現在的設定
        function XmlText(v) { return String(v).replace(/&/g, '&amp;').replace(/</g, '&lt;').replace(/>/g, '&gt;'); }
        function XmlRow(name, values) {
            var s = '<' + name + '>';
            for (var k in values) s += '<' + k + '>' + XmlText(values[k]) + '</' + k + '>';
            return s + '</' + name + '>';
        }
        function XmlValue(id) { var c = document.getElementById(id); return !c ? '' : (c.type === 'checkbox' ? (c.checked ? '1' : '0') : c.value); }
        function GridRows(id) { var t = document.getElementById(id); return t ? Array.prototype.slice.call(t.rows, 1) : []; }
        function CellValue(cell, tag, i) { var c = cell.getElementsByTagName(tag)[i || 0]; return !c ? '' : (c.type === 'checkbox' ? (c.checked ? '1' : '0') : c.value); }
        (function () {
            var t = GenDialog.target(0), x = document.getElementById('XmlSetting');
            if (t && t.value !== '' && x.value === '') { x.value = t.value; document.getElementById('XmlBtn').click(); }
        })();
        // RVOTHER:來源(SQL 或程式 gid)、視窗大小、值與顯示欄位、關聯;RVFIELD:顯示的欄位;RVQUERY:查詢的欄位
        function SelectFormBack() {
            var sql = document.getElementById('SelectFormType_0').checked, x;
            x = '<SelectForm>' + XmlRow('RVOTHER', { DataSchema: sql ? '' : XmlValue('gid'), tWidth: XmlValue('tWidth'), tHeight: XmlValue('tHeight'), IsQuery: XmlValue('IsQuery'),
                SettingType: sql ? '0' : '1', DataSource: XmlValue('DDLConditions'), DataTextD: XmlValue('datatextd'), DataValueD: XmlValue('datavalued'),
                DataTextL: XmlValue('datatextl'), ExtbName: XmlValue('extbname'), JoinConditions: XmlValue('JoinConditions') });
            var r = GridRows(sql ? 'ContentGrid' : 'ContentGrid2'), i;
            for (i = 0; i < r.length; i++) x += XmlRow('RVFIELD', { fid: r[i].cells[0].innerText, fname: sql ? CellValue(r[i].cells[1], 'input') : r[i].cells[1].innerText, porder: sql ? CellValue(r[i].cells[2], 'input') : String((i + 1) * 10) });
            r = GridRows(sql ? 'QueryGrid' : 'QueryGrid2');
            for (i = 0; i < r.length; i++) x += XmlRow('RVQUERY', { fid: r[i].cells[0].innerText, fname: sql ? CellValue(r[i].cells[1], 'input') : r[i].cells[1].innerText, isCheck: sql ? CellValue(r[i].cells[2], 'input') : '0', porder: sql ? CellValue(r[i].cells[3], 'input') : String((i + 1) * 10) });
            GenDialog.back(x + '</SelectForm>');
        }
    </script>
</body>
</html>
