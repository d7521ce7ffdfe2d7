-- Rows a fresh site needs to start: one store, one company, the administrator and its rights.
-- Loaded once after every part's pgsql.sql (scripts/start.sh).

-- The store of /EIPFREE/Login.aspx?apid=01: its database is the site's own (web.config ConnectString).
-- maxonline null: 5 sessions at a time.
insert into stores (storeid, storename, connectstring, allowcustom)
values ('01', 'Belneren', 'Server=127.0.0.1;Port=5432;Database=belneren;User Id=belneren;Password=belneren', null);

insert into comp (compid, shortname, longname) values ('01', 'Belneren', 'Belneren');

-- admin / admin: userpwd is EnOrDecCode.StringEnCode("admin") (017 Utility/EnOrDecCode.vb).
insert into apuser (userid, uname, userpwd, loginuser, compid, groupid, languagetype)
values ('admin', 'Administrator', 'TpgPkzTKt8Y=', '1', '01', '01', 'zh-tw');

insert into aprole (roleid, rolename) values ('ADMIN', 'Administrators');
insert into apuserrole (userid, roleid) values ('admin', 'ADMIN');

-- Rights of the role on the programs of xmldata/apmodel.xml (each module adds its programs' rows).
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'pop010101', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'pop010102', '1', '1', '1', '1', '1', '1', '1', '1', '1');
