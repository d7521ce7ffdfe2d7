-- 031 SOR: the tables the SOR pages read and write beside those of 030 (products, pororderh, cust).

-- Materials (SYJ0205; codebsi 's' = a sales material), with their colours (apcodeb 'col') and
-- specifications (apcodeb 'spec'); picsrc is the uploaded picture under ../updimg/.
create table if not exists material (
    compid  varchar(50) not null,
    matid   varchar(20) not null,
    matname varchar(100),
    codequo varchar(20),
    safeqty numeric(18,4) default 0,
    memo    varchar(200),
    codebsi varchar(1),
    picsrc  varchar(200),
    primary key (compid, matid)
);
create table if not exists materialcol (
    compid  varchar(50) not null,
    matid   varchar(20) not null,
    codecol varchar(20) not null,
    primary key (compid, matid, codecol)
);
create table if not exists materialspec (
    compid varchar(50) not null,
    matid  varchar(20) not null,
    spec   varchar(20) not null,
    primary key (compid, matid, spec)
);

-- Bill of materials of a product (SYJ0102 lines; codeas apcodeb 'as').
create table if not exists syj_productas (
    compid    varchar(50) not null,
    productid varchar(20) not null,
    matid     varchar(20) not null,
    qty       numeric(18,4) default 0,
    codeas    varchar(20),
    primary key (compid, productid, matid)
);

-- Product categories (SYJ0102 category path: catid of 4 + 4 + … characters).
create table if not exists syj_category (
    catid     varchar(20) not null primary key,
    shortname varchar(100)
);
create table if not exists syj_products_category (
    catid     varchar(20) not null,
    codesou   varchar(20) not null default '',
    productid varchar(20) not null,
    primary key (catid, codesou, productid)
);

-- Products as the SOR shipment lines (SOR0203) name them.
create table if not exists syj_products (
    productid   varchar(20) not null primary key,
    productname varchar(100)
);
