<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01listXml.aspx.vb" Inherits="Belneren.Web.Gen.gen01SelectFields" %>
<!DOCTYPE html>
<html>
<head runat="server" id="Head1">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>gen01SelectFields</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <table class="form">
            <tr><td class="title"><belneren:iLiteral ID="ILiteral1" runat="server" Text="資料表" /></td>
                <td><belneren:iTextBox ID="tbname" runat="server" AutoPostBack="true" />
                    <belneren:iShowDialog ID="tbnamemDia" runat="server" DialogUrl="selectTableName.aspx" DialogWidth="300" DialogHeight="400">
                        <Parameters>
                            <belneren:iShowDialogParameter ParameterType="ControlValue" ParameterHeader="queryName" ParameterValue="tbname" />
                            <belneren:iShowDialogParameter ParameterType="ReturnValue" ParameterValue="tbname" />
                        </Parameters>
                    </belneren:iShowDialog>
                    <asp:Button ID="btnPost" runat="server" Text="讀取欄位" /></td></tr>
            <tr><td class="title"><belneren:iLiteral ID="ILiteral8" runat="server" Text="群組" /></td>
                <td><belneren:iTextBox ID="gid" runat="server" ReadOnly="true" /> <belneren:iTextBox ID="pid" runat="server" ReadOnly="true" /> <belneren:iTextBox ID="pgid" runat="server" ReadOnly="true" /></td></tr>
        </table>
        <table class="form">
            <tr><td><belneren:iLiteral ID="ILiteral9" runat="server" Text="資料表欄位" /></td><td></td><td>群組欄位</td></tr>
            <tr><td><belneren:iListBox ID="fid" runat="server" SelectionMode="Multiple" Rows="15" Width="200px" DataTextField="fname" DataValueField="fid" /></td>
                <td><input type="button" value="&gt;" onclick="FieldsMove('fid','fid2')" /><br />
                    <input type="button" value="&lt;" onclick="FieldsMove('fid2','fid')" /><br />
                    <input type="button" value="上移" onclick="FieldsUp()" /></td>
                <td><belneren:iListBox ID="fid2" runat="server" SelectionMode="Multiple" Rows="15" Width="200px" DataTextField="fname" DataValueField="fid" /></td></tr>
        </table>
        <input type="hidden" id="DeletedID" runat="server" />
        <input type="hidden" id="selectedValue" runat="server" />
        <belneren:iButton ID="SaveBtn" runat="server" Text="存檔" OnClientClick="FieldsKeep();" />
    </form>
    <script type="text/javascript">
        // 已存的欄位(第一次載入時的群組欄位):移出的記入 DeletedID
        var FieldsSaved = {};
        (function () { var o = document.getElementById('fid2').options; for (var i = 0; i < o.length; i++) FieldsSaved[o[i].value] = 1; })();
        function FieldsMove(from, to) {
            var f = document.getElementById(from), t = document.getElementById(to), d = document.getElementById('DeletedID');
            for (var i = 0; i < f.options.length; i++) {
                var o = f.options[i];
                if (!o.selected) continue;
                if (from === 'fid2' && FieldsSaved[o.value]) d.value += (d.value ? ',' : '') + o.value;
                t.appendChild(o); o.selected = false; i--;
            }
        }
        function FieldsUp() {
            var l = document.getElementById('fid2');
            for (var i = 1; i < l.options.length; i++) if (l.options[i].selected) l.insertBefore(l.options[i], l.options[i - 1]);
        }
        // 存檔前:群組欄位依序記入 selectedValue
        function FieldsKeep() {
            var o = document.getElementById('fid2').options, v = [];
            for (var i = 0; i < o.length; i++) v.push(o[i].value);
            document.getElementById('selectedValue').value = v.join(',');
        }
    </script>
</body>
</html>
