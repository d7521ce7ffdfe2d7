<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Help.topic" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>topic</title>
    <script type="text/javascript">
        function OpenMain(pid, pgid) {
            var tr = document.getElementById("TR_" + pid);
            if (tr) tr.style.display = tr.style.display == "none" ? "" : "none";
            OpenMainChild(pid, pgid);
        }
        function OpenMainChild(pid, pgid) {
            parent.document.getElementById("main").src = "Conten.aspx?pid=" + encodeURIComponent(pid) + "&pgid=" + encodeURIComponent(pgid);
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
    <belneren:iTable ID="MenuTable" runat="server" />
    </form>
</body>
</html>
