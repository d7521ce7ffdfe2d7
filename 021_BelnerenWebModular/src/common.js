// /common/ 通用頁面與舊工具列(btn*.ascx)所呼叫的用戶端函式
var BelnerenCommon = {
    // 按下工具列按鈕:記下按鈕代碼(buttonclick)後送出;submit為真時由程式按下(隱藏的確認鈕)
    press: function (btn, code, submit) {
        var box = btn.parentNode.querySelector('.buttonclick') || btn.form.querySelector('.buttonclick');
        if (box) box.value = code;
        if (submit) btn.click();
        return true;
    },
    // 網址參數
    query: function (name) {
        var m = new RegExp('[?&]' + name + '=([^&]*)').exec(window.location.search);
        return m ? m[1] : '';
    }
};

// 選單開程式:容器頁(pghandle*.aspx)?pgid=,在入口的工作區(有loadpg時交給入口)
function loadpg(url, pgid, title) {
    if (top !== window && typeof (top.loadpg) === 'function' && top.loadpg !== loadpg) { top.loadpg(url.indexOf('../') === 0 ? url : '../common/' + url, pgid, title); return; }
    window.location.href = url + (url.indexOf('?') > -1 ? '&' : '?') + 'pgid=' + encodeURIComponent(pgid);
}

// 容器中切換顯示的框架(headgrid/headform/bodygrid/bodyform)
function showtable(name) {
    var doc = (parent && parent !== window) ? parent.document : document;
    var f = doc.getElementById(name) || doc.getElementById(name + 'Div');
    if (f) { f.style.display = 'block'; if (f.scrollIntoView) f.scrollIntoView(); }
}

// 欄位訊息:頁面先設 oname(欄位ID)與 errmsg
function showMessage() {
    if (typeof (errmsg) !== 'undefined' && errmsg) alert(errmsg);
    if (typeof (oname) !== 'undefined') { var o = document.getElementById(oname); if (o && o.focus) o.focus(); }
}

// 頁面載入後游標停在第一個可輸入的欄位
function FocusOnPageLoad() {
    var inputs = document.querySelectorAll('input[type=text],select,textarea');
    for (var i = 0; i < inputs.length; i++) {
        if (!inputs[i].disabled && !inputs[i].readOnly && inputs[i].offsetParent !== null) { try { inputs[i].focus(); } catch (e) { } return; }
    }
}

// 查詢視窗(QU)選了一筆:把鍵值交回開啟它的頁面
function ReturnValue(v) {
    var target = window.opener || parent;
    if (target && typeof (target.SetReturnValue) === 'function') target.SetReturnValue(v);
    else window.returnValue = v;
    if (window.opener) window.close();
}

// Hdb產生的表單所登記的欄位資料(FormJason)
var BelnerenScript_Control;
var BelnerenScript_PageJason = {
    TableName: '', DataSchema: '',
    Controls: {
        items: {},
        Add: function (id, c) { this.items[id] = c; },
        Item: function (id) { return this.items[id]; }
    }
};

// 事件掛載(Hdb登記的啟動指令碼)
var jsbase = {
    addEvent: function (el, name, fn) {
        if (!el) return;
        name = name.replace(/^on/, '');
        if (el.addEventListener) el.addEventListener(name, fn, false); else el.attachEvent('on' + name, fn);
    }
};

// 查詢區間(日期/月份):起值改了而迄值空白時,迄值帶入起值
function iDateBehavior(titleId, startId, endId) {
    return {
        initial: function () {
            var s = document.getElementById(startId), e = document.getElementById(endId);
            jsbase.addEvent(s, 'onchange', function () { if (e && e.value === '') e.value = s.value; });
        }
    };
}
var iMonthBehavior = iDateBehavior;
