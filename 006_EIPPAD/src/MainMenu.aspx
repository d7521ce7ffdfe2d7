<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPPAD.MainMenu" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <meta name="viewport" content="width=device-width, initial-scale=1" />
    <title>EIP</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body onclick="hideMenus();">
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <div class="topbar">
        EIP
        <span style="float: right">
            <a href="javascript:showDesk();">Desktop</a>
            <a href="javascript:openHandle('Alerts');">Messages</a>
            <a href="javascript:openHandle('set');">Settings</a>
            <a href="javascript:logout();">Logout</a>
        </span>
    </div>
    <div id="desktop">
        <%-- shortcuts (apfavorates isshortcut='1', by porder) --%>
        <div class="desk">
            <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                <ContentTemplate>
                    <asp:DataList ID="ProgramsDL" runat="server" RepeatDirection="Horizontal" RepeatColumns="8">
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
        </div>
        <%-- module bar (approcess rows the user has rights to) --%>
        <div class="modulebar">
            <asp:DataList ID="MenuDL" runat="server" RepeatDirection="Horizontal" RepeatColumns="8">
                <ItemTemplate>
                    <div class="module" id="mod_<%# Eval("pgid") %>" title="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("title"))) %>" onclick="<%# HttpUtility.HtmlAttributeEncode(Convert.ToString(Eval("hpstr"))) %>">
                        <img src="images/projects/<%# Eval("imgid") %>.png" alt="" /><br />
                        <%# HttpUtility.HtmlEncode(Convert.ToString(Eval("name"))) %>
                    </div>
                </ItemTemplate>
            </asp:DataList>
        </div>
        <%-- programs of the chosen module (getMenus) --%>
        <div id="submenu"></div>
    </div>
    <%-- the opened program (../common/pghandle*.aspx) --%>
    <div id="workarea" class="workarea">
        <div class="worktitle"><a href="javascript:showDesk();">&lt;&lt;</a> <span id="worktitle"></span></div>
        <iframe id="ifrmain" name="ifrmain" src="about:blank" style="height: 600px"></iframe>
    </div>
    <%-- right-click (long press) menu of a program: put it on the desktop or take it off --%>
    <div id="contextmenu" class="contextmenu">
        <div id="cm_add" onclick="addShortCut();">+</div>
        <div id="cm_del" onclick="removeShortCut();">-</div>
    </div>
    <script type="text/javascript">
        var curPgid = '';
        function byId(id) { return document.getElementById(id); }
        function pageError(error) { alert(error && error.get_message ? error.get_message() : error); }
        // beforepgload (ap_beforepgload) may return a message, which stops the program.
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
        function refreshDesk() { __doPostBack('<%= RefreshBtn.UniqueID %>', ''); }
        function logout() { top.document.location.href = 'Logout.aspx'; }
        // dialogs of EisHandle.aspx: RiCheng, GongGao, Alerts, set, tmp, RoleSet
        function openHandle(hd) {
            window.open('EisHandle.aspx?HD=' + hd, 'eishandle', 'width=640,height=480');
        }
        function locationSys(pid) {
            PageMethods.getMenus(pid, 'apmenu', function (html) { byId('submenu').innerHTML = html; }, pageError);
        }
        function openContextMenu(pgid, onDesk) {
            curPgid = pgid;
            byId('cm_add').style.display = onDesk ? 'none' : 'block';
            byId('cm_del').style.display = onDesk ? 'block' : 'none';
            hideMenus();
            var ev = window.event, menu = byId('contextmenu');
            if (ev) {
                if (ev.preventDefault) { ev.preventDefault(); }
                menu.style.left = (ev.clientX + (document.documentElement.scrollLeft || document.body.scrollLeft)) + 'px';
                menu.style.top = (ev.clientY + (document.documentElement.scrollTop || document.body.scrollTop)) + 'px';
            }
            menu.style.display = 'block';
        }
        function hideMenus() { byId('contextmenu').style.display = 'none'; }
        function addShortCut() { PageMethods.setShortCut(curPgid, refreshDesk, pageError); }
        function removeShortCut() { PageMethods.delShortCut(curPgid, refreshDesk, pageError); }
    </script>
    </form>
</body>
</html>
