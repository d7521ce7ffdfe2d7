// /gen/ 設計器:欄位設定頁的「...」按鈕(iShowDialog)所開的對話框與其開啟者共用的用戶端函式
var GenDialog = {
    // 開啟本視窗的頁面;setALLHandle 以框架載入 setLanguage/setJavaScript 時為上層視窗的開啟者
    opener: function () {
        if (window.opener) return window.opener;
        return (parent !== window && parent.opener) ? parent.opener : null;
    },
    // 網址參數(iShowDialog 帶來的 ctlid 是開啟它的按鈕)
    query: function (name) {
        var m = new RegExp('[?&]' + name + '=([^&]*)').exec(window.location.search);
        return m ? decodeURIComponent(m[1].replace(/\+/g, ' ')) : '';
    },
    // 開啟者中接收回傳值的第 i 個欄位(iShowDialog 的 ReturnValue 參數)
    target: function (i) {
        var o = this.opener(), ids;
        if (!o || !o.BelnerenScript) return null;
        ids = o.BelnerenScript.WebControls['dialog_' + this.query('ctlid')] || [];
        return ids.length > i ? o.document.getElementById(ids[i]) : null;
    },
    // 把值依序交回開啟者的欄位,關閉視窗
    back: function () {
        var o = this.opener(), values = Array.prototype.slice.call(arguments);
        if (o && o.BelnerenScript && values.length) o.BelnerenScript.WebControls.DialogReturn(this.query('ctlid'), values);
        (window.opener ? window : top).close();
    },
    // 開啟對話框(欄位頁上沒有 iShowDialog 的連結,如下一層連結)
    open: function (url, width, height) {
        return window.open(url, '_blank', 'width=' + (width || 700) + ',height=' + (height || 500) + ',resizable=yes,scrollbars=yes');
    },
    // 網址的參數部分(下一層連結 "../sta/x.aspx?gid=a&p=b@Q" 的 "gid=a&p=b@Q")
    params: function (link) {
        var i = (link || '').indexOf('?');
        return i < 0 ? '' : link.substring(i + 1);
    }
};

// 各對話框的程式碼所登記的回傳函式
function CloseAndReturnValue(v) { GenDialog.back(v); }
function closeDialog(v) { GenDialog.back(v); }
function ReturnV(v) { GenDialog.back(v); }

// setLanguage、ReportExcute:new iModalDialog() 後 returnValue(值)、close();空值不改開啟者的欄位
function iModalDialog() { this.value = ''; }
iModalDialog.prototype.returnValue = function (v) { this.value = v; };
iModalDialog.prototype.close = function () {
    if (this.value !== '') GenDialog.back(this.value); else GenDialog.back();
};

// 欄位頁的下一層連結:SetNextLevelLink(其他報表)/SetNextLevelLinkSta(統計),帶上目前連結的參數
function OpenNextLevelLink(page, linkId, gidId) {
    var link = document.getElementById(linkId).value, q = GenDialog.params(link);
    if (page === 'SetNextLevelLink.aspx') q = 'sourcedataschema=' + encodeURIComponent(document.getElementById(gidId).value) + (q ? '&' + q : '');
    GenDialog.open(page + '?' + q + (q ? '&' : '') + 'ctlid=' + linkId, 700, 500);
}
