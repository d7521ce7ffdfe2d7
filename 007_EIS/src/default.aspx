<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.Login" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <link href="eis.css" rel="stylesheet" type="text/css" />
</head>
<body onload="document.getElementById('userid').focus();">
    <form id="Form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <div class="loginbox" onkeydown="if (event.keyCode == 13) { login(); return false; }">
        <h1>EIS</h1>
        <table border="0" cellpadding="0" cellspacing="0">
            <tr><td>User</td><td><input id="userid" type="text" autocomplete="username" /></td></tr>
            <tr><td>Password</td><td><input id="userpwd" type="password" autocomplete="current-password" /></td></tr>
            <tr><td>Language</td><td><%-- the languages of xmldata/aplanguageh --%>
                <belneren:iDropDownList ID="LanguageType" runat="server">
                    <asp:ListItem Value="zh-tw">繁體中文</asp:ListItem>
                    <asp:ListItem Value="zh-cn">简体中文</asp:ListItem>
                    <asp:ListItem Value="en-us">English</asp:ListItem>
                </belneren:iDropDownList></td></tr>
            <tr><td>Store</td><td><input id="storeid" type="text" value="<%= HttpUtility.HtmlAttributeEncode(_CompanyCode ?? "") %>" /></td></tr>
            <%-- the verification code (../EIPFREE/VerifyCode.aspx keeps it in the session); a click shows a new one --%>
            <tr><td>Code</td><td><input id="verifycode" type="text" autocomplete="off" style="width: 80px" />
                <img id="codeimg" src="../EIPFREE/VerifyCode.aspx" alt="" onclick="newCode();" style="vertical-align: middle; cursor: pointer" /></td></tr>
            <tr><td></td><td><input id="btnlogin" type="button" value="Login" onclick="login();" /></td></tr>
        </table>
        <div id="errmsg" class="errmsg"></div>
    </div>
    <script type="text/javascript">
        var errorEmptyUser = "<%= HttpUtility.JavaScriptStringEncode(errorEmptyUser) %>";
        var errorSelectLg = "<%= HttpUtility.JavaScriptStringEncode(errorSelectLg) %>";
        var errorPassward = "<%= HttpUtility.JavaScriptStringEncode(errorPassward) %>";
        var errorVerifyCode = "<%= HttpUtility.JavaScriptStringEncode(errorVerifyCode) %>";
        function newCode() { document.getElementById('codeimg').src = '../EIPFREE/VerifyCode.aspx?' + new Date().getTime(); }
        function showMsg(msg) {
            document.getElementById('errmsg').innerHTML = '';
            document.getElementById('errmsg').appendChild(document.createTextNode(msg));
        }
        function openMain() {
            window.location.href = 'MainMenu.aspx';
        }
        // LoginInSystem(Userid, userpwd, LicenseKey, LgType, VerifyCode, _StoreId); the error
        // "verifysend" asks for the dynamic password (VerifyHandle.aspx) before LoginRedirect.
        // After a login made by the server (MyEIP hand-off, SSO) the fields are empty: the desktop opens.
        function login() {
            var uid = document.getElementById('userid').value;
            var pwd = document.getElementById('userpwd').value;
            var lg = document.getElementById('<%= LanguageType.ClientID %>').value;
            var store = document.getElementById('storeid').value;
            var code = document.getElementById('verifycode').value;
            if (uid.replace(/\s/g, '') == '') { showMsg(errorEmptyUser); return; }
            if (lg == '') { showMsg(errorSelectLg); return; }
            if (code == '') { showMsg(errorVerifyCode); return; }
            showMsg('');
            PageMethods.LoginInSystem(uid, pwd, '', lg, code, store, loginSucceeded, function (error) {
                var msg = error && error.get_message ? error.get_message() : errorPassward;
                if (msg == 'verifysend') { thisLoginRedirect(uid, lg, store); return; }
                newCode();
                showMsg(msg);
            });
        }
        function loginSucceeded(result) {
            if (result) openMain(); else showMsg(errorPassward);
        }
        // the dynamic password: VerifyHandle.aspx answers 'verifyok' when the code was right
        function thisLoginRedirect(uid, lg, store) {
            var w = window.open('VerifyHandle.aspx', 'verify', 'width=420,height=300');
            var t = window.setInterval(function () {
                if (!w || w.closed) {
                    window.clearInterval(t);
                    if (w && w.verifyResult == 'verifyok')
                        PageMethods.LoginRedirect(uid, lg, store, loginSucceeded, function (error) { showMsg(error.get_message()); });
                }
            }, 500);
        }
    </script>
    </form>
</body>
</html>
