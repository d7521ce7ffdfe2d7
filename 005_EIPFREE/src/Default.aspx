<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPFREE.MainMenu" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIP</title>
    <link href="eipfree.css" rel="stylesheet" type="text/css" />
</head>
<body onclick="hideMenus();">
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <div class="topbar">
        EIP
        <span style="float: right">
            <a href="javascript:showDesk();">Desktop</a>
            <a href="javascript:openSettings();">Settings</a>
            <a href="javascript:logout();">Logout</a>
        </span>
    </div>
    <div id="desktop">
        <%-- top tabs: the shortcut desktop and the user's own tabs (aptab) --%>
        <div class="tabs">
            <asp:UpdatePanel ID="UpdatePanel2" runat="server">
                <ContentTemplate>
                    <span id="tab_" class="tab" onclick="selectTab('');"><%= HttpUtility.HtmlEncode(Belneren.Web.Utility.iMessage.GetString("pop010106_fast")) %></span>
                    <asp:Repeater ID="TopRepeater" runat="server">
                        <ItemTemplate><span id="tab_<%# Eval("tabid") %>" class="tab" onclick="selectTab('<%# Eval("tabid") %>');" oncontextmenu="openTabMenu('<%# Eval("tabid") %>'); return false;"><%# HttpUtility.HtmlEncode(Convert.ToString(Eval("tabtitle"))) %></span></ItemTemplate>
                    </asp:Repeater>
                    <span class="tab" title="+" onclick="addTab();">+</span>
                    <asp:Button ID="RefreshSubMenu" runat="server" OnClick="RefreshSubMenu_Click" Style="display: none" />
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <%-- shortcuts of the chosen tab (aptabprogram) or of the desktop (apfavorates) --%>
        <div class="desk">
            <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                <ContentTemplate>
                    <asp:DataList ID="ProgramsDL" runat="server" RepeatDirection="Horizontal" RepeatColumns="10">
                        <ItemTemplate>
                            <div class="shortcut" id="sc_<%# Eval("pgid") %>" title="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("title"))) %>" onclick="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("hpstr"))) %>" oncontextmenu="openContextMenu('<%# Eval("pgid") %>', true); return false;">
                                <img src="images/Program/<%# Eval("imgid") %>.png" alt="" /><br />
                                <%# HttpUtility.HtmlEncode(Convert.ToString(Eval("name"))) %>
                            </div>
                        </ItemTemplate>
                    </asp:DataList>
                    <asp:Button ID="RefreshBtn" runat="server" OnClick="RefreshBtn_Click" Style="display: none" />
                </ContentTemplate>
            </asp:UpdatePanel>
            <asp:TextBox ID="TopClass" runat="server" Style="display: none" />
        </div>
        <%-- module bar (approcess rows the user has rights to) --%>
        <div class="modulebar">
            <asp:DataList ID="MenuDL" runat="server" RepeatDirection="Horizontal" RepeatColumns="12">
                <ItemTemplate>
                    <div class="module" id="mod_<%# Eval("pgid") %>" title="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("title"))) %>" onclick="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("hpstr"))) %>">
                        <img src="images/projects/<%# Eval("imgid") %>.png" alt="" /><br />
                        <%# HttpUtility.HtmlEncode(Convert.ToString(Eval("name"))) %>
                    </div>
                </ItemTemplate>
            </asp:DataList>
        </div>
        <%-- sub-menus of the chosen module: its menu groups (apmenu) and their programs (apmodel) --%>
        <table border="0" cellpadding="0" cellspacing="0">
            <tr>
                <td id="submenu_codes" valign="top"></td>
                <td id="submenu_programs" valign="top"></td>
            </tr>
        </table>
    </div>
    <%-- the opened program (../common/pghandle*.aspx) --%>
    <div id="workarea" class="workarea">
        <div class="worktitle"><a href="javascript:showDesk();">&lt;&lt;</a> <span id="worktitle"></span></div>
        <iframe id="ifrmain" name="ifrmain" src="about:blank" style="height: 600px"></iframe>
    </div>
    <%-- right-click menu of a program: put it on the desktop or on a tab, or take it off --%>
    <div id="contextmenu" class="contextmenu">
        <asp:UpdatePanel ID="UpdatePanel3" runat="server">
            <ContentTemplate>
                <div id="cm_add" onclick="addShortCut('');">+ <%= HttpUtility.HtmlEncode(Belneren.Web.Utility.iMessage.GetString("pop010106_fast")) %></div>
                <asp:Repeater ID="RepeaterContectMenu" runat="server">
                    <ItemTemplate><div class="cm_tab" onclick="addShortCut('<%# Eval("tabid") %>');">+ <%# HttpUtility.HtmlEncode(Convert.ToString(Eval("tabtitle"))) %></div></ItemTemplate>
                </asp:Repeater>
            </ContentTemplate>
        </asp:UpdatePanel>
        <div id="cm_del" onclick="removeShortCut();">-</div>
    </div>
    <div id="tabmenu" class="contextmenu">
        <div onclick="renameTab();">...</div>
        <div onclick="deleteTab();">-</div>
    </div>
    <script type="text/javascript">
        var curPgid = '';       // program of the open context menu
        var curTabMenu = '';    // tab of the open tab menu
        var curPid = '';        // module shown in the sub-menu

        function byId(id) { return document.getElementById(id); }
        function pageError(error) { alert(error && error.get_message ? error.get_message() : error); }
        function topClass() { return byId('<%= TopClass.ClientID %>'); }

        // Opens a program: beforepgload (ap_beforepgload) may return a message, which stops it;
        // otherwise the program's container page ../common/pghandle*.aspx?pgid= shows in the work area.
        function loadpg(url, pgid, title, path, isShortCut) {
            if (url == '../common/' || url == '') { return; }
            PageMethods.beforepgload(pgid, function (msg) {
                if (msg) { alert(msg); return; }
                byId('worktitle').innerHTML = '';
                byId('worktitle').appendChild(document.createTextNode(path ? path : title));
                byId('ifrmain').src = url + (url.indexOf('?') > -1 ? '&' : '?') + 'pgid=' + encodeURIComponent(pgid);
                byId('desktop').style.display = 'none';
                byId('workarea').style.display = 'block';
                byId('ifrmain').style.height = Math.max(300, (window.innerHeight || document.documentElement.clientHeight) - 70) + 'px';
            }, pageError);
        }
        function showDesk() {
            byId('workarea').style.display = 'none';
            byId('ifrmain').src = 'about:blank';
            byId('desktop').style.display = 'block';
            refreshDesk();
        }
        function openSettings() {
            loadpgUrl('Settings.aspx', 'Settings');
        }
        function loadpgUrl(url, title) {
            byId('worktitle').innerHTML = '';
            byId('worktitle').appendChild(document.createTextNode(title));
            byId('ifrmain').src = url;
            byId('desktop').style.display = 'none';
            byId('workarea').style.display = 'block';
            byId('ifrmain').style.height = Math.max(300, (window.innerHeight || document.documentElement.clientHeight) - 70) + 'px';
        }
        function logout() {
            if (typeof (Const_EIS_MainMenu_Logout) == 'undefined' || Const_EIS_MainMenu_Logout == '' || confirm(Const_EIS_MainMenu_Logout)) {
                top.document.location.href = 'Logout.aspx';
            }
        }

        // Module bar: the sub-menu of a module, its menu groups on the left and the programs of the
        // first group beside them (getMenus returns "<programs>__@@__@@__<groups>").
        function locationSys(pid) {
            curPid = pid;
            PageMethods.getMenus(pid, 'apmenu', '', function (html) {
                var parts = html.split('__@@__@@__');
                byId('submenu_programs').innerHTML = parts[0];
                byId('submenu_codes').innerHTML = parts.length > 1 ? parts[1] : '';
            }, pageError);
        }
        function clickSubMenu(pid, code) {
            var codes = byId(pid + '_apmenu');
            if (codes) {
                var cells = codes.getElementsByTagName('td');
                for (var i = 0; i < cells.length; i++) {
                    cells[i].style.backgroundImage = (cells[i].id == pid + '_' + code) ? 'url(images/menu_bg2.gif)' : 'url(images/menu_bg1.gif)';
                }
            }
            PageMethods.getMenus(pid, 'apmodel', code, function (html) {
                byId('submenu_programs').innerHTML = html;
            }, pageError);
        }

        // Tabs
        function selectTab(tabid) {
            topClass().value = tabid;
            markTab();
            refreshDesk();
        }
        function markTab() {
            var spans = byId('desktop').getElementsByTagName('span');
            for (var i = 0; i < spans.length; i++) {
                if (spans[i].id && spans[i].id.indexOf('tab_') == 0) {
                    spans[i].className = (spans[i].id == 'tab_' + topClass().value) ? 'tab selected' : 'tab';
                }
            }
        }
        function refreshDesk() { __doPostBack('<%= RefreshBtn.UniqueID %>', ''); }
        function refreshTabs() { __doPostBack('<%= RefreshSubMenu.UniqueID %>', ''); }
        function addTab() {
            var title = prompt('+', '');
            if (title) {
                var order = byId('desktop').getElementsByTagName('span').length;
                PageMethods.modSubMenu('', title, String(order), 'add', refreshTabs, pageError);
            }
        }
        function openTabMenu(tabid) {
            curTabMenu = tabid;
            showMenu('tabmenu');
        }
        function renameTab() {
            var span = byId('tab_' + curTabMenu);
            var title = prompt('', span ? (span.textContent || span.innerText) : '');
            if (title) { PageMethods.modSubMenu(curTabMenu, title, '0', 'mod', refreshTabs, pageError); }
        }
        function deleteTab() {
            if (confirm('-')) {
                if (topClass().value == curTabMenu) { topClass().value = ''; }
                PageMethods.modSubMenu(curTabMenu, '', '', 'del', function () { refreshTabs(); }, pageError);
            }
        }

        // Shortcuts: right click on a program of a sub-menu puts it on the desktop or on a tab; right
        // click on a shortcut takes it off the tab shown.
        function openContextMenu(pgid, onDesk) {
            curPgid = pgid;
            byId('cm_add').style.display = onDesk ? 'none' : 'block';
            var tabs = byId('contextmenu').getElementsByTagName('div');
            for (var i = 0; i < tabs.length; i++) {
                if (tabs[i].className == 'cm_tab') { tabs[i].style.display = onDesk ? 'none' : 'block'; }
            }
            byId('cm_del').style.display = onDesk ? 'block' : 'none';
            showMenu('contextmenu');
        }
        function showMenu(id) {
            hideMenus();
            var ev = window.event;
            var menu = byId(id);
            if (ev) {
                if (ev.preventDefault) { ev.preventDefault(); }
                ev.returnValue = false;
                menu.style.left = (ev.clientX + (document.documentElement.scrollLeft || document.body.scrollLeft)) + 'px';
                menu.style.top = (ev.clientY + (document.documentElement.scrollTop || document.body.scrollTop)) + 'px';
            }
            menu.style.display = 'block';
        }
        function hideMenus() {
            byId('contextmenu').style.display = 'none';
            byId('tabmenu').style.display = 'none';
        }
        function addShortCut(tabid) {
            PageMethods.setShortCut(curPgid, tabid, function () { selectTab(tabid); }, pageError);
        }
        function removeShortCut() {
            PageMethods.delShortCut(curPgid, topClass().value, refreshDesk, pageError);
        }

        if (typeof (Sys) != 'undefined') {
            Sys.WebForms.PageRequestManager.getInstance().add_endRequest(markTab);
        }
        markTab();
    </script>
    </form>
</body>
</html>
