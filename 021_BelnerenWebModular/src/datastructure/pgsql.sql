-- 021 /common/ 通用頁面的示範程式 R1DEMO(只有metadata,沒有自己的頁面)所用的資料表
create table if not exists r1demo (
    code varchar(20) not null primary key,
    name varchar(50) default '',
    qty numeric(10,2) default 0
);
