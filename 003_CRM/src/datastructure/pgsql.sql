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
