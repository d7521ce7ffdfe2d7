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

-- 007 EIS: store 01 is open to the EIS portal (/EIS/default.aspx?StoreID=01): erpadr '1' lists it,
-- firstlogin '0' (its password was set), isallow '1' with no storesip ranges lets every address in.
update stores set erpadr = '1', firstlogin = '0', isallow = '1' where storeid = '01';
-- The shared free store jxwfree (default.aspx reads its list of SSO stores, schema jxwfree of 007).
insert into stores (storeid, storename, connectstring, erpadr, firstlogin)
values ('jxwfree', 'jxwfree', 'Server=127.0.0.1;Port=5432;Database=belneren;User Id=belneren;Password=belneren;Search Path=jxwfree,public', '1', '0');
-- 002 Asset: the code lists its pages read (UNI units, asv how an asset was acquired, ASW places,
-- ASC states, ASI improvement kinds, ASR value record kinds, tx tax kinds) and the role's rights
-- on its programs.
insert into apcodeb (otherid, code, othername)
values ('UNI', '01', '台'), ('UNI', '02', '件'),
       ('asv', '01', '購置'), ('asv', '02', '捐贈'),
       ('ASW', '01', '總公司'), ('ASW', '02', '倉庫'),
       ('ASC', '01', '使用中'), ('ASC', '02', '報廢'),
       ('ASI', '01', '改良'), ('ASI', '02', '維修'),
       ('ASR', '01', '增資'), ('ASR', '02', '減損'),
       ('tx', '01', '應稅'), ('tx', '02', '免稅');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'ass0108', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0102', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0104', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0201', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0203', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0204', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0301', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0302', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0303', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0304', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0306', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0307', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0308', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0309', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0310', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0311', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0401', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ass0403', '1', '1', '1', '1', '1', '1', '1', '1', '1');

-- 014 INC: the code lists its pages read (nt document kinds of the offset sources, IAS item sides,
-- ity / pty sources of receipt / payment items, acd whether listed in the audit overview), the
-- approval rows of the offsetting numbers (OC receipts, OP payments; a form may delete only with
-- them) and the role's rights on its programs.
insert into apcodeb (otherid, code, othername)
values ('nt', '01', '銷貨單'), ('nt', '02', '進貨單'),
       ('IAS', '01', '加項'), ('IAS', '02', '減項'),
       ('ity', '0', '手動輸入'), ('ity', '1', '支票'),
       ('pty', '0', '手動輸入'), ('pty', '1', '支票'),
       ('acd', '0', '否'), ('acd', '1', '是');
insert into setidb (compid, hid, empid2) values ('01', 'OC', 'admin'), ('01', 'OP', 'admin');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010104', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010105', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010106', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010107', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010201', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010202', '1', '1', '1', '1', '1', '1', '1', '1', '1');
-- Customers of company 01 for the offsetting (C01 with an open cheque), and a bank.
insert into cust (compid, custid, shortname, empid) values ('01', 'C01', '客戶一', 'admin'), ('01', 'C02', '客戶二', 'admin');
insert into astrecchk (compid, recchkid, custid, chkval, scredit) values ('01', 'CHK001', 'C01', 1000, 0);
insert into bank (compid, bankid, name) values ('01', 'B01', '銀行一');
-- The offset source of company 01 (INC010104): customers' export orders, and one of C01 still owed.
insert into incset (compid, hid, name, codent, tablename, hidname, bodynoname, custidname, ddatename, creditname, screditname, ncreditname, ordidname)
values ('01', 'EX', '外銷單', '01', 'porexporth', 'hid', '', 'custid', 'ddate', 'credit', 'scredit', 'ncredit', 'ordid');
insert into porexporth (compid, hid, ddate, custid, amt, credit, scredit, ncredit, closed)
values ('01', 'EX0001', '2026/11/05', 'C01', 1500, 1500, 0, 1500, '0');
-- A vendor of company 01 with an open cheque paid to it (INC010202).
insert into vend (compid, vendid, shortname) values ('01', 'V01', '廠商一');
insert into astpaychk (compid, paychkid, vendid, chkval, scredit) values ('01', 'PCHK001', 'V01', 800, 0);
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010301A', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010302A', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010303A', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010304', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010305A', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010306', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010310', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010311', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010312', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'INC010313', '1', '1', '1', '1', '1', '1', '1', '1', '1');
-- The number kind of the export orders (SOR0203, prefix EX), listed by INC010104 as a source.
insert into apsetidh (prg_name, hid, name, codent, compid) values ('SOR0203', 'EX', '外銷單', '01', '01');
-- 003 CRM: the role's rights on the mail box (CRM010303) and the customer mailing (CRM010501).
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'CRM010303', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'CRM010501', '1', '1', '1', '1', '1', '1', '1', '1', '1');
-- CRM010501 picks customers by area (ar), kind (sx) and level (c).
insert into apcodeb (otherid, code, othername)
values ('ar', '01', '北區'), ('ar', '02', '中區'), ('ar', '03', '南區'),
       ('sx', '01', '一般客戶'), ('sx', '02', '經銷商'),
       ('c', 'A', 'A級'), ('c', 'B', 'B級'), ('c', 'C', 'C級');

