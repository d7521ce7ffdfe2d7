-- 019_BelnerenWebGen: the designer reads the columns of a table through fn_apcol(table) (gen01SelectFields,
-- gen01modelg, Business.AddApmodeg.GetFieldName, bas010197f/g) as records of
-- (tbid, fid, fname, ftype, flength, fnull, fkeys, fudtype, iscompute, defaultval, isidentity, seed, incremental, chkrule),
-- the column list its callers give. Here from information_schema; fname is the column's comment (null when none).
create or replace function fn_apcol(p_table varchar) returns setof record as $$
  select c.table_name::varchar, c.column_name::varchar,
         col_description(format('%I.%I', c.table_schema, c.table_name)::regclass, c.ordinal_position::int)::varchar,
         c.data_type::varchar, coalesce(c.character_maximum_length, c.numeric_precision)::varchar,
         case when c.is_nullable = 'YES' then '1' else '0' end::varchar,
         case when k.column_name is null then '0' else '1' end::varchar,
         ''::varchar, '0'::varchar, c.column_default::varchar,
         case when c.is_identity = 'YES' or c.column_default like 'nextval(%' then '1' else '0' end::varchar,
         1, 1, ''::varchar
    from information_schema.columns c
    left join (select u.table_schema, u.table_name, u.column_name
                 from information_schema.table_constraints t
                 join information_schema.key_column_usage u
                   on u.constraint_schema = t.constraint_schema and u.constraint_name = t.constraint_name
                where t.constraint_type = 'PRIMARY KEY') k
      on k.table_schema = c.table_schema and k.table_name = c.table_name and k.column_name = c.column_name
   where c.table_schema = current_schema() and c.table_name = lower(p_table)
   order by c.ordinal_position
$$ language sql stable;
