-- 014 INC: the tables and functions the receipt/payment offsetting pages read and write. Dates are
-- text 'yyyy/MM/dd', months 'yyyy/MM', as the pages compare them as strings (coalesce(icddate,'')).

-- Number settings (011) also carry the name and the document kind ('nt') that INC010104 lists.
alter table apsetidh add column if not exists name varchar(100);
alter table apsetidh add column if not exists codent varchar(20);
alter table apsetidh add column if not exists compid varchar(50);

-- Banks of a company (read by the offsetting forms; cust is 003's and vend is 002's).
create table if not exists bank (
    compid varchar(50) not null,
    bankid varchar(20) not null,
    name   varchar(100),
    primary key (compid, bankid)
);
-- Voucher templates (acttemp) named by the payment items.
create table if not exists acttemp (
    compid varchar(50) not null,
    hid    varchar(20) not null,
    memo   varchar(200),
    primary key (compid, hid)
);
-- Approval settings of a number kind (OC/OP): empid2 is the next checker; a form may delete only
-- when its kind has a row here.
create table if not exists setidb (
    compid varchar(50) not null,
    hid    varchar(20) not null,
    empid2 varchar(50),
    primary key (compid, hid)
);
-- Cheques received / paid: chkval the amount, scredit what is already offset.
create table if not exists astrecchk (
    compid   varchar(50) not null,
    recchkid varchar(30) not null,
    custid   varchar(20),
    chkval   numeric(18,2) default 0,
    scredit  numeric(18,2) default 0,
    primary key (compid, recchkid)
);
create table if not exists astpaychk (
    compid   varchar(50) not null,
    paychkid varchar(30) not null,
    vendid   varchar(20),
    chkval   numeric(18,2) default 0,
    scredit  numeric(18,2) default 0,
    primary key (compid, paychkid)
);
-- Export orders (031 SOR0203 writes them): their numbers are left out of a customer's open orders,
-- and credit / scredit / ncredit are what the customer owes on them, has paid and still owes.
create table if not exists porexporth (
    compid   varchar(50) not null,
    hid      varchar(20) not null,
    ddate    varchar(10),
    ordid    varchar(20),
    custid   varchar(20),
    custname varchar(100),
    custdisp varchar(100),
    addrid   varchar(200),
    shipname varchar(100),
    pzname   varchar(100),
    contack  varchar(50),
    cmotel   varchar(50),
    zipcode  varchar(20),
    codetx   varchar(20),
    taxrate  numeric(10,4) default 0,
    amt      numeric(18,2) default 0,
    taxval   numeric(18,2) default 0,
    credit   numeric(18,2) default 0,
    scredit  numeric(18,2) default 0,
    ncredit  numeric(18,2) default 0,
    closed   varchar(1),
    userid   varchar(50),
    memo     varchar(200),
    primary key (compid, hid)
);

