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

-- 001 ACT: the code lists its pages read (cdit debit/credit side of an account group, acs voucher
-- system of a company (01 transfer vouchers), aci / acz the parameters' other choices, acc voucher
-- kinds) and the role's rights on its programs.
insert into apcodeb (otherid, code, othername)
values ('cdit', '0', '借方'), ('cdit', '1', '貸方'),
       ('acs', '01', '轉帳傳票'), ('acs', '02', '收支傳票'),
       ('aci', '01', '永續盤存'), ('aci', '02', '定期盤存'),
       ('acz', '01', '整數'), ('acz', '02', '二位小數'),
       ('acc', '01', '收入傳票'), ('acc', '02', '支出傳票'), ('acc', '03', '轉帳傳票');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010101', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010102', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010105', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010106', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010108', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010205', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010209', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010210', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010214', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'act010220', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT0202', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010301', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010302', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010303', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010304', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010305', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010306', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010307', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010308', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010309', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010311', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010313', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'ACT010314', '1', '1', '1', '1', '1', '1', '1', '1', '1');

-- 001 ACT: a second company to copy an accounting setup to (ACT010108), and the template chart that
-- ACT010105 offers by account group.
insert into comp (compid, shortname, longname) values ('02', 'Belneren 2', 'Belneren 2');
insert into actgroup (groupid, name, cdit)
values ('1', '資產', '0'), ('2', '負債', '1'), ('3', '權益', '1'), ('4', '收入', '1'), ('5', '費用', '0');
insert into actcoudefh (courseid, name, groupid)
values ('1101', '現金', '1'), ('1102', '銀行存款', '1'), ('1141', '應收帳款', '1'),
       ('2141', '應付帳款', '2'), ('3101', '股本', '3'), ('4101', '營業收入', '4'), ('5101', '薪資支出', '5');

-- MREP: report viewers (008 Crystal Reports users report pop0301, 018 Excel user form pop0302)
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'pop0301', '1', '1', '0', '0', '0', '1', '0', '0', '0');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'pop0302', '1', '1', '0', '0', '0', '1', '0', '0', '0');
insert into apexcelseth (pgid, name, excelsrc, pid) values ('pop0302', 'User form (Excel)', 'pop0302.xls', 'POP');
insert into apexcelsetb (pgid, fid, fname, excelcolx, excelcoly, ftype, presion, separator, nulvalue)
values ('pop0302', 'userid', 'userid', 'B', '2', 'string', '', '', ''),
       ('pop0302', 'uname', 'uname', 'B', '3', 'string', '', '', ''),
       ('pop0302', 'compid', 'compid', 'B', '4', 'string', '', '', '-');