-- 026 WorkFlow: the decisions of an approval step (k; '0' is kept for a step not decided yet) and
-- their reasons (kc), offered by CheckForm.
insert into apcodeb (otherid, code, othername)
values ('k', '1', '同意'), ('k', '2', '不同意'), ('k', '3', '退回'),
       ('kc', '01', '資料正確'), ('kc', '02', '資料不全'), ('kc', '03', '其他');

-- Report viewers (008 Crystal Reports users report pop0301, 018 Excel user form pop0302)
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'pop0301', '1', '1', '0', '0', '0', '1', '0', '0', '0');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'pop0302', '1', '1', '0', '0', '0', '1', '0', '0', '0');
insert into apexcelseth (pgid, name, excelsrc, pid) values ('pop0302', 'User form (Excel)', 'pop0302.xls', 'POP');
insert into apexcelsetb (pgid, fid, fname, excelcolx, excelcoly, ftype, presion, separator, nulvalue)
values ('pop0302', 'userid', 'userid', 'B', '2', 'string', '', '', ''),
       ('pop0302', 'uname', 'uname', 'B', '3', 'string', '', '', ''),
       ('pop0302', 'compid', 'compid', 'B', '4', 'string', '', '', '-');
-- 030 PurchaseOrder / 031 SOR: the code lists their pages read (quo quotation kind, COL colours of a
-- line, pz / tpa payment, rem remark of a line; col / spec / as the SOR versions; UNI and tx are
-- 002's) and the role's rights on their programs.
insert into apcodeb (otherid, code, othername)
values ('quo', '01', '一般報價'), ('quo', '02', '專案報價'),
       ('COL', 'BK', '黑'), ('COL', 'WH', '白'),
       ('pz', '01', '現金'), ('pz', '02', '月結'),
       ('tpa', '01', '貨到付款'), ('tpa', '02', '預付'),
       ('rem', '01', '急件'), ('rem', '02', '一般'),
       ('col', 'BK', '黑'), ('col', 'WH', '白'),
       ('spec', 'S', '小'), ('spec', 'L', '大'),
       ('as', '01', '主料'), ('as', '02', '配件');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'por0101', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'por0201', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'por0205', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'SYJ0102', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'SYJ0205', '1', '1', '1', '1', '1', '1', '1', '1', '1');
-- A customer of company 01 with a delivery address (an order's header is filled from it).
insert into cust (compid, custid, shortname, empid, contack, cmotel)
values ('01', 'C001', 'Belneren Trading', 'admin', 'Wang', '0912345678');
insert into custaddr (compid, custid, addrid, addr) values ('01', 'C001', '01', 'Taipei');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'por0203', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'por0204', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'SOR0203', '1', '1', '1', '1', '1', '1', '1', '1', '1');
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'por0301', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'por0302', '1', '1', '1', '1', '1', '1', '1', '1', '1');
-- 021: the metadata-only program SAMPLE sits in the POP menu for ADMIN.
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck) values ('ADMIN', 'SAMPLE', '1', '1', '1', '1', '1', '1', '1', '1', '1');

