-- 003 CRM: tables its own code writes.

-- Mails between users (CRM010303New.aspx.cs NV_Insert(section, "crmmails")); mailid is generated.
create table if not exists crmmails (
    mailid    bigserial primary key,
    title     varchar(200),
    senduser  varchar(50),
    rcuser    varchar(50),
    memo      text,
    sessionid varchar(100),
    ddatetime timestamp default now(),
    isreader  char(1) default '0'
);

-- Copies of the mails a user sent (CRM010303New "isSave", CRM010303Sent, CRM010303Reader SentOrIN<>IN);
-- rcuser is the comma list of receivers.
create table if not exists crmsentmails (
    backupid  bigserial primary key,
    title     varchar(200),
    senduser  varchar(50),
    rcuser    text,
    memo      text,
    sessionid varchar(100),
    mailtype  varchar(2),
    ddatetime timestamp default now()
);

-- Attachments of a mail (UploadFile.aspx tablename=crmmailsfile, bodyno from lastval()); a mail
-- holds the files of its sessionid.
create table if not exists crmmailsfile (
    bodyno      bigserial primary key,
    sessionid   varchar(100),
    filename    varchar(200),
    filepath    varchar(500),
    filecontent bytea
);

-- Address book (CRM010303Adr) and the contact picker grouped by code list 'oap' (CRM010303Con).
create table if not exists crmcontect (
    id      serial primary key,
    userid  varchar(50),
    email   varchar(100),
    codeoap varchar(20),
    memo    varchar(200)
);

-- Mailing requests to customers (CRM010501); dates and time are text, status '0' kept, '1' to send.
create table if not exists crmdms (
    hid       varchar(30) primary key,
    ddate     varchar(10),
    storeid   varchar(50),
    mail      varchar(100),
    mailtitle varchar(200),
    mailto    text,
    mailuname varchar(100),
    addid     varchar(50),
    addname   varchar(100),
    adddate   varchar(10),
    addtime   varchar(8),
    status    varchar(1) default '0',
    mailmemo  text,
    sessionid varchar(100)
);

-- Attachments of a mailing request (UploadFile.aspx tablename=crmdmsfile keeps the file's bytes too).
create table if not exists crmdmsfile (
    bodyno      bigserial primary key,
    sessionid   varchar(100),
    filename    varchar(200),
    filepath    varchar(500),
    filecontent bytea
);

-- Who opened which document and when (doc010205n); date and time are text.
create table if not exists doc_track (
    fileid varchar(50),
    userid varchar(50),
    ddate  varchar(10),
    dtime  varchar(8),
    compid varchar(50)
);

-- Customers of a company. 003 is the lowest part that reads them: CRM010501 picks the e-mails of a
-- mailing by level (codec), kind (codesx), area (codear), name, e-mail and post code; the other columns
-- are the ones 014 INC and 030 PurchaseOrder read.
create table if not exists cust (
    compid    varchar(50) not null default '',
    custid    varchar(20) not null,
    shortname varchar(100),
    empid     varchar(50),
    contack   varchar(50),
    cmotel    varchar(50),
    email     varchar(100),
    codec     varchar(20),
    codesx    varchar(20),
    codear    varchar(20),
    postid    varchar(20),
    primary key (compid, custid)
);

-- Approval set for a program (CRM010501: a mailing request of a program with rows here waits for
-- approval, status '1').
create table if not exists apsetidb (
    prg_name varchar(50) not null,
    stepno   integer not null default 1,
    userid   varchar(50),
    primary key (prg_name, stepno)
);

-- The next document number of a program on a date, taken at once (CRM010501 for CRM010503), in the
-- form of 011 iAutoID: apsetidh gives the date part (codegd '2' none, '3' yy, '4' yyMM, '5' yyMMdd;
-- no row: '4') and the serial's length (hidsno; no row: 4); apseries keeps the last serial.
create or replace function gf_autohid_gid(p_compid varchar, p_prg_name varchar, p_ddate varchar)
returns varchar language plpgsql as $$
declare
    v_codegd varchar := '4';
    v_hidsno integer := 4;
    v_date   varchar := replace(coalesce(p_ddate, ''), '/', '');
    v_prefix varchar := '';
    v_sno    integer;
begin
    select codegd, hidsno into v_codegd, v_hidsno from apsetidh where prg_name = p_prg_name;
    if not found then v_codegd := '4'; v_hidsno := 4; end if;
    if v_date = '' then v_date := to_char(now(), 'YYYYMMDD'); end if;
    if v_codegd = '3' then v_prefix := substr(v_date, 3, 2);
    elsif v_codegd = '4' then v_prefix := substr(v_date, 3, 4);
    elsif v_codegd = '5' then v_prefix := substr(v_date, 3, 6);
    end if;
    update apseries set sno = sno + 1
     where compid = coalesce(p_compid, '') and billid = '' and prefix = v_prefix and prg_name = p_prg_name
    returning sno into v_sno;
    if v_sno is null then
        insert into apseries (compid, billid, prefix, sno, prg_name) values (coalesce(p_compid, ''), '', v_prefix, 1, p_prg_name);
        v_sno := 1;
    end if;
    return v_prefix || right(repeat('0', v_hidsno) || v_sno::text, v_hidsno);
end $$;

-- Documents made from a received mail by CRM010303Reader (SJ business opportunity, KF service
-- request, KS complaint): numbered by their kind and the next number of the mail program, they keep
-- the mail's title, sender, receiver and content.
create table if not exists crmcase (
    hid       varchar(30) primary key,
    kind      varchar(2),
    mailid    bigint,
    title     varchar(200),
    senduser  varchar(50),
    rcuser    varchar(50),
    memo      text,
    ddatetime timestamp default now()
);
-- sp_crm010303(kind, mailid): makes the document of that kind from the mail and returns its number;
-- a mail that does not exist makes none.
create or replace function sp_crm010303(p_kind varchar, p_mailid bigint) returns varchar
language plpgsql as $$
declare
    v_hid varchar;
begin
    if not exists (select 1 from crmmails where mailid = p_mailid) then
        raise exception '郵件不存在: %', p_mailid;
    end if;
    v_hid := p_kind || gf_autohid_gid('', 'CRM010303', '');
    insert into crmcase (hid, kind, mailid, title, senduser, rcuser, memo)
    select v_hid, p_kind, mailid, title, senduser, rcuser, memo from crmmails where mailid = p_mailid;
    return v_hid;
end $$;