-- INC010104: where each document kind keeps its receivable/payable lines (read by sp_inc010201).
create table if not exists incset (
    compid      varchar(50) not null,
    hid         varchar(20) not null,
    name        varchar(100),
    codent      varchar(20),
    tablename   varchar(50),
    hidname     varchar(50),
    bodynoname  varchar(50),
    custidname  varchar(50),
    ddatename   varchar(50),
    proidname   varchar(50),
    unipname    varchar(50),
    qtyname     varchar(50),
    amtname     varchar(50),
    taxvalname  varchar(50),
    creditname  varchar(50),
    closedname  varchar(50),
    salesname   varchar(50),
    screditname varchar(50),
    ncreditname varchar(50),
    ordidname   varchar(50),
    primary key (compid, hid)
);
-- INC010105 / INC010107: receipt ('re') and payment ('pa') item types.
create table if not exists incoreset (
    compid   varchar(50) not null,
    type     varchar(2) not null,
    hid      varchar(20) not null,
    name     varchar(100),
    codeias  varchar(20),
    courseid varchar(20),
    codeity  varchar(20),
    cdit     varchar(20),
    primary key (compid, type, hid)
);
-- INC010106: print layout of a form.
create table if not exists incrpth (
    compid          varchar(50) not null,
    hid             varchar(20) not null,
    pagesize        varchar(20),
    rownum          numeric(10,0),
    prfont          varchar(50),
    bodysize        numeric(10,2),
    headbr          numeric(10,0),
    headbrsize      numeric(10,2),
    predetailbr     numeric(10,0),
    predetailbrsize numeric(10,2),
    tailbr          numeric(10,0),
    tailbrsize      numeric(10,2),
    pagejumpbr      numeric(10,0),
    pagejumpbrsize  numeric(10,2),
    bodypostbr      numeric(10,0),
    bodypostbrsize  numeric(10,2),
    memo1 varchar(200), memo2 varchar(200), memo3 varchar(200), memo4 varchar(200),
    memo5 varchar(200), memo6 varchar(200), memo7 varchar(200),
    primary key (compid, hid)
);
-- INC010201 / INC010202: offsetting headers (receipts from customers, payments to vendors).
create table if not exists incorech (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    ddate     varchar(10),
    yymm      varchar(7),
    ddate1    varchar(10),
    ddate2    varchar(10),
    custid    varchar(20),
    empid     varchar(50),
    ordid     varchar(20),
    periodtot numeric(18,2) default 0,
    seltotal  numeric(18,2) default 0,
    total     numeric(18,2) default 0,
    subtotal  numeric(18,2) default 0,
    nextcheck varchar(50),
    precheck  varchar(50),
    checkcode varchar(20),
    primary key (compid, hid)
);
create table if not exists incpayh (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    ddate     varchar(10),
    yymm      varchar(7),
    ddate1    varchar(10),
    ddate2    varchar(10),
    vendid    varchar(20),
    empid     varchar(50),
    periodtot numeric(18,2) default 0,
    seltotal  numeric(18,2) default 0,
    total     numeric(18,2) default 0,
    subtotal  numeric(18,2) default 0,
    nextcheck varchar(50),
    precheck  varchar(50),
    checkcode varchar(20),
    primary key (compid, hid)
);
-- Offset lines: the source line (ichid, icbodyno of the kind incsethid) and the amount offset.
create table if not exists incorecb (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    bodyno    serial,
    custid    varchar(20),
    ichid     varchar(20),
    icbodyno  integer,
    icddate   varchar(10),
    credit    numeric(18,2) default 0,
    scredit   numeric(18,2) default 0,
    ncredit   numeric(18,2) default 0,
    incsethid varchar(20),
    iscash    varchar(1),
    primary key (compid, hid, bodyno)
);
create table if not exists incpayb (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    bodyno    serial,
    vendid    varchar(20),
    ichid     varchar(20),
    icbodyno  integer,
    icddate   varchar(10),
    credit    numeric(18,2) default 0,
    scredit   numeric(18,2) default 0,
    ncredit   numeric(18,2) default 0,
    incsethid varchar(20),
    primary key (compid, hid, bodyno)
);
-- Payment items of an offsetting (type 're' receipt, 'pa' payment).
create table if not exists incorecc (
    id        serial primary key,
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    type      varchar(2),
    sethid    varchar(20),
    amt       numeric(18,2) default 0,
    recchkid  varchar(30),
    bankid    varchar(20),
    coursebid varchar(20),
    memo      varchar(200),
    deptid    varchar(20),
    temphid   varchar(20),
    codeacf   varchar(20)
);

-- Open lines of a customer ('2') or vendor ('3') to offset, from the source kinds set in INC010104
-- for the company on that side (document kind nt '01' sales for a customer, '02' purchases for a
-- vendor, whose party column is the one the source names): each line's amount (credit), what is already offset (scredit) and what is still
-- open (ncredit) between two dates, oldest first. The total to offset (p_total) is spent on the lines
-- in that order: o_scredit is the part that falls on the line, o_compute what stays open after it.
create or replace function sp_inc010201(p_compid varchar, p_party varchar, p_ddate1 varchar, p_ddate2 varchar,
                                        p_ordid varchar, p_kind varchar, p_total numeric) returns setof record
language plpgsql as $$
declare
    s record;
    l record;
    rest numeric := coalesce(p_total, 0);
    part numeric;
    q text;
