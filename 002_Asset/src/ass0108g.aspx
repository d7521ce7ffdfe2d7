<%@ Page Language="C#" AutoEventWireup="true" Inherits="Asset.ClassTreeGridPage" %>
<%@ Register TagPrefix="Belneren" Namespace="Belneren.Web.Business" Assembly="Belneren.Web.Business" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ass0108g</title>
    <script type="text/javascript">
    // The class tree: getServerResponse(path|from|to) answers path^id{count{name{url^… (one item per ^);
    // an item with lower classes opens them under itself when clicked.
    function startRequest(path) {
        var from = document.getElementById('classhid').value, to = document.getElementById('endclasshid').value;
        PageMethods.getServerResponse(path + '|' + from + '|' + to, showItems);
    }
    function showItems(answer) {
        if (!answer) return;
        var items = answer.split('^'), path = items[0];
        var box = document.getElementById(path == '~/' || path == '' ? 'tree' : 'tree_' + path);
        if (path == '~/' || path == '') box.innerHTML = '';
        var ul = document.createElement('ul');
        for (var i = 1; i < items.length; i++) {
            var f = items[i].split('{'), li = document.createElement('li');
            var a = document.createElement('a');
            a.appendChild(document.createTextNode(f[2]));
            if (f[3]) a.href = f[3];
            li.appendChild(a);
            if (f[1] != '0') {
                var open = document.createElement('span');
                open.appendChild(document.createTextNode(' [+' + f[1] + ']'));
                open.style.cursor = 'pointer';
                open.onclick = (function (p) { return function () { startRequest(p); }; })(f[0]);
                li.appendChild(open);
            }
            var sub = document.createElement('div');
            sub.id = 'tree_' + f[0];
            li.appendChild(sub);
            ul.appendChild(li);
        }
        box.innerHTML = '';
        box.appendChild(ul);
    }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <Belneren:sMasterGridToolBar ID="btn" runat="server" OnToolBarClick="btn_ToolBarClick" />
    <table>
            <tr><td class="title">classhid</td><td><belneren:iTextBox ID="classhid" runat="server" /></td></tr>
            <tr><td class="title">endclasshid</td><td><belneren:iTextBox ID="endclasshid" runat="server" /></td></tr>
    </table>
    <div id="tree"></div>
    </form>
</body>
</html>
