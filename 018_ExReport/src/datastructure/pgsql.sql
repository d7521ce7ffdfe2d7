-- 018_ExReport: Excel form export (ExportForm.aspx). The template of a gid (apexcelseth.excelsrc, a file in
-- imagePreview/APEXCELSET/) and the cell of each field (apexcelsetb: column A..AZ, row), as 019
-- ReportExcute.aspx maintains them.
create table if not exists apexcelseth (
    pgid     varchar(50) not null primary key,
    name     varchar(100),
    excelsrc varchar(200),
    pid      varchar(50)
);

create table if not exists apexcelsetb (
    pgid      varchar(50) not null,
    fid       varchar(50) not null,
    fname     varchar(100),
    excelcolx varchar(2) default '',
    excelcoly varchar(10) default '',
    ftype     varchar(20) default 'string',
    presion   varchar(10),
    separator varchar(1),
    nulvalue  varchar(50),
    primary key (pgid, fid)
);
