-- 028 BelnerenEngineSln: the table its own pages read.

-- The functions a store has switched on for a program (WebForm1.aspx lists the table's primary key).
create table if not exists websetmodelfunctionstore (
    storeid    varchar(50) not null,
    pgid       varchar(50) not null,
    functionid varchar(50) not null,
    primary key (storeid, pgid, functionid)
);
