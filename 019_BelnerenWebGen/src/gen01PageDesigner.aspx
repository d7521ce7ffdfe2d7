<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen01PageDesigner.aspx.vb" Inherits="Belneren.Web.Gen.gen01PageDesigner" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>gen01PageDesigner</title>
    <link href="../common/styles.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="gendialog.js"></script>
    <script type="text/javascript">
        var _fields, areaList = [];
        // 選取的版面
        function tdClick(style, cell) {
            var r = document.getElementById('layoutTable').rows[0];
            for (var i = 0; i < r.cells.length; i++) r.cells[i].style.fontWeight = (r.cells[i] === cell ? 'bold' : '');
        }
        // 各頁籤(areaList)與其欄位
        function generateFieldSet(style, cell) {
            var h = '';
            tdClick(style, cell);
            for (var k in areaList) {
                var a = areaList[k];
                h += '<fieldset style="' + (a.style || '') + '"><legend>' + a.tabtitle + ' (' + a.tabid + ')</legend>';
                for (var i = 0; i < a.fields.length; i++) h += a.fields[i].fname + ' (' + a.fields[i].fid + ') ';
                h += '</fieldset>';
            }
            document.getElementById('layoutArea').innerHTML = h;
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <table id="layoutTable" class="datagrid">
            <tr><td onclick="tdClick('0',this)">單頁</td><td onclick="tdClick('1',this)">頁籤</td><td onclick="tdClick('2',this)">區塊</td></tr>
        </table>
        <div id="layoutArea"></div>
    </form>
</body>
</html>
