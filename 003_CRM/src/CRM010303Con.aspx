<%@ Page Language="C#" AutoEventWireup="true" Inherits="CRM.CRM010303Con" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>CRM010303Con</title>
    <script type="text/javascript">
        function ShowNodes(id, img) { var tr = document.getElementById(id); if (tr) tr.style.display = tr.style.display == 'none' ? '' : 'none'; }
        function SelectCHK(code, cb) {
            var tr = document.getElementById('TR_' + code); if (!tr) return;
            var a = tr.getElementsByTagName('input');
            for (var i = 0; i < a.length; i++) { if (a[i].type == 'checkbox') a[i].checked = cb.checked; }
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:Table ID="MainTable" runat="server" />
    </form>
</body>
</html>
