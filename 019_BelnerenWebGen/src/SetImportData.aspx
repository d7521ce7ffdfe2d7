<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SetImportData.aspx.vb" Inherits="Belneren.Web.Gen.SetImportData" %>
<!DOCTYPE html>
<html>
<head runat="server" id="Head1">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>SetImportData</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:TextBox ID="XmlSetting" runat="server" TextMode="MultiLine" Rows="3" Width="500px" /> <asp:Button ID="XmlBtn" runat="server" Text="讀取設定" />
        <table class="form">
            <tr><td class="title"><belneren:iLiteral ID="ILiteral1" runat="server" Text="系統" /></td>
                <td><belneren:iDropDownList ID="pid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pid" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral2" runat="server" Text="程式" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate><belneren:iDropDownList ID="pgid" runat="server" AutoPostBack="true" DataTextField="name" DataValueField="pgid" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral3" runat="server" Text="來源群組" /></td>
                <td><asp:UpdatePanel ID="UpdatePanel2" runat="server"><ContentTemplate><belneren:iDropDownList ID="gid" runat="server" AutoPostBack="true" DataTextField="gid" DataValueField="gid" /></ContentTemplate></asp:UpdatePanel></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral4" runat="server" Text="查詢" /></td><td><belneren:iCheckBox ID="IsQuery" runat="server" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral5" runat="server" Text="寬度" /></td><td><belneren:iTextBoxNumeric ID="tWidth" runat="server" NumericType="ItemIsInt" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="Iliteral6" runat="server" Text="高度" /></td><td><belneren:iTextBoxNumeric ID="tHeight" runat="server" NumericType="ItemIsInt" /></td></tr>
            <tr><td class="title">目的群組</td><td><belneren:iDropDownList ID="tgid" runat="server" AutoPostBack="true" DataTextField="gid" DataValueField="gid" /></td></tr>
        </table>
        <asp:UpdatePanel ID="UpdatePanel3" runat="server"><ContentTemplate>
            <belneren:iDataGrid ID="IDataGrid1" runat="server" AllowPaging="false" CssClass="datagrid">
                <Columns><asp:BoundColumn DataField="fid" /><asp:BoundColumn DataField="fname" /><asp:TemplateColumn /></Columns>
            </belneren:iDataGrid>
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel4" runat="server"><ContentTemplate>
            <belneren:iDataGrid ID="IDataGrid2" runat="server" AllowPaging="false" CssClass="datagrid">
                <Columns><asp:BoundColumn DataField="fid" /><asp:BoundColumn DataField="fname" /><asp:TemplateColumn /></Columns>
            </belneren:iDataGrid>
        </ContentTemplate></asp:UpdatePanel>
        <input type="button" value="確定" onclick="ImportDataBack()" />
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
        // RVOTHER:來源群組、視窗大小、是否查詢、目的群組;RVFIELD:目的欄位 fid 取來源欄位 fid2;RVQUERY:查詢參數 fid 取本表單欄位 fid2
        function ImportDataBack() {
            var x = '<ImportData>' + XmlRow('RVOTHER', { DataSchema: XmlValue('gid'), tWidth: XmlValue('tWidth'), tHeight: XmlValue('tHeight'), IsQuery: XmlValue('IsQuery'), TargetDataSchema: XmlValue('tgid') });
            var r = GridRows('IDataGrid1'), i;
            for (i = 0; i < r.length; i++) x += XmlRow('RVFIELD', { fid: r[i].cells[0].innerText, fid2: CellValue(r[i].cells[2], 'select') });
            r = GridRows('IDataGrid2');
            for (i = 0; i < r.length; i++) x += XmlRow('RVQUERY', { fid: r[i].cells[0].innerText, fid2: CellValue(r[i].cells[2], 'select'), isdisplay: '0' });
            GenDialog.back(x + '</ImportData>');
        }
    </script>
</body>
</html>
