// 程式設計器的程式樹(gen01g/gen01Grid):頁面登記的str1為已展開的樹,其餘節點按需由gen01.asmx(GetMenus)取回
var GenTree = {
    mode: 'g',
    show: function (mode) {
        GenTree.mode = mode;
        document.getElementById('tree').innerHTML = (typeof (str1) === 'undefined') ? '' : str1;
    },
    // gen01.asmx的GetMenus(SOAP):回傳DataTable的各列
    load: function (tb, key, code, done) {
        var x = new XMLHttpRequest();
        x.open('POST', 'gen01.asmx', true);
        x.setRequestHeader('Content-Type', 'text/xml; charset=utf-8');
        x.setRequestHeader('SOAPAction', '"http://tempuri.example/gen/GetMenus"');
        x.onreadystatechange = function () {
            if (x.readyState !== 4 || x.status !== 200) return;
            var rows = [], doc = x.responseXML.getElementsByTagName('DocumentElement')[0];
            for (var i = 0; doc && i < doc.childNodes.length; i++) {
                var n = doc.childNodes[i], r = {};
                if (n.nodeType !== 1) continue;
                for (var j = 0; j < n.childNodes.length; j++) if (n.childNodes[j].nodeType === 1) r[n.childNodes[j].nodeName] = n.childNodes[j].textContent;
                rows.push(r);
            }
            done(rows);
        };
        x.send('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/"><soap:Body>' +
            '<GetMenus xmlns="http://tempuri.example/gen/"><TbName>' + tb + '</TbName><Pid>' + GenTree.esc(key) + '</Pid><MenuCode>' + GenTree.esc(code) + '</MenuCode></GetMenus></soap:Body></soap:Envelope>');
    },
    esc: function (s) {
        return String(s || '').replace(/&/g, '&amp;').replace(/</g, '&lt;').replace(/>/g, '&gt;').replace(/'/g, '&#39;').replace(/"/g, '&quot;');
    },
    // 子節點所在的父節點(td id)
    parentId: function (tb, key, code) {
        switch (tb) {
            case 'apmenu': return 'approcess_' + key;
            case 'apmodel': return 'apmenu_' + key + '_' + (code || '');
            case 'apmodelg': return 'apmodel_' + key;
            default: return 'apmodelg_' + key;
        }
    },
    row: function (id, html, attrs) {
        return '<tr><td style="width:8px;"></td><td id="' + GenTree.esc(id) + '"' + (attrs || '') + '>' + html + '</td></tr>';
    },
    toggle: function (tb, key, code) {
        return '<img src="images/one_close.gif" id="img_' + GenTree.esc(GenTree.parentId(tb, key, code)) + '" style="cursor:pointer" onclick="showhide(\'' + tb + '\',\'' + GenTree.esc(key) + '\',\'' + GenTree.esc(code) + '\')">';
    },
    link: function (href, title, text) {
        return '<a href="' + GenTree.esc(href) + '" target="right" title="' + GenTree.esc(title) + '">' + text + '</a>';
    },
    // 各層的列,與頁面(gen01g.aspx.vb / gen01Grid.aspx.vb)畫出的相同
    html: function (tb, rows, section) {
        var e = GenTree.esc, s = '';
        for (var i = 0; i < rows.length; i++) {
            var r = rows[i];
            if (tb === 'apmenu') {
                s += GenTree.row('apmenu_' + r.pid + '_' + (r.code || ''), GenTree.toggle('apmodel', r.pid, r.code) + '<font color="#372aa3"><b>' + e(r.name) + '</b></font>');
            } else if (tb === 'apmodel' && GenTree.mode === 'grid') {
                var text = e(r.name) + '(' + e(r.pgid) + ')';
                if (r.isdisplay === '0') text = '<font color="green">' + text + '</font>';
                s += GenTree.row('apmodel_' + r.pgid, '<img src="images/s_submenu.gif">&nbsp;<u>' + e(r.porder) + '</u>&nbsp;' +
                    GenTree.link((r.codept === 'st' ? 'gen02.aspx' : 'gen01Form.aspx') + '?pgid=' + r.pgid + '&pid=' + r.pid, r.pgid, text));
            } else if (tb === 'apmodel') {
                s += GenTree.row('apmodel_' + r.pgid, GenTree.toggle('apmodelg', r.pgid, '') +
                    '<img src="images/s_submenu.gif" style="cursor:pointer" ondblclick="UpdateNodes(\'apmodelg\',\'' + e(r.pgid) + '\')">&nbsp;<u>' + e(r.porder) + '</u>&nbsp;' +
                    GenTree.link('gen01model.aspx?pgid=' + r.pgid + '&pig=' + r.pid, r.pgid, e(r.name) + '(' + e(r.pgid) + ')'));
            } else if (tb === 'apmodelg') {
                var page = { tj: 'gen02modelg', b: 'gen08modelg', r: 'ReportHead', rs: 'gen08modelg', cr: 'gen08modelg' }[r.formtype] || 'gen01modelg';
                s += GenTree.row('apmodelg_' + r.gid, GenTree.toggle('apfield', r.gid, '') +
                    '<img src="images/s_submenu2.gif" style="cursor:pointer" ondblclick="UpdateNodes(\'apfield\',\'' + e(r.gid) + '\')"> ' +
                    GenTree.link(page + '.aspx?pgid=' + r.pgid + '&pig=' + r.pid + '&gid=' + r.gid, r.gid, e(r.gid)), ' codept="' + e(r.codept) + '" formtype="' + e(r.formtype) + '"');
            } else {
                s += GenTree.row('apfield_' + r.fid, '<img src="images/s_submenu3.gif">&nbsp;<u>' + e(section === 'Q' ? r.porderg : r.porder) + '</u>&nbsp;' +
                    GenTree.link(GenTree.fieldPage(r, section) + '?pid=' + r.pid + '&pgid=' + r.pgid + '&gid=' + r.gid + '&fid=' + r.fid + (section ? '&menucode=' + section.toLowerCase() : ''), r.fid,
                        e(r.fid) + '(' + e(((r.codept === '19' || r.codept === '05') && section !== 'Q' ? r.fnameg : r.fname) || '').replace(/\r?\n/g, '') + '-' + e(section === 'Q' ? r.IsDisplayqr : r.isdisplay) + ')'));
            }
        }
        return s;
    },
    // 欄位的設定頁(gen01g.aspx.vb insert_apfieldsub)
    fieldPage: function (r, section) {
        var c = r.codept;
        switch ((r.formtype || '').toLowerCase()) {
            case 'g': case 'qu': return (c === '19' || c === '12') ? 'gen09fieldg.aspx' : 'gen01fieldg.aspx';
            case 'b': return section === 'Q' ? 'gen08fieldg.aspx' : 'gen09fieldgf.aspx';
            case 'bg': return (c === '17' || c === '12') ? 'gen09fieldgf.aspx' : 'gen01fieldg.aspx';
            case 'tj': return 'gen02field.aspx';
            case 'r': return section === 'Q' ? 'gen08fieldg.aspx' : 'ReportField.aspx';
            case 'rs': case 'cr': return 'gen08fieldg.aspx';
            default: return 'gen01fieldf.aspx';
        }
    },
    // 報表(05/03)分查詢條件與內容兩段,15/08只有查詢條件
    fields: function (gid, table) {
        var td = document.getElementById('apmodelg_' + gid), codept = td ? td.getAttribute('codept') : '';
        var head = function (text) { return '<tr><td style="width:8px;"></td><td><img src="images/one_open.gif"><font color="#372aa3"><b>' + text + '</b></font></td></tr>'; };
        if (codept === '05' || codept === '03' || codept === '15' || codept === '08') {
            GenTree.load('apfield', gid, 'q', function (q) {
                table.innerHTML = head('QueryInput') + GenTree.html('apfield', q, 'Q');
                if (codept === '05' || codept === '03') GenTree.load('apfield', gid, '', function (c) { table.innerHTML += head('Content') + GenTree.html('apfield', c, 'C'); });
            });
        } else {
            GenTree.load('apfield', gid, '', function (rows) { table.innerHTML = GenTree.html('apfield', rows, ''); });
        }
    }
};

// 展開/收合一個節點;未取回的子節點先由服務取回
function showhide(tb, key, code) {
    var id = GenTree.parentId(tb, key, code), child = document.getElementById('tb_' + id), img = document.getElementById('img_' + id);
    if (child) {
        var open = child.style.display === 'none';
        child.style.display = open ? '' : 'none';
        if (img) img.src = 'images/' + (open ? 'one_open' : 'one_close') + '.gif';
        return;
    }
    var parent = document.getElementById(id);
    if (!parent) return;
    var tr = document.createElement('tr'), cell = document.createElement('td');
    tr.appendChild(document.createElement('td'));
    tr.appendChild(cell);
    cell.innerHTML = '<table id="tb_' + GenTree.esc(id) + '" border="0"></table>';
    parent.parentNode.parentNode.insertBefore(tr, parent.parentNode.nextSibling);
    var table = cell.firstChild;
    if (img) img.src = 'images/one_open.gif';
    if (tb === 'apfield') { GenTree.fields(key, table); return; }
    GenTree.load(tb, key, code, function (rows) { table.innerHTML = GenTree.html(tb, rows, ''); });
}

// 重新取回一個節點的子節點
function UpdateNodes(tb, key, code) {
    var child = document.getElementById('tb_' + GenTree.parentId(tb, key, code));
    if (child) { var tr = child.parentNode.parentNode; tr.parentNode.removeChild(tr); }
    showhide(tb, key, code);
}

// 表單欄位的挑選(gen01modelg/gen02modelg/gen08modelg/ReportHead):選取的欄位由一個清單移到另一個,
// 新選的記在selected,移除已存在的記在deleted(逗號分隔,存檔時由頁面處理)
var GenFields = {
    list: function (id) { var h = document.getElementById(id); return h.value ? h.value.split(',') : []; },
    set: function (id, a) { document.getElementById(id).value = a.join(','); },
    move: function (from, to, each) {
        var f = document.getElementById(from), t = document.getElementById(to);
        for (var i = f.options.length - 1; i >= 0; i--) {
            var o = f.options[i];
            if (!o.selected) continue;
            o.selected = false;
            f.removeChild(o);
            t.appendChild(o);
            each(o.value);
        }
    },
    add: function (from, to, selected, deleted) {
        GenFields.move(from, to, function (v) {
            var d = GenFields.list(deleted), k = d.indexOf(v);
            if (k >= 0) { d.splice(k, 1); GenFields.set(deleted, d); } else { var s = GenFields.list(selected); s.push(v); GenFields.set(selected, s); }
        });
    },
    remove: function (from, to, selected, deleted) {
        GenFields.move(from, to, function (v) {
            var s = GenFields.list(selected), k = s.indexOf(v);
            if (k >= 0) { s.splice(k, 1); GenFields.set(selected, s); } else { var d = GenFields.list(deleted); d.push(v); GenFields.set(deleted, d); }
        });
    }
};

// 對話框頁面存檔後關閉(gen02detail):呼叫開啟它的頁面的GenDialogReturn
function iModalDialog() { this.args = {}; }
iModalDialog.prototype.setArgument = function (name, value) { this.args[name] = value; };
iModalDialog.prototype.close = function () {
    var w = window.top;
    if (w.opener && typeof (w.opener.GenDialogReturn) === 'function') w.opener.GenDialogReturn(this.args);
    w.close();
};
