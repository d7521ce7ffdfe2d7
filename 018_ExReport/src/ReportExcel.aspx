<%@ Page Language="C#" AutoEventWireup="true" Inherits="Belneren.Web.ExReport.ReportExcel" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>ReportExcel</title>
    <script type="text/javascript">
        // 查询条件(页面载入时由 queryParmeter.Add 填入), 输出时带到 ExportForm.aspx
        var queryParmeter = {
            keys: [], values: [],
            Add: function (k, v) { this.keys.push(k); this.values.push(v); },
            Url: function (gid) {
                var u = "ExportForm.aspx?gid=" + encodeURIComponent(gid);
                for (var i = 0; i < this.keys.length; i++) u += "&" + encodeURIComponent(this.keys[i]) + "=" + encodeURIComponent(this.values[i]);
                return u;
            }
        };
        // 工具列:查詢送回(條件重新填入queryParmeter),匯出以目前的條件開啟ExportForm.aspx(填好的活頁簿)
        function btn_Click(tag) {
            if (tag != 'Export') return;
            for (var i = 0; i < queryParmeter.keys.length; i++) {
                var f = document.getElementById(queryParmeter.keys[i]);
                if (f && f.value !== undefined) queryParmeter.values[i] = f.value;
            }
            var gid = /[?&]gid=([^&]*)/.exec(window.location.search);
            window.location.href = queryParmeter.Url(gid ? decodeURIComponent(gid[1]) : '');
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <belneren:iToolBar ID="btn" runat="server" Click="btn_Click">
        <Items>
            <belneren:ItemQuery AutoPostBack="true" />
            <belneren:ItemExport />
        </Items>
    </belneren:iToolBar>
    <belneren:iTable ID="InputTable" runat="server" />
    <asp:TextBox ID="NthPage" runat="server" style="display:none" />
    </form>
</body>
</html>
