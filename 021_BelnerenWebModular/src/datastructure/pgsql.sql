-- 021 /common/ 通用頁面的示範程式 SAMPLE(只有metadata,沒有自己的頁面)所用的資料表
create table if not exists sample (
    code varchar(20) not null primary key,
    name varchar(50) default '',
    qty numeric(10,2) default 0
);

-- 批次佇列(iPgSqlHdb.SendMessage寫入、CheckIsFinished讀取):batchid為max+1,errmessage空白為未完成
create table if not exists batchservice (
    batchid integer not null primary key,
    sqlstr text,
    errmessage text
);

-- 表頭與表身的示範資料表,設計工具做的表頭表身程式(頁面類型07、09、10、11、12、13、17、20)以表頭主鍵hid連到表身
create table if not exists samplehead (
    hid varchar(20) not null primary key,
    name varchar(50) default ''
);
create table if not exists samplebody (
    hid varchar(20) not null,
    bodyno varchar(10) not null,
    item varchar(50) default '',
    primary key (hid, bodyno)
);
