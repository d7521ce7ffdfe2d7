-- 026 WorkFlow: the documents sent for approval and their approval steps.

-- A document waiting for approval (CheckHandle1/2): its program (prg_name), number (hid) and company,
-- the key fields of its form as "field=value" (key1..key10), its title and the user who sent it
-- (EisShare.HIDSQL lists name and the sender's uname).
create table if not exists apapproveh (
    prg_name varchar(50) not null,
    hid      varchar(50) not null,
    compid   varchar(50) not null,
    key1     varchar(200),
    key2     varchar(200),
    key3     varchar(200),
    key4     varchar(200),
    key5     varchar(200),
    key6     varchar(200),
    key7     varchar(200),
    key8     varchar(200),
    key9     varchar(200),
    key10    varchar(200),
    name     varchar(200),
    userid   varchar(50),
    primary key (prg_name, hid, compid)
);

-- The approval steps of a document (CheckForm): userid is the approver of the step, codek the decision
-- (code list 'k'; '0' or empty = not decided yet), codekc the reason (code list 'kc'), ddate 'yyyy/MM/dd'.
create table if not exists apappnext (
    bodyno   serial primary key,
    prg_name varchar(50) not null,
    hid      varchar(50) not null,
    compid   varchar(50) not null,
    stepno   integer,
    userid   varchar(50),
    codek    varchar(20) default '0',
    codekc   varchar(20),
    memo     varchar(500),
    ddate    varchar(10)
);
