<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIS.VerifyHandle" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Verify</title>
</head>
<body style="margin:0">
    <form id="form1" runat="server">
    <%-- VerifySend / VerifyDpwd run in the frame; VerifyDpwd's window.returnValue='verifyok' is handed to the opener --%>
    <iframe id="verifyframe" src="<%= src %>" style="width:100%;height:260px;border:0"
        onload="try { var f = this.contentWindow; f.close = function () { window.verifyResult = f.returnValue; window.close(); }; if (f.returnValue) f.close(); } catch (e) { }"></iframe>
    </form>
</body>
</html>
