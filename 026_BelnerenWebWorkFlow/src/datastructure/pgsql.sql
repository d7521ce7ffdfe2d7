-- 026 WorkFlow: the documents sent for approval and their approval steps.

-- The documents waiting for approval (apapproveh: prg_name, hid, compid, key1..key10 "field=value",
-- adduser) are 007's table, which reads them first (EisShare.HIDSQL for its MainMenu).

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
