-- 002 Asset: the tables and the function the fixed-asset pages read and write. Dates are text
-- 'yyyy/MM/dd', months 'yyyy/MM', as the pages compare them as strings. apcodeb, dept (001) and
-- apuser, comp, apsetidh, apseries (011) come from the lower parts.

-- Suppliers of a company (ass0102f vendor of an asset; read by the later modules too).
create table if not exists vend (
    compid    varchar(50) not null,
    vendid    varchar(20) not null,
    shortname varchar(100),
    primary key (compid, vendid)
);

-- Asset classes in three levels (ass0108): top, middle and bottom class.
create table if not exists assclassh (
    classhid   varchar(20) not null primary key,
    classhname varchar(100)
);
create table if not exists assclassm (
    classhid   varchar(20) not null,
    classmid   varchar(20) not null,
    classmname varchar(100),
    primary key (classhid, classmid)
);
create table if not exists assclassb (
    classhid   varchar(20) not null,
    classmid   varchar(20) not null,
    classbid   varchar(20) not null,
    classbname varchar(100),
    primary key (classhid, classmid, classbid)
);

-- Fixed assets of a company (ass0102) with their depreciation figures (ass0203).
create table if not exists assmeans (
    compid       varchar(50) not null,
    meansid      varchar(20) not null,
    meansname    varchar(100),
    classhid     varchar(20),
    classmid     varchar(20),
    classbid     varchar(20),
    spec         varchar(100),
    codeuni      varchar(20),
    qty          numeric(18,2) default 0,
    purchasedate varchar(10),
    vendid       varchar(20),
    codeasv      varchar(20),
    deptid       varchar(20),
    codeasw      varchar(20),
    codeasc      varchar(20),
    userid       varchar(50),
    memo         varchar(200),
    iahid        varchar(20),
    carid        varchar(20),
    purchaseamt  numeric(18,2) default 0,
    usefixed     numeric(18,2) default 0,
    overmeasure  numeric(18,2) default 0,
    perioddis    numeric(18,2) default 0,
    cumulatedis  numeric(18,2) default 0,
    netvalue     numeric(18,2) default 0,
    improveval   numeric(18,2) default 0,
    begdismonth  varchar(7),
    enddismonth  varchar(7),
    extendmonth  numeric(18,0) default 0,
    begextend    varchar(7),
    endextend    varchar(7),
    periodext    numeric(18,0) default 0,
    courseidc    varchar(20),
    coursebidc   varchar(20),
    courseidd    varchar(20),
    coursebidd   varchar(20),
    primary key (compid, meansid)
);

-- Custody lines of an asset (ass0102bg).
create table if not exists assmeansb (
    compid  varchar(50) not null,
    meansid varchar(20) not null,
    bodyno  integer not null,
    deptid  varchar(20),
    codeasw varchar(20),
    codeasc varchar(20),
    userid  varchar(50),
    primary key (compid, meansid, bodyno)
);

-- Improvements of an asset (ass0104bg/bf).
create table if not exists assmeansimp (
    compid       varchar(50) not null,
    meansid      varchar(20) not null,
    bodyno       serial,
    codeasi      varchar(20),
    purchasedate varchar(10),
    purchaseamt  numeric(18,2) default 0,
    usefixed     numeric(18,2) default 0,
    useperiod    numeric(18,2) default 0,
    overmeasure  numeric(18,2) default 0,
    begdismonth  varchar(7),
    enddismonth  varchar(7),
    perioddis    numeric(18,2) default 0,
    cumulatedis  numeric(18,2) default 0,
    netvalue     numeric(18,2) default 0,
    memo         varchar(200),
    mntfixhid    varchar(20),
    primary key (compid, meansid, bodyno)
);

-- Value records of an asset (ass0201), numbered "AR".
create table if not exists asstrade (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    ddate     varchar(10),
    codeasr   varchar(20),
    meansid   varchar(20),
    deptid    varchar(20),
    amount    numeric(18,2) default 0,
    codetx    varchar(20),
    taxrate   numeric(18,2) default 0,
    taxvalue  numeric(18,2) default 0,
    memo      varchar(200),
    isimprove varchar(1) default '0',
    courseidc varchar(20),
    courseidd varchar(20),
    credit    numeric(18,2) default 0,
    scredit   numeric(18,2) default 0,
    ncredit   numeric(18,2) default 0,
    primary key (compid, hid)
);

-- Hand-overs of an asset from one department / place to another (ass0204), numbered "AT".
create table if not exists assmeanstrn (
    compid   varchar(50) not null,
    hid      varchar(20) not null,
    ddate    varchar(10),
    empid    varchar(50),
    meansid  varchar(20),
    odeptid  varchar(20),
    ddeptid  varchar(20),
    ocodeasw varchar(20),
    dcodeasw varchar(20),
    memo     varchar(200),
    bodyno   integer,
    primary key (compid, hid)
);

-- Monthly depreciation (ass0203) of the company's assets up to the month p_yymm ('yyyy/MM'): each
-- asset in use (usefixed years, from begdismonth) gets its monthly share of cost and improvements
-- as perioddis, the months run so far times that share (at most the whole) as cumulatedis, and the
-- rest as netvalue. Running a month again gives the same figures. Returns the assets it depreciated.
create or replace function sp_ass0203(p_compid varchar, p_yymm varchar)
returns table (meansid varchar, meansname varchar, begdismonth varchar, purchaseamt numeric,
               perioddis numeric, cumulatedis numeric, netvalue numeric)
language plpgsql as $$
begin
    update assmeans m
       set perioddis   = round((coalesce(m.purchaseamt, 0) + coalesce(m.improveval, 0)) / (m.usefixed * 12), 2),
           cumulatedis = least(coalesce(m.purchaseamt, 0) + coalesce(m.improveval, 0),
                               round((coalesce(m.purchaseamt, 0) + coalesce(m.improveval, 0)) / (m.usefixed * 12), 2)
                               * ((substring(p_yymm, 1, 4)::int - substring(m.begdismonth, 1, 4)::int) * 12
                                  + substring(p_yymm, 6, 2)::int - substring(m.begdismonth, 6, 2)::int + 1)),
           enddismonth = p_yymm
     where m.compid = p_compid and m.usefixed > 0
       and coalesce(m.begdismonth, '') <> '' and m.begdismonth <= p_yymm;
    update assmeans m
       set netvalue = coalesce(m.purchaseamt, 0) + coalesce(m.improveval, 0) - m.cumulatedis
     where m.compid = p_compid and m.enddismonth = p_yymm;
    return query
        select m.meansid, m.meansname, m.begdismonth, m.purchaseamt, m.perioddis, m.cumulatedis, m.netvalue
          from assmeans m
         where m.compid = p_compid and m.enddismonth = p_yymm
         order by m.meansid;
end $$;
