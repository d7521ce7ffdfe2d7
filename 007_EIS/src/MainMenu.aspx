<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.MainMenu" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eis.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <div class="topbar">
        <span id="compname"><%= HttpUtility.HtmlEncode(CompShortName) %></span> - <span id="username"><%= HttpUtility.HtmlEncode(UserName) %></span>
        <span style="float: right">
            <asp:UpdatePanel ID="UpdatePanel3" runat="server" RenderMode="Inline">
                <ContentTemplate>
                    <a href="javascript:openHandle('Alerts');">Messages (<span id="alerts"><%= Alerts %></span>)</a>
                    <asp:Button ID="RefreshAlertBtn" runat="server" OnClick="RefreshAlertBtn_Click" Style="display: none" />
                </ContentTemplate>
            </asp:UpdatePanel>
            <a href="javascript:showDesk();">Desktop</a>
            <a href="javascript:openHandle('set');">Settings</a>
            <a href="<%= HttpUtility.HtmlAttributeEncode(HelpUrl ?? "") %>" target="_blank">Help</a>
            <a href="javascript:logout();">Logout</a>
        </span>
    </div>
    <table border="0" cellpadding="0" cellspacing="0" width="100%">
        <tr>
            <%-- modules (approcess rows the user has rights to); a click shows its menus (getMenus) --%>
            <td valign="top" class="leftbar">
                <asp:Table ID="tbmainmenu" runat="server" CellPadding="0" CellSpacing="0" Width="180px" />
                <div id="submenu"></div>
                <div class="rolebox">
                    <belneren:iDropDownList ID="dsRole" runat="server" />
                </div>
            </td>
            <td valign="top">
                <div id="desktop" class="desk">
                    <%-- documents waiting in the approval flow --%>
                    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                        <ContentTemplate>
                            <div class="worktitle">To do <span id="nohids"><%= NoHids %></span></div>
                            <asp:Repeater ID="RepeaterHid" runat="server">
                                <ItemTemplate><div class="hid"><a href="javascript:void(0);" onclick="loadpgUrl('<%# HttpUtility.JavaScriptStringEncode(Convert.ToString(Eval("Hpstr"))) %>', this.innerText);"><%# HttpUtility.HtmlEncode(Convert.ToString(Eval("HID"))) %></a></div></ItemTemplate>
                            </asp:Repeater>
                            <asp:Button ID="RefreshHidBtn" runat="server" OnClick="RefreshHidBtn_Click" Style="display: none" />
                        </ContentTemplate>
                    </asp:UpdatePanel>
                    <asp:UpdatePanel ID="UpdatePanel2" runat="server">
                        <ContentTemplate></ContentTemplate>
                    </asp:UpdatePanel>
                </div>
                <%-- the opened program (../common/pghandle*.aspx) or the default desktop page --%>
                <div id="workarea">
                    <div class="worktitle"><span id="worktitle"></span></div>
                    <iframe id="ifrmain" name="ifrmain" src="about:blank" style="width: 100%; height: 600px; border: 0"></iframe>
                </div>
            </td>
        </tr>
    </table>
    <script type="text/javascript">
        var desktopUrl = "<%= HttpUtility.JavaScriptStringEncode(desktop ?? "") %>";
        var closeFrontMenu = "<%= HttpUtility.JavaScriptStringEncode(CloseFrontMemu ?? "") %>";
        function byId(id) { return document.getElementById(id); }
        function pageError(error) { alert(error && error.get_message ? error.get_message() : error); }
        function setTitle(t) { byId('worktitle').innerHTML = ''; byId('worktitle').appendChild(document.createTextNode(t)); }
        function loadpgUrl(url, title) {
            setTitle(title);
            byId('ifrmain').src = url;
        }
        // Opens a program in its container ../common/pghandle*.aspx and keeps it in the history (aphistory).
        function loadpg(url, pgid, title, path) {
            if (url == '../common/' || url == '') { return; }
            loadpgUrl(url + (url.indexOf('?') > -1 ? '&' : '?') + 'pgid=' + encodeURIComponent(pgid), path ? path : title);
            PageMethods.RemeberHistory(url, pgid, title, path ? path : title, function () { }, pageError);
        }
        function showDesk() {
            setTitle('');
            byId('ifrmain').src = desktopUrl ? desktopUrl : 'about:blank';
        }
        // dialogs of EisHandle.aspx: RiCheng, GongGao, Alerts, set, tmp, RoleSet
        function openHandle(hd) {
            window.open('EisHandle.aspx?HD=' + hd, 'eishandle', 'width=640,height=480');
        }
        function showOutLookBarAnsyc(cell, pid) {
            PageMethods.getMenus(pid, 'apmenu', function (html) { byId('submenu').innerHTML = html; }, pageError);
        }
        function openSub(tr) {
            var next = tr.nextSibling;
            if (next) next.style.display = (next.style.display == 'none') ? '' : 'none';
        }
        function imgover(t) { t.style.backgroundColor = '#e4eef8'; }
        function imgout(t) { t.style.backgroundColor = ''; }
        function logout() {
            PageMethods.LogOut(function () { top.document.location.href = 'logout.aspx'; }, pageError);
        }
        showDesk();
    </script>
    </form>
</body>
</html>
