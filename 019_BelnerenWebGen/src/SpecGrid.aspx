<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="SpecGrid.aspx.vb" Inherits="Belneren.Web.Gen.SpecGrid" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>規格模式</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 展開/收合流程(apmenu)或選單(apmodel)下的表格
        function showhide(kind, pid, code) {
            var tb = document.getElementById(kind == 'apmenu' ? 'tb_approcess_' + pid : 'tb_apmenu_' + pid + '_' + code);
            if (tb) tb.style.display = (tb.style.display == 'none') ? '' : 'none';
        }
        function UpdateNodes(kind, pid) {
            location.href = 'SpecGrid.aspx?npg=apmodelg';
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server"></asp:ScriptManager>
        <div id="tree"></div>
    </form>
    <script type="text/javascript">
        document.getElementById('tree').innerHTML = str1;
    </script>
</body>
</html>
