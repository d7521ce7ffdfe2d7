-- 011 BelnerenWebBusiness: tables and functions read or written by the login, menu and rights code
-- (LoginUser, Business, i*Access, EisShare) and by 017 iUserInfo. Dates are text where the code
-- writes and compares them as strings ('yyyy-MM-dd HH:mm:ss').

-- Online users: one row per login session (LoginUser.AddUserOnline, iUserInfo timer, Logout).
create table if not exists apuserstatus (
    applicationid varchar(50) not null default '',
    userid        varchar(50) not null,
    sessionid     varchar(50) not null primary key,
    dbtype        varchar(20),
    connectstring varchar(500),
    loginip       varchar(50),
    logindate     varchar(19),
    activedate    varchar(19),
    groupid       varchar(50),
    compid        varchar(50),
    languagetype  varchar(20)
);

-- Stores (the apid/StoreID of the login): connect string of the store's database, the online
-- limit (LogVerifyMaxOnline: null = 5, < 0 = no limit) and the customised-metadata flag; the
-- remaining columns are read by the EIS portal (007).
create table if not exists stores (
    storeid       varchar(50) not null primary key,
    storename     varchar(100),
    connectstring varchar(500),
    maxonline     integer,
    allowcustom   varchar(1),
    erpadr        varchar(1),
    tourl         varchar(200),
    firstlogin    varchar(1),
    isallow       varchar(1),
    allowsms      varchar(1)
);

-- Users (appSettings UserTable/UserID/UserPwd, SystemSettings usertablename/useridfield/
-- usernamefield/userpwdfield). userpwd holds EnOrDecCode.StringEnCode(password); loginuser null
-- or '0' refuses the login.
create table if not exists apuser (
    userid       varchar(50) not null primary key,
    uname        varchar(100),
    userpwd      varchar(100),
    loginuser    varchar(1) default '1',
    compid       varchar(50),
    groupid      varchar(50),
    languagetype varchar(20),
    menustyle    varchar(1),
    mail         varchar(100),
    mobile       varchar(50),
    sexty        varchar(1),
    mailuser     varchar(100),
    mailpwd      varchar(100),
    mailsmtp     varchar(100),
    mailport     varchar(10)
);

-- Companies (SystemSettings comptablename/compcompfield/compshortname); licensekey is compared
-- with the key the login sends unless it is the EIPFREE key; the other columns are read by the
-- business modules.
create table if not exists comp (
    compid     varchar(50) not null primary key,
    shortname  varchar(100),
    longname   varchar(200),
    licensekey varchar(100),
    taxrad     numeric(10,4) default 0,
    closeddate varchar(10) default '',
    codeinv    varchar(1)
);

-- Rights of a user and of a role on a program (checking='1' opens the program; the other flags
-- give the toolbar buttons).
create table if not exists apuserright (
    userid    varchar(50) not null,
    pgid      varchar(50) not null,
    checking  varchar(1) default '0',
    qrycheck  varchar(1) default '0',
    inscheck  varchar(1) default '0',
    updcheck  varchar(1) default '0',
    delcheck  varchar(1) default '0',
    rptcheck  varchar(1) default '0',
    dinscheck varchar(1) default '0',
    dupdcheck varchar(1) default '0',
    ddelcheck varchar(1) default '0',
    primary key (userid, pgid)
);

create table if not exists aproleright (
    roleid    varchar(50) not null,
    pgid      varchar(50) not null,
    checking  varchar(1) default '0',
    qrycheck  varchar(1) default '0',
    inscheck  varchar(1) default '0',
    updcheck  varchar(1) default '0',
    delcheck  varchar(1) default '0',
    rptcheck  varchar(1) default '0',
    dinscheck varchar(1) default '0',
    dupdcheck varchar(1) default '0',
    ddelcheck varchar(1) default '0',
    primary key (roleid, pgid)
);

create table if not exists aprole (
    roleid   varchar(50) not null primary key,
    rolename varchar(100)
);

-- A role's members; deleting a role (022 POP010102f) deletes its members and its rights.
alter table aproleright add foreign key (roleid) references aprole (roleid) on delete cascade;
create table if not exists apuserrole (
    userid varchar(50) not null,
    roleid varchar(50) not null references aprole (roleid) on delete cascade,
    primary key (userid, roleid)
);

-- Favourites and desktop shortcuts of a user (Business.getShortcutSQL, EIPFREE/EIPPAD desktop).
create table if not exists apfavorates (
    pgid        varchar(50) not null,
    userid      varchar(50) not null,
    isshortcut  varchar(1) default '0',
    isfavorates varchar(1) default '0',
    compid      varchar(50) default '',
    porder      integer default 0,
    primary key (userid, pgid)
);

-- A user's own desktop tabs (the insert leaves tabid to the database) and the programs on them.
create table if not exists aptab (
    tabid    serial primary key,
    tabtitle varchar(100),
    taborder varchar(10),
    userid   varchar(50) not null
);

create table if not exists aptabprogram (
    pgid   varchar(50) not null,
    userid varchar(50) not null,
    tabid  integer not null
);

-- Login log of the portals (EisShare.WriteLoginLog): logtype A SSO login, B login without
-- password, C login, D single login, E logout; islogin '1' login, '0' logout.
create table if not exists aploginlog (
    logid   serial primary key,
    userid  varchar(50),
    logtype varchar(1),
    islogin varchar(1),
    logdate varchar(19),
    loginip varchar(50)
);

-- Document numbering (iAutoID): per program the kind of date part (codegd '1' the hid itself, '2' no
-- prefix, '3'/'4'/'5' yy/yyMM/yyMMdd), the serial's length and the bill id; and the last serial per
-- company, bill and prefix (one counter a series, with the program that opened it). codegd is read
-- as a string and hidsno as a 32-bit integer.
create table if not exists apsetidh (
    prg_name varchar(50) not null primary key,
    codegd   varchar(1) not null default '4',
    hidsno   integer not null default 4,
    hid      varchar(20)
);

create table if not exists apseries (
    compid   varchar(50) not null default '',
    billid   varchar(20) not null default '',
    prefix   varchar(20) not null default '',
    sno      integer not null default 0,
    prg_name varchar(50) not null,
    primary key (compid, billid, prefix, prg_name)
);

-- Row filter of a program's grid by group, company and user (Business.getWhereString). The text
-- returned is appended to the grid's where clause and starts with ' and' when not empty: one
-- condition <table>.<field> = <value> for each field given that the table has, with a value.
create or replace function getwherestring(
    p_tablename varchar, p_pgid varchar,
    p_groupfield varchar, p_groupid varchar,
    p_compfield varchar, p_compid varchar,
    p_userfield varchar, p_userid varchar) returns varchar
language sql stable as $$
    select coalesce(string_agg(' and ' || p_tablename || '.' || c.column_name || ' = ' || quote_literal(f.v), '' order by f.n), '')::varchar
    from (values (1, p_groupfield, p_groupid), (2, p_compfield, p_compid), (3, p_userfield, p_userid)) f(n, k, v)
    join information_schema.columns c on c.table_schema = current_schema()
        and c.table_name = lower(p_tablename) and c.column_name = lower(f.k)
    where coalesce(f.v, '') <> ''
$$;

-- Called before a program opens (EIPFREE/EIPPAD beforepgload): a non-empty text is a message
-- for the user; this plain form has nothing to say.
create or replace function ap_beforepgload(
    p_pgid varchar, p_userid varchar, p_compid varchar, p_lang varchar) returns varchar
language sql stable as $$ select ''::varchar $$;
