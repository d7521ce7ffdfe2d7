<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPFREE.Login" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIP</title>
    <link href="eippad.css" rel="stylesheet" type="text/css" />
</head>
<body onload="document.getElementById('userid').focus();">
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
    <div class="loginbox" onkeydown="if (event.keyCode == 13) { login(); return false; }">
        <h1>EIP</h1>
        <table border="0" cellpadding="0" cellspacing="0">
            <tr><td>User</td><td><input id="userid" type="text" autocomplete="username" /></td></tr>
            <tr><td>Password</td><td><input id="userpwd" type="password" autocomplete="current-password" /></td></tr>
            <tr><td>Language</td><td><asp:DropDownList ID="LanguageType" runat="server" DataTextField="lgname" DataValueField="lgtype" /></td></tr>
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
        function showMsg(msg) {
            document.getElementById('errmsg').innerHTML = '';
            document.getElementById('errmsg').appendChild(document.createTextNode(msg));
        }
        function newCode() { document.getElementById('codeimg').src = '../EIPFREE/VerifyCode.aspx?' + new Date().getTime(); }
        // LoginInSystem(Userid, userpwd, LicenseKey, LgType, VerifyCode, _StoreId): EIPFREE sends no
        // licence key; on success the tablet desktop MainMenu.aspx opens.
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
            PageMethods.LoginInSystem(uid, pwd, '', lg, code, store, loginSucceeded, loginFailed);
        }
        function loginSucceeded(result) {
            if (result) {
                window.location.href = 'MainMenu.aspx';
            } else {
                showMsg(errorPassward);
            }
        }
        function loginFailed(error) {
            newCode();
            showMsg(error && error.get_message ? error.get_message() : errorPassward);
        }
    </script>
    </form>
</body>
</html>
