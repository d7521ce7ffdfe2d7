-- 001 ACT: the tables, views and functions the accounting pages read and write (and the code lists
-- and departments that the later modules read too). Dates are text 'yyyy/MM/dd', months 'yyyy/MM',
-- as the pages compare them as strings.

-- Code lists (otherid: the list, code: the value, othername: its text).
create table if not exists apcodeb (
    otherid   varchar(20) not null,
    code      varchar(20) not null,
    othername varchar(100),
    primary key (otherid, code)
);

-- Departments of a company.
create table if not exists dept (
    compid varchar(50) not null,
    deptid varchar(20) not null,
    name   varchar(100),
    primary key (compid, deptid)
);

-- Account groups (ACT010101): cdit is the debit/credit side (apcodeb 'cdit').
create table if not exists actgroup (
    groupid varchar(20) not null primary key,
    name    varchar(100),
    cdit    varchar(20)
);

-- Accounting parameters of a company (ACT010102).
create table if not exists actpa (
    compid     varchar(50) not null primary key,
    codeacp    varchar(20),
    codeact    varchar(20),
    codeaci    varchar(20),
    deptid     varchar(20),
    actno31    varchar(1) default '0',
    codeacz    varchar(20),
    actno01    varchar(20), actno02 varchar(20), actno03 varchar(20), actno04 varchar(20),
    actno06    varchar(20), actno07 varchar(20), actno08 varchar(20), actno15 varchar(20),
    actno16    varchar(20), actno21 varchar(20), actno25 varchar(20), actno26 varchar(20),
    actno27    varchar(20), actno29 varchar(20), actno30 varchar(20),
    closeddate varchar(10) default ''
);

-- Template accounts of a group (ACT010105).
create table if not exists actcoudefh (
    courseid varchar(20) not null primary key,
    name     varchar(100),
    groupid  varchar(20)
);

-- Chart of accounts of a company and the sub-accounts of an account (ACT010106).
create table if not exists actcourseh (
    compid     varchar(50) not null,
    courseid   varchar(20) not null,
    name       varchar(100),
    groupid    varchar(20),
    shortname  varchar(50),
    engname    varchar(100),
    vscourseid varchar(20),
    primary key (compid, courseid)
);

create table if not exists actcourseb (
    compid    varchar(50) not null,
    courseid  varchar(20) not null,
    coursebid varchar(20) not null,
    name      varchar(100),
    primary key (compid, courseid, coursebid)
);

-- Journal vouchers (ACT0202): the head and its lines. isprotr '1' a transfer voucher (ACT010214).
create table if not exists actprocessh (
    compid  varchar(50) not null,
    hid     varchar(20) not null,
    ddate   varchar(10),
    codeacc varchar(20),
    empid   varchar(50),
    crval   numeric(18,2) default 0,
    deval   numeric(18,2) default 0,
    isprotr varchar(1) default '0',
    updid   varchar(50),
    updtime varchar(19),
    primary key (compid, hid)
);

create table if not exists actprocessb (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    bodyno    integer not null,
    porder    integer,
    courseid  varchar(20),
    coursebid varchar(20),
    deptid    varchar(20),
    ddate     varchar(10),
    promemo   varchar(200),
    crval     numeric(18,2) default 0,
    deval     numeric(18,2) default 0,
    yymm      varchar(7),
    custid    varchar(50),
    primary key (compid, hid, bodyno)
);

-- Balances of an account by month and department (act010220), posted by sp_act010205.
create table if not exists actmainb (
    compid   varchar(50) not null,
    courseid varchar(20) not null,
    yymm     varchar(7) not null,
    deptid   varchar(20) not null default '',
    crval    numeric(18,2) default 0,
    deval    numeric(18,2) default 0,
    primary key (compid, courseid, yymm, deptid)
);

-- ACT010108: copies the accounting setup (parameters, chart of accounts, sub-accounts) of one
-- company to another; what the other company has already stays.
create or replace function sp_act010108(p_fromcompid varchar, p_tocompid varchar) returns integer
language plpgsql as $$
begin
    insert into actpa (compid, codeacp, codeact, codeaci, deptid, actno31, codeacz, actno01, actno02, actno03,
                       actno04, actno06, actno07, actno08, actno15, actno16, actno21, actno25, actno26, actno27,
                       actno29, actno30, closeddate)
    select p_tocompid, codeacp, codeact, codeaci, deptid, actno31, codeacz, actno01, actno02, actno03,
           actno04, actno06, actno07, actno08, actno15, actno16, actno21, actno25, actno26, actno27,
           actno29, actno30, closeddate
      from actpa where compid = p_fromcompid
    on conflict do nothing;
    insert into actcourseh (compid, courseid, name, groupid, shortname, engname, vscourseid)
    select p_tocompid, courseid, name, groupid, shortname, engname, vscourseid
      from actcourseh where compid = p_fromcompid
    on conflict do nothing;
    insert into actcourseb (compid, courseid, coursebid, name)
    select p_tocompid, courseid, coursebid, name
      from actcourseb where compid = p_fromcompid
    on conflict do nothing;
    return 0;
end $$;

-- ACT010205: posts the voucher lines of a company up to a date (and up to a voucher number) into
-- the balances by account, month and department; the months it covers are posted again.
create or replace function sp_act010205(p_compid varchar, p_ddate varchar, p_endhid varchar) returns integer
language plpgsql as $$
begin
    delete from actmainb where compid = p_compid and yymm <= substr(p_ddate, 1, 7);
    insert into actmainb (compid, courseid, yymm, deptid, crval, deval)
    select b.compid, b.courseid, substr(h.ddate, 1, 7), coalesce(b.deptid, ''), sum(coalesce(b.crval, 0)), sum(coalesce(b.deval, 0))
      from actprocessb b join actprocessh h on h.compid = b.compid and h.hid = b.hid
     where b.compid = p_compid and h.ddate <= p_ddate and h.hid <= p_endhid and coalesce(b.courseid, '') <> ''
     group by b.compid, b.courseid, substr(h.ddate, 1, 7), coalesce(b.deptid, '');
    return 0;
end $$;
