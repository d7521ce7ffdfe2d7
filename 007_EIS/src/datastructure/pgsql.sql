-- 007 EIS: tables of the store portal (default.aspx login rules, MainMenu desktop, desk settings,
-- dynamic password). The stores table (erpadr, tourl, firstlogin, isallow, allowsms) is 011's.

-- IP ranges of the central site (always let in) and of each store (stores.isallow '1': only these
-- ranges may log in; else these ranges may not). IPv4 text, compared by default.aspx checkIP.
create table if not exists storesipcenter (
    begip varchar(15) not null,
    endip varchar(15) not null
);

create table if not exists storesip (
    storeid varchar(50) not null,
    begip   varchar(15) not null,
    endip   varchar(15) not null
);

-- Settings of a store's database: allowdpwd '1' asks for the dynamic password at login;
-- totdbstr is set by the login from appSetting ConnectStringsql.
create table if not exists syssetting (
    allowdpwd varchar(1) default '0',
    totdbstr  varchar(500)
);
insert into syssetting (allowdpwd) select '0' where not exists (select 1 from syssetting);

-- SMS credits bought by a store; fn_gettotcredit(storeid) is what is left (> 0 allows SMS).
create table if not exists storecredit (
    storeid varchar(50) not null,
    credit  numeric(18,2) not null default 0
);

create or replace function fn_gettotcredit(p_storeid varchar) returns numeric as $$
    select coalesce(sum(credit), 0) from storecredit where storeid = p_storeid;
$$ language sql stable;

-- The last ten programs a user opened (MainMenu.RemeberHistory); porder gives their order.
create table if not exists aphistory (
    porder       serial primary key,
    storeid      varchar(50),
    userid       varchar(50),
    pgid         varchar(50),
    pgname       varchar(200),
    pghandle     varchar(200),
    programmpath varchar(500)
);

-- Messages to a user (MainMenu counts those of recempid).
create table if not exists apmessageh (
    bodyno   serial primary key,
    recempid varchar(50),
    sendempid varchar(50),
    title    varchar(200),
    memo     text,
    ddate    varchar(10)
);

-- Desktop of a user (EisSetting.aspx, tmpPerset.aspx, MainMenu): front menu closed, chosen role
-- template (dstype) and the four areas with their program lists, links and graph programs.
create table if not exists desktoph (
    userid         varchar(50) not null primary key,
    closefrontmenu varchar(1) default '0',
    dstype         varchar(50),
    area1 varchar(10), area2 varchar(10), area3 varchar(10), area4 varchar(10),
    url1 varchar(500), url2 varchar(500), url3 varchar(500), url4 varchar(500),
    gra1 varchar(50), gra2 varchar(50), gra3 varchar(50), gra4 varchar(50)
);

create table if not exists desktopb (
    userid  varchar(50) not null,
    code    varchar(10),
    pgid    varchar(50),
    tmptype varchar(10)
);

-- Desktop templates by role (tmpRole.aspx, tmpPerset.aspx).
create table if not exists desktoprole (
    roleid   varchar(50) not null primary key,
    rolename varchar(100)
);

create table if not exists desktoproleh (
    roleid varchar(50) not null primary key,
    area1 varchar(10), area2 varchar(10), area3 varchar(10), area4 varchar(10),
    url1 varchar(500), url2 varchar(500), url3 varchar(500), url4 varchar(500),
    gra1 varchar(50), gra2 varchar(50), gra3 varchar(50), gra4 varchar(50)
);

create table if not exists desktoproleb (
    roleid  varchar(50) not null,
    code    varchar(10),
    pgid    varchar(50),
    tmptype varchar(10)
);

-- Documents waiting in the approval flow (EisShare.HIDSQL for the MainMenu to-do list; read by
-- WorkFlow/CheckHandle1/2.aspx): program, document id, company, the keys of the document and who
-- added it.
create table if not exists apapproveh (
    prg_name varchar(50) not null,
    hid      varchar(50) not null,
    compid   varchar(50) not null,
    key1 varchar(100), key2 varchar(100), key3 varchar(100), key4 varchar(100), key5 varchar(100),
    key6 varchar(100), key7 varchar(100), key8 varchar(100), key9 varchar(100), key10 varchar(100),
    adduser  varchar(50),
    primary key (prg_name, hid, compid)
);

-- GongGao.aspx shows an announcement's title, RiCheng.aspx a calendar entry's memo (005's tables).
alter table apoasmemo add column if not exists title varchar(200);
alter table apsalecalendar add column if not exists memo text;

-- The shared free store "jxwfree" (stores row in seed.sql) keeps its own list of the stores that
-- sign in through the SSO service (default.aspx sends those to the SSO login page). Here its
-- database is this one with the schema jxwfree first on the search path.
create schema if not exists jxwfree;
create table if not exists jxwfree.stores (
    storeid varchar(50) not null primary key,
    isallow varchar(1)
);
