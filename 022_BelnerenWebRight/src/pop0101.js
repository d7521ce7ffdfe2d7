// 使用者與角色單筆(pop010101f、POP010102f)的兩個清單:所選的項目移到另一邊;
// 送出前把右邊清單的值以逗號串入隱藏的 TextValue(頁面存檔時讀它),兩邊都不留選取
function moveList(from, to) {
    var f = document.getElementById(from), t = document.getElementById(to);
    for (var i = f.options.length - 1; i >= 0; i--) {
        if (f.options[i].selected) { f.options[i].selected = false; t.appendChild(f.options[i]); }
    }
}
function keepList(list, box) {
    var l = document.getElementById(list), v = [];
    for (var i = 0; i < l.options.length; i++) v.push(l.options[i].value);
    document.getElementById(box).value = v.join(',');
    var s = document.getElementsByTagName('select');
    for (var j = 0; j < s.length; j++) s[j].selectedIndex = -1;
}
