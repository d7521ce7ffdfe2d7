<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="setJavaScript.aspx.vb" Inherits="Belneren.Web.Gen.setJavaScript" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>setJavaScript</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:HiddenField ID="codept" runat="server" />
        <asp:XmlDataSource ID="fnName" runat="server" DataFile="~/gen/jsfunction.xml" XPath="/functions/category" />
        <table class="form">
            <tr><td rowspan="4" valign="top" style="width:220px">
                    <asp:TreeView ID="trField" runat="server" ShowLines="true" ExpandDepth="1" />
                    <asp:TreeView ID="trFunction" runat="server" ShowLines="true" ExpandDepth="1" DataSourceID="fnName">
                        <DataBindings>
                            <asp:TreeNodeBinding DataMember="category" TextField="text" />
                            <asp:TreeNodeBinding DataMember="group" TextField="text" />
                            <asp:TreeNodeBinding DataMember="function" TextField="text" ValueField="value" />
                        </DataBindings>
                    </asp:TreeView></td>
                <td>事件 <belneren:iListBox ID="forproperty" runat="server" Rows="1"><asp:ListItem Value="" Text="" /><asp:ListItem Value="onchange" /><asp:ListItem Value="onblur" /><asp:ListItem Value="onfocus" /><asp:ListItem Value="onclick" /><asp:ListItem Value="onkeydown" /><asp:ListItem Value="onkeyup" /></belneren:iListBox>
                    <belneren:iTextBox ID="forefunction" runat="server" /></td></tr>
            <tr><td><belneren:iTextBox ID="msgval" runat="server" TextMode="MultiLine" Rows="12" Width="500px" onfocus="JsTarget='msgval'" /></td></tr>
            <tr><td>表頭 <belneren:iTextBox ID="msgvalhead" runat="server" TextMode="MultiLine" Rows="5" Width="500px" onfocus="JsTarget='msgvalhead'" /></td></tr>
            <tr><td><input type="button" value="確定" onclick="GenDialog.back(document.getElementById('msgval').value, document.getElementById('msgvalhead').value)" /></td></tr>
        </table>
        <div style="display:none">
            <belneren:iTextBox ID="gid" runat="server" /><belneren:iTextBox ID="pgid" runat="server" /><belneren:iTextBox ID="codeft" runat="server" />
            <belneren:iTextBox ID="fid" runat="server" /><belneren:iTextBox ID="pagetype" runat="server" /><belneren:iTextBox ID="flag" runat="server" />
        </div>
    </form>
    <script type="text/javascript">
        // 查詢視窗(11)與匯入按鈕(16)的欄位以其設定對話框設定
        (function () {
            var ft = document.getElementById('codeft').value, gid = document.getElementById('gid').value;
            if (ft === '11') location.replace('SetiSelectForm.aspx?DataSchema=' + encodeURIComponent(gid) + '&ctlid=' + encodeURIComponent(GenDialog.query('ctlid')));
            if (ft === '16') location.replace('SetImportData.aspx?DataSchema=' + encodeURIComponent(gid) + '&ctlid=' + encodeURIComponent(GenDialog.query('ctlid')));
            var t = GenDialog.target(0), m = document.getElementById('msgval');
            if (t && m.value === '') m.value = t.value;
            t = GenDialog.target(1); m = document.getElementById('msgvalhead');
            if (t && m.value === '') m.value = t.value;
        })();
        var JsTarget = 'msgval';
        function JsInsert(id, text) {
            var t = document.getElementById(id);
            if (typeof t.selectionStart === 'number') { var s = t.selectionStart; t.value = t.value.substring(0, s) + text + t.value.substring(t.selectionEnd); }
            else t.value += text;
            t.focus();
        }
        // 欄位樹:本表單的欄位以 id 取得;表頭(head)的欄位在表頭框架
        function TrFieldShow(codept, formtype, head, fid) {
            JsInsert(JsTarget, head === 'head' ? "parent.frames['headform'].document.getElementById('" + fid + "')" : "document.getElementById('" + fid + "')");
        }
        function TrFunctionShow(head, fn) { JsInsert(head === 'head' ? 'msgvalhead' : JsTarget, fn); }
    </script>
</body>
</html>
