<%@ Page Language="C#" %>
<%-- LogVerify.aspx logs a user of another site in and opens the EIS desktop here --%>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>EIS</title>
    <script type="text/javascript">document.location.href = 'MainMenu.aspx';</script>
</head>
<body>
    <a href="MainMenu.aspx">EIS</a>
</body>
</html>
