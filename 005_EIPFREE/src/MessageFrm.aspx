<%@ Page Language="C#" AutoEventWireup="true" Inherits="EIPFREE.MessageFrm" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Message</title>
    <link href="eipfree.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <%-- frame of a memo: MessageMemo.aspx?id=<bodyno> with the id this page was given --%>
    <iframe id="memofrm" src="about:blank" style="width: 100%; height: 360px; border: 0"></iframe>
    <script type="text/javascript">
        var m = /[?&]id=([^&]*)/.exec(window.location.search);
        document.getElementById('memofrm').src = 'MessageMemo.aspx?id=' + (m ? m[1] : '');
    </script>
</body>
</html>
