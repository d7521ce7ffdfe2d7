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
