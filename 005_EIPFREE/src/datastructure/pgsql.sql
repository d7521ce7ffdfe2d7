-- 005 EIPFREE: tables of the portal's desktop widgets (MessageMemo.aspx, apCalendar.aspx).

-- Memo text shown by MessageMemo.aspx?id=<bodyno>.
create table if not exists apoasmemo (
    bodyno serial primary key,
    memo   text
);

-- Calendar entries of a user; ddate is text 'yyyy/MM/dd' as the calendar compares it.
create table if not exists apsalecalendar (
    empid  varchar(50) not null,
    title  varchar(200),
    ddate  varchar(10) not null,
    compid varchar(50) default ''
);
