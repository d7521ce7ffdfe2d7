<%@ Page Language="C#" AutoEventWireup="false" Inherits="Belneren.Web.Help.help" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>help</title>
    <script type="text/javascript">
        window.onload = function () {
            var pid = document.getElementById("pid").value, pgid = document.getElementById("pgid").value;
            document.getElementById("topic").src = "topic.aspx";
            document.getElementById("main").src = "Conten.aspx?pid=" + encodeURIComponent(pid) + "&pgid=" + encodeURIComponent(pgid);
        };
    </script>
</head>
<body style="margin:0">
    <iframe id="topic" name="topic" style="width:24%;height:96vh;border:0"></iframe>
    <iframe id="main" name="main" style="width:74%;height:96vh;border:0"></iframe>
</body>
</html>
