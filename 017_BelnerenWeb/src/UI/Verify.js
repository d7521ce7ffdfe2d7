// Belneren.Web.Verify.js: the client checks and helpers of the Belneren.Web.UI controls.
// Embedded in Belneren.Web.dll (WebResource) and included once a page by the controls that emit calls to it.
var BelnerenScript = window.BelnerenScript || {};
BelnerenScript.WebControls = BelnerenScript.WebControls || {};

(function (W) {
    var checks = [];            // {el, title, test} tested by OnSubmit
    var hooked = false;

    function msg(key, fallback) {
        return (window.BelnerenMessages && window.BelnerenMessages[key]) || fallback;
    }
    function on(el, name, fn) {
        if (el.addEventListener) el.addEventListener(name, fn, false); else el.attachEvent('on' + name, fn);
    }
    function trim(s) { return (s || '').replace(/^\s+|\s+$/g, ''); }
    function fail(el, text) {
        alert(text);
        try { el.focus(); el.select && el.select(); } catch (e) { }
        return false;
    }
    function hookForm(el) {
        if (hooked || !el || !el.form) return;
        hooked = true;
        var form = el.form;
        on(form, 'submit', function (e) {
            if (!W.OnSubmit()) { if (e.preventDefault) e.preventDefault(); e.returnValue = false; return false; }
        });
        // __doPostBack does not raise the submit event: the toolbar calls OnSubmit() itself before
        // it posts Save, Query or Execute.
    }
    function add(el, title, test) {
        if (!el) return;
        checks.push({ el: el, title: title, test: test });
        hookForm(el);
    }

    // Runs every registered check; the first that fails shows its message and stops the post.
    // A postback raised by one of the checked inputs themselves (AutoPostBack) is let through.
    W.OnSubmit = function (source) {
        for (var i = 0; i < checks.length; i++) {
            var c = checks[i];
            if (source && (c.el == source || c.el.id == source.id)) continue;
            var text = c.test(c.el);
            if (text) return fail(c.el, text);
        }
        return true;
    };

    // mandatory: the value may not be empty
    W.AddSubmit = function (el, title) {
        if (el && el.type != 'hidden' && el.type != 'checkbox') el.setAttribute('allownull', 'false');
        add(el, title, function (e) {
            return trim(e.value) == '' ? (e.title || title) + msg('notallowempty', ' 不能为空!') : '';
        });
    };

    // numeric with precision: itemType 1 numeric, 3 money, 4 int, 5 integer money (cents)
    W.IsNumber = function (text, precision) {
        text = trim(text).replace(/,/g, '');
        if (text == '') return true;
        var re = precision > 0 ? new RegExp('^-?\\d*(\\.\\d{0,' + precision + '})?$') : /^-?\d+$/;
        return re.test(text) && text != '-' && text != '.';
    };
    W.FormatNumber = function (text, precision, hasSeparator) {
        text = trim(text).replace(/,/g, '');
        if (text == '' || isNaN(parseFloat(text))) return text;
        var s = parseFloat(text).toFixed(precision > 0 ? precision : 0);
        if (!hasSeparator) return s;
        var p = s.split('.');
        p[0] = p[0].replace(/\B(?=(\d{3})+(?!\d))/g, ',');
        return p.join('.');
    };
    W.Numeric = function (el, itemType, precision, hasSeparator, title) {
        if (!el) return;
        el.style.textAlign = 'right';
        on(el, 'keypress', function (e) {
            e = e || window.event;
            var k = e.which || e.keyCode;
            if (k < 32) return true;
            var ch = String.fromCharCode(k);
            if (/[0-9\-]/.test(ch) || (ch == '.' && precision > 0) || (ch == ',' && hasSeparator)) return true;
            if (e.preventDefault) e.preventDefault(); e.returnValue = false; return false;
        });
        on(el, 'blur', function () {
            if (W.IsNumber(el.value, precision)) el.value = W.FormatNumber(el.value, precision, hasSeparator);
        });
        add(el, title, function (e) {
            return W.IsNumber(e.value, precision) ? '' : (e.title || title) + msg('notnumeric', ' 必须是数字') +
                (precision > 0 ? msg('precision', ', 小数位数不能超过 ') + precision : '');
        });
    };

    // date yyyy/MM/dd, month yyyy/MM; yyyy-MM-dd and yyyyMMdd are written in that form
    W.ToDate = function (text, isMonth) {
        text = trim(text);
        if (text == '') return '';
        var m = isMonth ? /^(\d{4})[\/\-\.]?(\d{1,2})$/.exec(text) : /^(\d{4})[\/\-\.]?(\d{1,2})[\/\-\.]?(\d{1,2})$/.exec(text);
        if (!m) return null;
        var y = +m[1], mo = +m[2], d = isMonth ? 1 : +m[3];
        var dt = new Date(y, mo - 1, d);
        if (dt.getFullYear() != y || dt.getMonth() != mo - 1 || dt.getDate() != d) return null;
        var two = function (n) { return (n < 10 ? '0' : '') + n; };
        return y + '/' + two(mo) + (isMonth ? '' : '/' + two(d));
    };
    W.DateCheck = function (el, isMonth, title) {
        if (!el) return;
        on(el, 'blur', function () {
            var v = W.ToDate(el.value, isMonth);
            if (v != null) el.value = v;
        });
        add(el, title, function (e) {
            return W.ToDate(e.value, isMonth) == null ? (e.title || title) + (isMonth ? msg('notmonth', ' 月份格式应为 yyyy/MM') : msg('notdate', ' 日期格式应为 yyyy/MM/dd')) : '';
        });
    };

    // key filter of ExcludeType: 1 letters and digits, 2 Chinese, 3 Chinese punctuation, 4/5 the characters
    // of chars, 6 all but digits, 7 all but letters and digits
    W.Excluded = function (ch, type, chars) {
        switch (type) {
            case 0: return !/[A-Za-z\u4e00-\u9fa5]/.test(ch);
            case 1: return /[A-Za-z0-9]/.test(ch);
            case 2: return /[\u4e00-\u9fa5]/.test(ch);
            case 3: return /[\u3000-\u303f\uff00-\uffef\u2018\u2019\u201c\u201d]/.test(ch);
            case 4: case 5: return (chars || '').indexOf(ch) >= 0;
            case 6: return !/[0-9]/.test(ch);
            case 7: return !/[A-Za-z0-9]/.test(ch);
        }
        return false;
    };
    W.ExcludeChars = function (el, type, chars) {
        if (!el) return;
        on(el, 'keypress', function (e) {
            e = e || window.event;
            var k = e.which || e.keyCode;
            if (k < 32 || !W.Excluded(String.fromCharCode(k), type, chars)) return true;
            if (e.preventDefault) e.preventDefault(); e.returnValue = false; return false;
        });
        on(el, 'blur', function () {
            var s = '', v = el.value;
            for (var i = 0; i < v.length; i++) if (!W.Excluded(v.charAt(i), type, chars)) s += v.charAt(i);
            el.value = s;
        });
    };

    // iCheckBoxList: the ticked values go, comma-joined, into the input before the list
    W.CheckBoxList = function (id) {
        var div = document.getElementById(id + '_CheckBoxList');
        if (!div) return;
        var p = div.previousSibling;
        while (p && p.nodeType != 1) p = p.previousSibling;
        var box = p && (p.tagName == 'INPUT' ? p : p.getElementsByTagName('input')[0]);
        var inputs = div.getElementsByTagName('input');
        var sync = function () {
            var v = [], t = [];
            for (var i = 0; i < inputs.length; i++) {
                var c = inputs[i];
                if (c.type != 'checkbox' || !c.checked) continue;
                var holder = c.getAttribute('iValue') != null ? c : c.parentNode;
                v.push(holder.getAttribute('iValue'));
                t.push(holder.getAttribute('iText'));
            }
            if (box) { box.value = v.join(','); box.setAttribute('iText', t.join(',')); }
        };
        for (var i = 0; i < inputs.length; i++) on(inputs[i], 'click', sync);
    };
    W.OpenDropDown = function (id) {
        var div = document.getElementById(id + '_CheckBoxList');
        if (div) div.style.display = div.style.display == 'none' ? 'block' : 'none';
    };

    // iSelectDate: a small month calendar under the box
    W.SelectDate = function (id) {
        var box = document.getElementById(id);
        if (!box || box.readOnly) return;
        var cal = document.getElementById(id + '_Calendar');
        if (cal) { cal.parentNode.removeChild(cal); return; }
        var cur = W.ToDate(box.value, false);
        var d = cur ? new Date(cur.replace(/\//g, '-').replace(/-(\d)(?!\d)/g, '-0$1') + 'T00:00:00') : new Date();
        if (isNaN(d.getTime())) d = new Date();
        cal = document.createElement('div');
        cal.id = id + '_Calendar';
        cal.style.cssText = 'position:absolute;background:#fff;border:1px solid #888;padding:2px;z-index:1000;font-size:12px';
        box.parentNode.insertBefore(cal, box.nextSibling);
        var draw = function (y, m) {
            var first = new Date(y, m, 1), days = new Date(y, m + 1, 0).getDate();
            var h = '<table cellspacing=0 cellpadding=2><tr><td style="cursor:pointer" data-nav="-1">&lt;</td><td colspan=5 align=center>' +
                y + '/' + (m + 1) + '</td><td style="cursor:pointer" data-nav="1">&gt;</td></tr><tr>';
            for (var i = 0; i < first.getDay(); i++) h += '<td></td>';
            for (var day = 1; day <= days; day++) {
                h += '<td style="cursor:pointer" data-day="' + day + '">' + day + '</td>';
                if ((first.getDay() + day) % 7 == 0) h += '</tr><tr>';
            }
            cal.innerHTML = h + '</tr></table>';
            cal.onclick = function (e) {
                e = e || window.event;
                var t = e.target || e.srcElement;
                if (t.getAttribute('data-nav')) { var n = new Date(y, m + (+t.getAttribute('data-nav')), 1); draw(n.getFullYear(), n.getMonth()); return; }
                if (t.getAttribute('data-day')) {
                    box.value = W.ToDate(y + '/' + (m + 1) + '/' + t.getAttribute('data-day'), false);
                    cal.parentNode.removeChild(cal);
                    if (box.onchange) box.onchange();
                }
            };
        };
        draw(d.getFullYear(), d.getMonth());
    };

    // The dialog of iSelectForm / iHtmlImportButton / iShowDialog calls back
    // window.opener.BelnerenScript.WebControls.SetSelected(id, value, text).
    W.SetSelected = function (id, value, text) {
        var v = document.getElementById(id), t = document.getElementById(id + '_Text');
        if (v) v.value = value;
        if (t && text != null) t.value = text;
        if (v && v.onchange) v.onchange();
        var autopost = W['autopost_' + id];
        if (autopost && typeof window.__doPostBack == 'function') window.__doPostBack(v ? v.name : id, '');
    };
    W.OpenDialog = function (url, width, height) {
        return window.open(url, '_blank', 'width=' + width + ',height=' + height + ',resizable=yes,scrollbars=yes');
    };
    W.SelectForm = function (id, url, width, height, autoPostBack) {
        W['autopost_' + id] = autoPostBack;
        W.OpenDialog(url + (url.indexOf('?') < 0 ? '?' : '&') + 'ctlid=' + encodeURIComponent(id), width, height);
    };

    // iDropDownInput: the records of gid/fid matching what was typed, one "value<TAB>text" a line
    W.DropDownInput = function (id, url, parameters, autoPostBack) {
        var v = document.getElementById(id), t = document.getElementById(id + '_Text');
        var list = document.getElementById(id + '_List');
        if (!list) return;
        W['autopost_' + id] = autoPostBack;
        var typed = (t && t.type != 'hidden') ? t.value : (v ? v.value : '');
        var xhr = window.XMLHttpRequest ? new XMLHttpRequest() : new ActiveXObject('Microsoft.XMLHTTP');
        xhr.open('GET', url + '&q=' + encodeURIComponent(typed) + (parameters || ''), true);
        xhr.onreadystatechange = function () {
            if (xhr.readyState != 4 || xhr.status != 200) return;
            var lines = xhr.responseText.split(/\r?\n/), h = '';
            for (var i = 0; i < lines.length; i++) {
                if (lines[i] == '') continue;
                var p = lines[i].split('\t');
                h += '<div style="cursor:pointer" data-value="' + p[0].replace(/"/g, '&quot;') + '">' + (p[1] || p[0]) + '</div>';
            }
            list.innerHTML = h;
            list.style.cssText = 'position:absolute;background:#fff;border:1px solid #888;z-index:1000;max-height:200px;overflow:auto';
            list.onclick = function (e) {
                e = e || window.event;
                var d = e.target || e.srcElement;
                if (d.getAttribute('data-value') == null) return;
                list.style.display = 'none';
                W.SetSelected(id, d.getAttribute('data-value'), d.innerText || d.textContent);
            };
        };
        xhr.send(null);
    };
    W.HookDropDownInput = function (id) {
        var t = document.getElementById(id + '_Text'), list = document.getElementById(id + '_List');
        if (t && list) on(t, 'keyup', function () { eval(list.getAttribute('onsearch')); });
    };

    // iShowDialog: parameters {type:0 const / 1 control value / 2 return value / 3 dialog argument, name, value}
    W.ShowDialog = function (button, url, mode, width, height, parameters) {
        var q = [], targets = [];
        for (var i = 0; i < parameters.length; i++) {
            var p = parameters[i];
            if (p.type == 0 || p.type == 3) q.push(encodeURIComponent(p.name) + '=' + encodeURIComponent(p.value));
            else if (p.type == 1) { var c = document.getElementById(p.value); q.push(encodeURIComponent(p.name) + '=' + encodeURIComponent(c ? c.value : '')); }
            else if (p.type == 2) targets.push(p.value);
        }
        W['dialog_' + button.id] = targets;
        var full = url + (url.indexOf('?') < 0 ? '?' : '&') + q.join('&') + '&ctlid=' + encodeURIComponent(button.id);
        if (mode == 1) window.open(full, '_blank'); else W.OpenDialog(full, width, height);
    };
    W.DialogReturn = function (buttonId, values) {
        var targets = W['dialog_' + buttonId] || [];
        for (var i = 0; i < targets.length && i < values.length; i++) {
            var c = document.getElementById(targets[i]);
            if (c) c.value = values[i];
        }
    };

    // iHtmlEditor: an editable frame over the text area; the HTML goes back before each post
    W.HtmlEditor = function (area, basePath, readOnly) {
        if (!area || readOnly || !document.designMode) return;
        var frame = document.createElement('iframe');
        frame.style.cssText = 'width:100%;height:' + (area.offsetHeight || 200) + 'px;border:1px solid #aaa';
        area.style.display = 'none';
        area.parentNode.insertBefore(frame, area);
        var doc = frame.contentWindow.document;
        doc.open(); doc.write('<html><head><link rel="stylesheet" href="' + basePath + 'editor.css"></head><body>' + area.value + '</body></html>'); doc.close();
        doc.designMode = 'on';
        add(area, '', function () { area.value = doc.body.innerHTML; return ''; });
    };
})(BelnerenScript.WebControls);

// iHtmlImportButton: the import dialog of gid/fid; parameters "fid=fid2," name the values handed on
function BelnerenScript_WebControls_ImportButton_ShowModelDailogs(id, fid, gid, width, height, parameters) {
    var button = document.getElementById(id);
    if (!button) return;
    button.onclick = function () {
        if (button.disabled) return;
        var q = '';
        var pairs = (parameters || '').split(',');
        for (var i = 0; i < pairs.length; i++) {
            if (pairs[i] == '') continue;
            var kv = pairs[i].split('='), c = document.getElementById(kv[1]);
            q += '&' + encodeURIComponent(kv[0]) + '=' + encodeURIComponent(c ? c.value : kv[1]);
        }
        BelnerenScript.WebControls.OpenDialog('../common/QueryHandle.aspx?type=import&gid=' + encodeURIComponent(gid) +
            '&fid=' + encodeURIComponent(fid) + q + '&ctlid=' + encodeURIComponent(id), width, height);
    };
}