begin
    for s in select * from incset where compid = p_compid
               and coalesce(tablename, '') <> '' and coalesce(hidname, '') <> '' and coalesce(custidname, '') <> ''
               and coalesce(codent, '') = case p_kind when '3' then '02' else '01' end
             order by hid loop
        q := format('select %s::varchar as hid, %s::integer as bodyno, %s::varchar as ddate, coalesce(%s,0)::numeric as credit, '
                    || 'coalesce(%s,0)::numeric as scredit from %I where %I = %L and %I between %L and %L',
                    quote_ident(s.hidname), case when coalesce(s.bodynoname, '') = '' then '0' else quote_ident(s.bodynoname) end,
                    quote_ident(coalesce(nullif(s.ddatename, ''), 'ddate')), quote_ident(coalesce(nullif(s.creditname, ''), 'credit')),
                    case when coalesce(s.screditname, '') = '' then '0' else quote_ident(s.screditname) end,
                    s.tablename, s.custidname, p_party, coalesce(nullif(s.ddatename, ''), 'ddate'),
                    coalesce(p_ddate1, ''), case when coalesce(p_ddate2, '') = '' then '9999/99/99' else p_ddate2 end);
        if coalesce(p_ordid, '') <> '' and coalesce(s.ordidname, '') <> '' then
            q := q || format(' and %I = %L', s.ordidname, p_ordid);
        end if;
        q := q || format(' and compid = %L', p_compid);
        for l in execute q || ' order by 3, 1, 2' loop
            continue when l.credit - l.scredit <= 0;
            part := greatest(least(rest, l.credit - l.scredit), 0);
            rest := rest - part;
            return query select null::integer, l.hid, l.bodyno, l.ddate, p_ddate1, p_ddate2, l.credit,
                                l.credit - l.scredit, part, l.credit - l.scredit - part,
                                coalesce(s.name, (select a.name from apsetidh a where a.hid = s.hid limit 1))::varchar, s.hid, '0'::varchar;
        end loop;
    end loop;
end $$;

-- Prepayments (fn_subscription) and reserves (fn_reserve) of a customer still open for offsetting:
-- no table of this repo records either, so none is open.
create or replace function fn_subscription(p_compid varchar, p_custid varchar, p_ordid varchar) returns numeric
language sql as $$ select 0::numeric $$;
create or replace function fn_reserve(p_compid varchar, p_custid varchar, p_ordid varchar) returns numeric
language sql as $$ select 0::numeric $$;

-- The asset purchases (002 assmeans, payable source AM) keep what is already offset, as the other sources do.
alter table assmeans add column if not exists scredit numeric(18,2) default 0;

-- What a saved offset uses: an offset line (incorecb of a receipt, incpayb of a payment) adds its amount to
-- the offset column of its source line that INC010104 names (screditname, and takes it from ncreditname),
-- a payment item (incorecc) its amount to its cheque's scredit (astrecchk for 're', astpaychk for 'pa');
-- a deleted one gives it back.
create or replace function fn_inc_offsetline() returns trigger
language plpgsql as $$
declare
    l record;
    s record;
    part numeric;
begin
    if tg_op = 'INSERT' then l := new; part := coalesce(new.scredit, 0);
    else l := old; part := -coalesce(old.scredit, 0); end if;
    select * into s from incset where compid = l.compid and hid = l.incsethid;
    if found and coalesce(s.tablename, '') <> '' and coalesce(s.hidname, '') <> '' and coalesce(s.screditname, '') <> '' then
        execute format('update %I set %I = coalesce(%I, 0) + $1%s where compid = $2 and %I = $3%s',
                       s.tablename, s.screditname, s.screditname,
                       case when coalesce(s.ncreditname, '') = '' then '' else format(', %I = coalesce(%I, 0) - $1', s.ncreditname, s.ncreditname) end,
                       s.hidname,
                       case when coalesce(s.bodynoname, '') = '' then '' else format(' and %I::text = $4::text', s.bodynoname) end)
        using part, l.compid, l.ichid, l.icbodyno;
    end if;
    return null;
end $$;
create or replace trigger tr_incorecb_offset after insert or delete on incorecb for each row execute function fn_inc_offsetline();
create or replace trigger tr_incpayb_offset after insert or delete on incpayb for each row execute function fn_inc_offsetline();

create or replace function fn_inc_offsetcheque() returns trigger
language plpgsql as $$
declare
    c record;
    part numeric;
begin
    if tg_op = 'INSERT' then c := new; part := coalesce(new.amt, 0);
    else c := old; part := -coalesce(old.amt, 0); end if;
    if c.type = 're' then
        update astrecchk set scredit = coalesce(scredit, 0) + part where compid = c.compid and recchkid = c.recchkid;
    elsif c.type = 'pa' then
        update astpaychk set scredit = coalesce(scredit, 0) + part where compid = c.compid and paychkid = c.recchkid;
    end if;
    return null;
end $$;
create or replace trigger tr_incorecc_offset after insert or delete on incorecc for each row execute function fn_inc_offsetcheque();