-- 014 INC: what a vendor's payables come from (INC010202, sp_inc010201 kind '3'): the purchases of
-- fixed assets (002 ass0102, number kind AM, document kind nt '02' purchases), the vendor in vendid and
-- the amount in purchaseamt; one asset bought from V01 and still owed.
insert into apsetidh (prg_name, hid, name, codent, compid) values ('ass0102', 'AM', '資產購置', '02', '01');
insert into incset (compid, hid, name, codent, tablename, hidname, bodynoname, custidname, ddatename, creditname, screditname, ncreditname, ordidname)
values ('01', 'AM', '資產購置', '02', 'assmeans', 'meansid', '', 'vendid', 'purchasedate', 'purchaseamt', 'scredit', '', '');
insert into assmeans (compid, meansid, meansname, qty, purchasedate, vendid, purchaseamt)
values ('01', 'AM0001', '影印機', 1, '2026/11/10', 'V01', 800);
-- 003 CRM: the contact groups (oap) of the contact picker CRM010303Con, and the administrator in the
-- first of them.
insert into apcodeb (otherid, code, othername) values ('oap', '01', '同事'), ('oap', '02', '客戶'), ('oap', '03', '廠商');
insert into crmcontect (userid, email, codeoap, memo) values ('admin', 'admin@localhost', '01', '');
-- 019: the designer's wizard, spec mode, virtual tables and page generator sit in the GEN menu 01 for ADMIN.
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'genw01', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'genw02', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'genw03', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'SpecFrame', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'SpecTable', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GenSource', '1', '1', '1', '1', '1', '1', '1', '1', '1');
-- 030 POR: the role's rights on the POR report programs por0303a, por0305 and por0306.
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'por0303a', '1', '1', '0', '0', '0', '1', '0', '0', '0'),
       ('ADMIN', 'por0305', '1', '1', '0', '0', '0', '1', '0', '0', '0'),
       ('ADMIN', 'por0306', '1', '1', '0', '0', '0', '1', '0', '0', '0');
-- 008, 023, 024: the report programs with criteria (SAMPLECR Crystal Reports, SAMPLERS Reporting Services) and the
-- statistics program SAMPLESTA, over the rows of SAMPLE's table sample, in the POP menu for ADMIN.
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'SAMPLECR', '1', '1', '0', '0', '0', '1', '0', '0', '0'),
       ('ADMIN', 'SAMPLERS', '1', '1', '0', '0', '0', '1', '0', '0', '0'),
       ('ADMIN', 'SAMPLESTA', '1', '1', '0', '0', '0', '1', '0', '0', '0');
-- 019 designer: the role's rights on the programs of the designer process GEN (menu 01: the
-- designer frameset and the older single pages; the designer's own screens, not in the menu).
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'GEN0101', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GEN0102', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GEN0103', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GEN0104', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen01process', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen01model', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen01Form', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen01modelg', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen02modelg', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen08modelg', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'ReportHead', '1', '1', '1', '1', '1', '1', '1', '1', '1');
-- 019: the designer's own programs of process GEN (menus 02 and 03) for ADMIN.
insert into aproleright (roleid, pgid, checking, qrycheck, inscheck, updcheck, delcheck, rptcheck, dinscheck, dupdcheck, ddelcheck)
values ('ADMIN', 'GEN010201', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GEN0202', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GEN0201', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GEN0203', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen010104', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen010105', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GEN0208', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'bas010197', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'GEN0204', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'bas010109', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen03Grid', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'SysSetting', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'SetConnect', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'SysError', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'gen010102', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'backupfile', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'FileManage', '1', '1', '1', '1', '1', '1', '1', '1', '1'),
       ('ADMIN', 'iRpsPublish', '1', '1', '1', '1', '1', '1', '1', '1', '1');
