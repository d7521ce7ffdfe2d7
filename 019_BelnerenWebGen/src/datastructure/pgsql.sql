-- 019 designer: the table dictionary (bas010197g/f, GEN0204) and the columns of a table as the designer reads them.

-- aptbl: the database's tables by process, with their captions (bas010197g imports them from pg_tables).
create table if not exists aptbl (
    tbid varchar(64) not null primary key,
    pid varchar(20) default '',
    tbname varchar(100) default '',
    pkey varchar(200) default '',
    memo varchar(200) default ''
);

-- fn_apcol(table): one row per column of a table of the public schema, in column order. Callers name the
-- result columns: (tbid, fid, fname, ftype, flength, fnull, fkeys, fudtype, iscompute, defaultval,
-- isidentity, seed, incremental, chkrule); fname is the column's caption (COMMENT ON COLUMN), null when
-- it has none.
create or replace function fn_apcol(varchar) returns setof record as $$
    select c.table_name::varchar, c.column_name::varchar,
           col_description(format('%I.%I', c.table_schema, c.table_name)::regclass, c.ordinal_position::int)::varchar,
           c.data_type::varchar,
           coalesce(c.character_maximum_length, c.numeric_precision)::varchar,
           case when c.is_nullable = 'YES' then '1' else '0' end::varchar,
           case when exists (select 1 from information_schema.table_constraints t
                             join information_schema.key_column_usage k
                               on k.constraint_name = t.constraint_name and k.table_schema = t.table_schema
                             where t.constraint_type = 'PRIMARY KEY' and t.table_schema = c.table_schema
                               and t.table_name = c.table_name and k.column_name = c.column_name)
                then '1' else '0' end::varchar,
           c.udt_name::varchar, '0'::varchar, c.column_default::varchar,
           case when c.is_identity = 'YES' or c.column_default like 'nextval(%' then '1' else '0' end::varchar,
           1, 1, ''::varchar
    from information_schema.columns c
    where c.table_schema = 'public' and c.table_name = lower($1)
    order by c.ordinal_position
$$ language sql stable;
