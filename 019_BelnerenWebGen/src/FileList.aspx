<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="FileList.aspx.vb" Inherits="Belneren.Web.Gen.FileList" %>
<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>檔案</title>
    <link href="../common/styles.css" type="text/css" rel="stylesheet" />
    <style type="text/css">
        #menu { position:absolute; display:none; background:#fff; border:1px solid #666; padding:2px; }
        #menu a { display:block; padding:2px 8px; cursor:pointer; }
    </style>
    <script type="text/javascript">
        // 檔案/資料夾的操作:選單上的動作經 control/controlType/filename 回傳(FileList.aspx.vb)
        var cur = null;
        function dir() { return document.getElementById('dirpath').value; }
        function post(c, t, n) {
            document.getElementById('control').value = c;
            document.getElementById('controlType').value = t;
            document.getElementById('filename').value = n;
            document.forms[0].submit();
        }
        function dirChange(p) { document.getElementById('dirpath').value = p; document.forms[0].submit(); }
        function onControlOver(n) { }
        function onControlOut() { }
        function showMenu(e, el, kind) {
            cur = { name: el.innerText, kind: kind };
            var m = document.getElementById('menu');
            m.style.left = e.pageX + 'px'; m.style.top = e.pageY + 'px'; m.style.display = 'block';
            document.getElementById('menuopen').style.display = kind == 'file' ? 'block' : 'none';
            document.getElementById('menudownload').style.display = kind == 'file' ? 'block' : 'none';
            document.getElementById('menucopy').style.display = kind == 'file' ? 'block' : 'none';
            if (e.stopPropagation) e.stopPropagation();
        }
        function act(c) {
            document.getElementById('menu').style.display = 'none';
            if (!cur) return;
            if (c == 'open') { window.open('fileOpen.aspx?filepath=' + encodeURIComponent(dir() + '/' + cur.name)); return; }
            if (c == 'copy') { document.getElementById('copefile').value = dir() + '/' + cur.name; return; }
            if (c == 'rename') { var n = prompt('', cur.name); if (!n) return; document.getElementById('rename').value = n; }
            if (c == 'delete' && !confirm('?')) return;
            post(c, cur.kind, cur.name);
        }
        function mkdir() { var n = prompt(''); if (n) post('create', 'dir', n); }
        function upload() { window.open('FileUpload.aspx?dir=' + encodeURIComponent(dir()), 'upload', 'width=400,height=240'); }
        document.onclick = function () { document.getElementById('menu').style.display = 'none'; };
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <input type="hidden" id="type" runat="server" />
        <input type="hidden" id="dirpath" runat="server" />
        <input type="hidden" id="orderBy" runat="server" />
        <input type="hidden" id="control" runat="server" />
        <input type="hidden" id="copefile" runat="server" />
        <input type="hidden" id="controlType" runat="server" />
        <input type="hidden" id="filename" runat="server" />
        <input type="hidden" id="pasteState" runat="server" />
        <input type="hidden" id="dircount" runat="server" />
        <input type="hidden" id="rename" name="rename" />
        <div>
            <input type="text" id="selectStr" runat="server" /> <input type="submit" value="篩選" />
            <input type="button" value="上傳" onclick="upload()" />
            <input type="button" value="新資料夾" onclick="mkdir()" />
            <input type="button" value="貼上" onclick="post('paste', 'file', '')" />
        </div>
        <table id="fileListTable" runat="server" border="0" cellspacing="0" cellpadding="2" width="100%">
            <tr id="ListHeader" runat="server">
                <th align="left" onclick="document.getElementById('orderBy').value='filename';document.forms[0].submit();">名稱</th>
                <th align="right" onclick="document.getElementById('orderBy').value='filesize';document.forms[0].submit();">大小</th>
                <th align="left" onclick="document.getElementById('orderBy').value='fileclass';document.forms[0].submit();">類型</th>
                <th align="left" onclick="document.getElementById('orderBy').value='filetime';document.forms[0].submit();">修改時間</th>
            </tr>
        </table>
        <div id="menu">
            <a id="menuopen" onclick="act('open')">開啟</a>
            <a id="menudownload" onclick="act('download')">下載</a>
            <a id="menucopy" onclick="act('copy')">複製</a>
            <a onclick="act('rename')">更名</a>
            <a onclick="act('delete')">刪除</a>
        </div>
    </form>
</body>
</html>
