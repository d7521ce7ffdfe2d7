<%@ Page Language="C#" %>
<%-- 匯出視窗: Utility.ExportData writes the file to common/tmp and opens this page with ?name=<file>; the page offers the file. --%>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>Export</title>
</head>
<body style="font-size:12px">
    <div style="padding:20px;text-align:center">
        <a id="exportfile" href="#" target="_self"></a>
        <br /><br />
        <input type="button" value="Close" onclick="window.close();" />
    </div>
    <script type="text/javascript">
        var m = /[?&]name=([^&]*)/.exec(window.location.search);
        var name = m ? decodeURIComponent(m[1].replace(/\+/g, ' ')) : '';
        name = name.replace(/^.*[\/\\]/, '');
        var a = document.getElementById('exportfile');
        a.href = 'tmp/' + encodeURIComponent(name);
        a.appendChild(document.createTextNode(name));
    </script>
</body>
</html>
