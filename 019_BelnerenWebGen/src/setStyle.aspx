<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="setStyle.aspx.vb" Inherits="Belneren.Web.Gen.setStyle" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>setStyle</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
        <table class="form">
            <tr><td class="title">字型大小</td><td><belneren:iTextBoxNumeric ID="font_size" runat="server" NumericType="ItemIsInt" /> pt</td></tr>
            <tr><td class="title">字型</td><td><belneren:iCheckBox ID="bold" runat="server" Text="粗體" /> <belneren:iCheckBox ID="italic" runat="server" Text="斜體" />
                <belneren:iCheckBox ID="underline" runat="server" Text="底線" /> <belneren:iCheckBox ID="word_wrap" runat="server" Text="不換行" /></td></tr>
            <tr><td class="title">寬度</td><td><belneren:iTextBoxNumeric ID="width" runat="server" NumericType="ItemIsInt" /> px</td></tr>
            <tr><td class="title">高度</td><td><belneren:iTextBoxNumeric ID="height" runat="server" NumericType="ItemIsInt" /> px</td></tr>
            <tr><td class="title">值寬度</td><td><belneren:iTextBoxNumeric ID="valuewidth" runat="server" NumericType="ItemIsInt" /> px</td></tr>
            <tr><td class="title">值高度</td><td><belneren:iTextBoxNumeric ID="valueheight" runat="server" NumericType="ItemIsInt" /> px</td></tr>
            <tr><td class="title">視窗寬度</td><td><belneren:iTextBoxNumeric ID="dialogwidth" runat="server" NumericType="ItemIsInt" /> px</td></tr>
            <tr><td class="title">視窗高度</td><td><belneren:iTextBoxNumeric ID="dialogheight" runat="server" NumericType="ItemIsInt" /> px</td></tr>
            <tr><td class="title">樣式</td><td><belneren:iTextBox ID="styleText" runat="server" Width="350px" /></td></tr>
        </table>
        <input type="button" value="產生" onclick="StyleBuild()" />
        <input type="button" value="確定" onclick="GenDialog.back(document.getElementById('styleText').value)" />
    </form>
    <script type="text/javascript">
        // 樣式字串的各項(名稱:值;)與畫面欄位的對應
        var StyleParts = [['font_size', 'font-size', 'pt'], ['width', 'width', 'px'], ['height', 'height', 'px'], ['valuewidth', 'valuewidth', 'px'],
            ['valueheight', 'valueheight', 'px'], ['dialogwidth', 'dialogwidth', 'px'], ['dialogheight', 'dialogheight', 'px']];
        var StyleChecks = [['bold', 'font-weight', 'bold'], ['italic', 'font-style', 'italic'], ['underline', 'text-decoration', 'underline'], ['word_wrap', 'white-space', 'nowrap']];
        function StyleItems(s) {
            var r = {}, a = (s || '').split(';');
            for (var i = 0; i < a.length; i++) { var p = a[i].split(':'); if (p.length > 1) r[p[0].replace(/^\s+|\s+$/g, '').toLowerCase()] = p.slice(1).join(':').replace(/^\s+|\s+$/g, ''); }
            return r;
        }
        function StyleBuild() {
            var items = StyleItems(document.getElementById('styleText').value), s = '', k;
            for (var i = 0; i < StyleParts.length; i++) { var v = document.getElementById(StyleParts[i][0]).value; if (v !== '') items[StyleParts[i][1]] = v + StyleParts[i][2]; else delete items[StyleParts[i][1]]; }
            for (i = 0; i < StyleChecks.length; i++) { if (document.getElementById(StyleChecks[i][0]).checked) items[StyleChecks[i][1]] = StyleChecks[i][2]; else if (items[StyleChecks[i][1]] === StyleChecks[i][2]) delete items[StyleChecks[i][1]]; }
            for (k in items) s += k + ':' + items[k] + ';';
            document.getElementById('styleText').value = s;
        }
        (function () {
            var items = StyleItems(document.getElementById('styleText').value);
            for (var i = 0; i < StyleParts.length; i++) { var v = items[StyleParts[i][1]]; if (v) document.getElementById(StyleParts[i][0]).value = v.replace(StyleParts[i][2], ''); }
            for (i = 0; i < StyleChecks.length; i++) document.getElementById(StyleChecks[i][0]).checked = items[StyleChecks[i][1]] === StyleChecks[i][2];
        })();
    </script>
</body>
</html>
