<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="FileTree.aspx.vb" Inherits="Belneren.Web.Gen.FileTree" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>資料夾</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <script type="text/javascript">
        // 展開一個資料夾:頁面方法 getServerResponse 給出它的子資料夾,接在它的列之下
        function startRequest(path) {
            var img = window.event ? window.event.srcElement : null;
            PageMethods.getServerResponse(path.replace(/\\\\/g, '\\'), function (t) {
                var rows = (t && t.rows) ? t.rows : (t || []);
                var row = img ? img.parentNode.parentNode : null, html = '';
                for (var i = 0; i < rows.length; i++) {
                    var p = rows[i].sPath.replace(/\\\\/g, '\\');
                    html += '<div style="padding-left:16px"><a href="FileList.aspx?dir=' + encodeURIComponent(p) + '" target="formframe" style="color:black">' + rows[i].DirName + '</a></div>';
                }
                if (row) { row.cells[row.cells.length - 1].insertAdjacentHTML('beforeend', html); }
            });
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
        <asp:HyperLink ID="VirDirectory" runat="server" />
        <table id="tree" runat="server" border="0" cellpadding="0" cellspacing="0"></table>
    </form>
</body>
</html>
