-- 030 PurchaseOrder: the tables the POR / PurchaseOrder pages read and write. Dates are text
-- 'yyyy/MM/dd', as the pages compare them as strings. Keys are the keys the pages' links carry
-- (compid + hid, compid + productid); lines are keyed by their header and bodyno.

-- Delivery addresses of a customer.
create table if not exists custaddr (
    compid varchar(50) not null default '',
    custid varchar(20) not null,
    addrid varchar(20) not null,
    addr   varchar(200),
    primary key (compid, custid, addrid)
);

-- Products (POR0101, 031 SYJ0102): codequo is the quotation kind (apcodeb 'quo'); band, the public
-- description, the category set and the picture (imgsrc under ../updimg/) are kept by SYJ0102.
create table if not exists products (
    compid      varchar(50) not null,
    productid   varchar(20) not null,
    productname varchar(100),
    spec        varchar(100),
    codequo     varchar(20),
    stprice     numeric(18,4) default 0,
    band              varchar(100),
    descriptionpublic varchar(500),
    catset            varchar(200),
    imgsrc            varchar(200),
    primary key (compid, productid)
);

-- Unit prices of a product by unit (apcodeb 'UNI') and date (POR0101 lines, gid por0101bg).
create table if not exists prouniprice (
    compid    varchar(50) not null,
    productid varchar(20) not null,
    bodyno    integer not null,
    codeuni   varchar(20),
    ddate     varchar(10),
    uniprice  numeric(18,4) default 0,
    primary key (compid, productid, bodyno)
);

-- Machines and their prices by colour (the default unit price of an order line).
create table if not exists mrpmach (
    compid   varchar(50) not null,
    machid   varchar(20) not null,
    machname varchar(100),
    primary key (compid, machid)
);
create table if not exists mrpmacb (
    compid   varchar(50) not null default '',
    machid   varchar(20) not null,
    codecol  varchar(20) not null,
    uniprice numeric(18,4) default 0,
    primary key (compid, machid, codecol)
);

-- Orders (POR0201): header and lines (gid por0201bg).
create table if not exists pororderh (
    compid     varchar(50) not null,
    hid        varchar(20) not null,
    ddate      varchar(10),
    custid     varchar(20),
    caseno     varchar(50),
    userid     varchar(50),
    ispreorder varchar(1) default '0',
    addr       varchar(20),
    codetx     varchar(20),
    amt        numeric(18,4) default 0,
    prepay     numeric(18,4) default 0,
    codepz     varchar(20),
    codetpa    varchar(20),
    checkdate  numeric(18,4) default 0,
    contack    varchar(50),
    cmotel     varchar(50),
    closed     varchar(1) default '0',
    closedate  varchar(10),
    memo       varchar(200),
    orderman   varchar(50),
    taxrate    numeric(10,4) default 0,
    tel        varchar(50),
    begdate    varchar(10),
    enddate    varchar(10),
    coderem    varchar(20),
    total      numeric(18,4) default 0,
    -- kept by the 031 version of the shipment (SOR0203), which copies them from the order
    custname   varchar(100),
    codeship   varchar(20),
    shipname   varchar(100),
    pzname     varchar(100),
    zipcode    varchar(20),
    primary key (compid, hid)
);
create table if not exists pororderb (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    bodyno    integer not null,
    ddate     varchar(10),
    productid varchar(20),
    spec      varchar(100),
    machid    varchar(20),
    codecol   varchar(20),
    codeuni   varchar(20),
    num       numeric(18,4) default 0,
    uniprice  numeric(18,4) default 0,
    amt       numeric(18,4) default 0,
    bkqty     numeric(18,4) default 0,
    flag      varchar(1) default '0',
    pdate     varchar(10),
    iszg      varchar(1) default '0',
    isjf      varchar(1) default '0',
    coderem   varchar(20),
    shid      varchar(20),
    sbodyno   varchar(20),
    primary key (compid, hid, bodyno)
);

-- Repairs (POR0205).
create table if not exists reparations (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    ddate     varchar(10),
    empid     varchar(50),
    custid    varchar(20),
    productid varchar(20),
    num       numeric(18,4) default 0,
    amt       numeric(18,4) default 0,
    reason    varchar(200),
    primary key (compid, hid)
);

-- Specifications and stores of a shipment line.
create table if not exists spec (
    specid   varchar(20) not null primary key,
    specname varchar(100)
);
create table if not exists minstock (
    stkid   varchar(20) not null primary key,
    stkname varchar(100)
);

