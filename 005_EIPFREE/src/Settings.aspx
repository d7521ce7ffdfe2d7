<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPFREE.Settings" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Settings</title>
    <link href="eipfree.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ToolkitScriptManager1" runat="server" />
    <%-- tabs: the desktop shortcuts (tp_shortcut) and each of the user's tabs (tp_<tabid>) --%>
    <asp:Panel ID="Tc" runat="server" CssClass="tabs" />
    <asp:Panel ID="Tc2" runat="server" CssClass="desk">
        <asp:Panel ID="TabPanel1" runat="server" CssClass="tree">
            <%-- the programs the user may open, by module and menu group; a ticked program goes on the chosen tab --%>
            <ul>
                <asp:Literal ID="BrowserTree" runat="server" />
            </ul>
        </asp:Panel>
    </asp:Panel>
    <script type="text/javascript">
        var curTab = '';
        // Calls a page method of the desktop page (Default.aspx), where setShortCut/delShortCut live.
        function callMain(method, args, done) {
            var xhr = new XMLHttpRequest();
            xhr.open('POST', 'Default.aspx/' + method, true);
            xhr.setRequestHeader('Content-Type', 'application/json; charset=utf-8');
            xhr.onreadystatechange = function () {
                if (xhr.readyState == 4) {
                    if (xhr.status == 200) { if (done) { done(); } }
                    else { try { alert(JSON.parse(xhr.responseText).Message); } catch (e) { alert(xhr.status); } }
                }
            };
            xhr.send(JSON.stringify(args));
        }
        function tpClick(tab) {
            curTab = (tab.id == 'tp_shortcut') ? '' : tab.id.substring(3);
            var tabs = document.getElementById('<%= Tc.ClientID %>').getElementsByTagName('span');
            for (var i = 0; i < tabs.length; i++) { tabs[i].className = (tabs[i] == tab) ? 'tab selected' : 'tab'; }
            var boxes = document.getElementsByName('chkpgid');
            for (var j = 0; j < boxes.length; j++) { boxes[j].checked = false; }
        }
        function chkClick() {
            callMain(this.checked ? 'setShortCut' : 'delShortCut', { pgid: this.value, tabId: curTab }, null);
        }
        (function () {
            var tabs = document.getElementById('<%= Tc.ClientID %>').getElementsByTagName('span');
            for (var i = 0; i < tabs.length; i++) { tabs[i].className = 'tab'; }
            if (tabs.length > 0) { tpClick(tabs[0]); }
            var boxes = document.getElementsByName('chkpgid');
            for (var j = 0; j < boxes.length; j++) { boxes[j].onclick = chkClick; }
        })();
    </script>
    </form>
</body>
</html>
