<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="gen03Grid.aspx.vb" Inherits="Belneren.Web.Gen.gen03Grid" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>作業定義(執行環境)</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 樹的節點:展開或收起其下的表格(tb_<類別>_<流程>[_<選單>])
        function showhide(type, pid, code) {
            var t = document.getElementById('tb_' + (type == 'apmenu' ? 'approcess_' + pid : 'apmenu_' + pid + '_' + code));
            if (t) { t.style.display = t.style.display == 'none' ? '' : 'none'; }
        }
        function UpdateNodes(type, pid) { window.location.reload(); }
        window.onload = function () { document.getElementById('tree').innerHTML = str1; };
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div id="tree" style="float:left;width:30%"></div>
        <iframe name="right" id="right" frameborder="0" style="width:68%;height:96vh"></iframe>
    </form>
</body>
</html>