-- Shipments (POR0203): the header is 014's porexporth (cust is 003's); the lines (gid por0203bg) may come from an
-- order line (ordid, ordbodyno, ordproductid).
create table if not exists porexportb (
    compid       varchar(50) not null,
    hid          varchar(20) not null,
    bodyno       integer not null,
    custid       varchar(20),
    ddate        varchar(10),
    ordid        varchar(20),
    ordbodyno    integer,
    ordproductid varchar(20),
    productid    varchar(20),
    spec         varchar(100),
    machid       varchar(20),
    codecol      varchar(20),
    codeuni      varchar(20),
    stkid        varchar(20),
    qty          numeric(18,4) default 0,
    jfnum        numeric(18,4) default 0,
    uniprice     numeric(18,4) default 0,
    amt          numeric(18,4) default 0,
    iszg         varchar(1) default '0',
    isjf         varchar(1) default '0',
    memo         varchar(200),
    ordnum       numeric(18,4) default 0,
    primary key (compid, hid, bodyno)
);

-- POR0203 "import": the lines of order p_ordid become lines of the saved shipment p_hid, numbered
-- after its last line.
create or replace function sp_por0203(p_compid varchar, p_ordid varchar, p_hid varchar) returns void as $$
    insert into porexportb (compid, hid, bodyno, custid, ddate, ordid, ordbodyno, ordproductid, productid,
                            spec, machid, codecol, codeuni, qty, uniprice, amt, iszg, isjf)
    select h.compid, h.hid,
           coalesce((select max(bodyno) from porexportb x where x.compid = h.compid and x.hid = h.hid), 0)
             + row_number() over (order by b.bodyno),
           h.custid, h.ddate, b.hid, b.bodyno, b.productid, b.productid,
           b.spec, b.machid, b.codecol, b.codeuni, b.num, b.uniprice, b.amt, b.iszg, b.isjf
      from porexporth h
      join pororderb b on b.compid = h.compid and b.hid = p_ordid
     where h.compid = p_compid and h.hid = p_hid;
$$ language sql;

-- Returns against a shipment (POR0204): header and lines (gid por0204bg); a line names the
-- shipment line (exhid, exbodyno), what it shipped (outnum), what earlier returns took back (oqty)
-- and what this one takes back (qty).
create table if not exists porexportbkh (
    compid  varchar(50) not null,
    hid     varchar(20) not null,
    ddate   varchar(10),
    custid  varchar(20),
    exhid   varchar(20),
    ordid   varchar(20),
    userid  varchar(50),
    codetx  varchar(20),
    taxrate numeric(10,4) default 0,
    taxval  numeric(18,4) default 0,
    amt     numeric(18,4) default 0,
    credit  numeric(18,4) default 0,
    scredit numeric(18,4) default 0,
    closed  varchar(1) default '0',
    memo    varchar(200),
    primary key (compid, hid)
);
create table if not exists porexportbkb (
    compid    varchar(50) not null,
    hid       varchar(20) not null,
    bodyno    integer not null,
    exhid     varchar(20),
    exbodyno  integer,
    productid varchar(20),
    spec      varchar(100),
    codecol   varchar(20),
    codeuni   varchar(20),
    stkid     varchar(20),
    outnum    numeric(18,4) default 0,
    qty       numeric(18,4) default 0,
    oqty      numeric(18,4) default 0,
    uniprice  numeric(18,4) default 0,
    amt       numeric(18,4) default 0,
    primary key (compid, hid, bodyno)
);

-- POR0204 "import": the lines of shipment p_exhid become lines of the saved return p_hid, numbered
-- after its last line, each taking back what earlier returns of that line left.
create or replace function sp_por0204(p_compid varchar, p_exhid varchar, p_hid varchar) returns void as $$
    insert into porexportbkb (compid, hid, bodyno, exhid, exbodyno, productid, spec, codecol, codeuni, stkid,
                              outnum, oqty, qty, uniprice, amt)
    select h.compid, h.hid,
           coalesce((select max(bodyno) from porexportbkb x where x.compid = h.compid and x.hid = h.hid), 0)
             + row_number() over (order by b.bodyno),
           b.hid, b.bodyno, b.productid, b.spec, b.codecol, b.codeuni, b.stkid,
           b.qty, o.qty, b.qty - o.qty, b.uniprice, (b.qty - o.qty) * b.uniprice
      from porexportbkh h
      join porexportb b on b.compid = h.compid and b.hid = p_exhid
      cross join lateral (select coalesce(sum(k.qty), 0) as qty from porexportbkb k
                           where k.compid = b.compid and k.exhid = b.hid and k.exbodyno = b.bodyno) o
     where h.compid = p_compid and h.hid = p_hid;
$$ language sql;
