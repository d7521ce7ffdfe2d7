-- Rows a fresh site needs to start: one store, one company, the administrator and its rights.
-- Loaded once after every part's pgsql.sql (scripts/start.sh).

-- The store of the login (EIPFREE Login.aspx?apid=01); its database is this one.
insert into stores (storeid, storename, connectstring, maxonline)
values ('01', 'Belneren', 'Server=127.0.0.1;Port=5432;Database=belneren;User Id=belneren;Password=belneren', 20);

insert into comp (compid, shortname, longname, licensekey)
values ('01', 'Belneren', 'Belneren 企業應用平台', '');

-- admin / admin: userpwd is EnOrDecCode.StringEnCode("admin") (017 Utility/EnOrDecCode.vb).
insert into apuser (userid, uname, userpwd, loginuser, compid, groupid, languagetype, menustyle)
values ('admin', '系統管理員', 'TpgPkzTKt8Y=', '1', '01', '01', 'zh-tw', '2');

insert into aprole (roleid, rolename) values ('admin', '系統管理員');
insert into apuserrole (userid, roleid) values ('admin', 'admin');
