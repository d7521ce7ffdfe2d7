/*
 * Builds PostgreSQL statements for receipts (incorec*) and payments (incpay*) by concatenating
 * text. Quote doubles single quotes in each value placed inside '...', and Number re-renders each
 * numeric value placed bare. The DDL methods only return SQL text for the caller to run. Other
 * methods run their SQL right away and return a DataView, a single string, or nothing for deletes
 * and inserts. Each call creates its own provider, and the class keeps no state between calls.
 */
using System;
using Belneren.Web.UI.WebControls;
using Belneren.Web.DataAccess;
using System.Data;
using System.Globalization;

namespace INC
{
	public class SqlIncDb
	{
		/// <summary>
		/// Doubles each single quote so the value stays inside one SQL literal; O'Brien becomes
		/// O''Brien. Null comes back as null, and concatenating it yields an empty literal ''.
		/// </summary>
		private static string Quote(string value)
		{
			if (value == null)
				return null;
			return value.Replace("'", "''");
		}

		/// <summary>
		/// Parses with invariant culture so any SQL value is a plain decimal. "1e3" becomes 1000,
		/// and "1.50" keeps its scale as 1.50. Empty or non-numeric text throws FormatException,
		/// thousands separators such as "1,000" also throw, and null throws ArgumentNullException.
		/// </summary>
		private static string Number(string value)
		{
			decimal number = decimal.Parse(value, NumberStyles.Float, CultureInfo.InvariantCulture);
			return number.ToString(CultureInfo.InvariantCulture);
		}

		public string DDLemployee(string compid)
		{
			string SqlStr;
						
			SqlStr = "select uname,userid from apuser where compid = '"+Quote(compid)+"' and codezo = '05'";
				   
			return SqlStr;
		}
		
		public string getempid(string compid,string custid)
		{
			string sqlStr,empid;
						
			BaseDataProvider dataProvider=DbSelector.GetDbClass();			
			
			empid="";
			// coalesce makes a null empid read as ''.
			sqlStr="Select coalesce(empid,'') from cust where compid = '"+Quote(compid)+"' and custid='"+Quote(custid)+"'";
			
			Npgsql.NpgsqlDataReader dr=(Npgsql.NpgsqlDataReader)dataProvider.GetDataReader(sqlStr);
			
			// If several rows match, the last one read wins. If none match, the method returns "".
			while(dr.Read())
			{
				empid = System.Convert.ToString(dr.GetValue(0));
			}
			dr.Close();

			return empid;
		}

		public string DDLuserotherb(string OtherId)
		{
			string SqlStr;			

			SqlStr = "select othername,code from apcodeb where otherid = '"+Quote(OtherId)+"'";

			return SqlStr;
		}

		public string DDLcust(string querycustid)
		{
			string SqlStr;

			// Matches every customer whose id or short name contains the text. An empty argument
			// gives '%%', which matches any non-null value.
			SqlStr = "select shortname,custid from cust where custid like '%"+Quote(querycustid)+"%' or "+
				" shortname like '%"+Quote(querycustid)+"%' order by custid";

			return SqlStr;
		}

		public string DDLordid(string compid,string custid)
		{
			string SqlStr;
				
			// Three UNION ALL branches, each giving an order id plus an "id(name)" label. The
			// first takes orders from v_inc010301 that still have ncredit > 0. The second takes
			// open pororderh orders with no porexporth row. The third takes open ordh orders with
			// no shiph row. Column names come from the first branch.
			SqlStr = "select distinct(v.ordid) as hid,v.ordid || '(' || coalesce(v.engname,'') || ')' as engname from v_inc010301 v" ;
			SqlStr += " where v.compid = '" + Quote(compid) + "' and v.custid = '" + Quote(custid)+ "' and v.ncredit > 0";
			SqlStr += " union all ";
			SqlStr += "select hid,hid || '(' || engname || ')' as engname from pororderh where closed = '0' and custid = '"+Quote(custid)+"' and " + 
				"(select count(*) from porexporth where compid = pororderh.compid and ordid = pororderh.hid) = 0";
			SqlStr += " union all ";
			SqlStr += "select hid,hid || '(' || ordh12 || ')' as engname from ordh where closed = '0' and " + 
				" custid = '"+Quote(custid)+"' and (select count(*) from shiph where compid = ordh.compid and ordid = ordh.hid) = 0";

			return SqlStr;
		}

		public string DDLordname(string compid,string ordid)
		{
			string SqlStr;
						
			SqlStr="select hid,hid || '(' || coalesce(ordh12,'') || ')' as engname from ordh where compid = '"+Quote(compid)+"' and hid='"+Quote(ordid)+"'";
			
			// The string starts right after the closing quote of the previous literal. That quote
			// already ends the token, so the missing space is harmless.
			SqlStr += "union all ";
			
			SqlStr += "select hid,hid || '(' || coalesce(engname,'') || ')' as engname from pororderh where compid = '"+Quote(compid)+"' and hid='"+Quote(ordid)+"'";

			return SqlStr;
		}
		
		public string DDLmpuid(string compid,string vendid)
		{
			string SqlStr;

			// Looks for the vendor in both vendid1 and vendid2 of minordh, and returns only orders
			// with closed = '0' from each of the three tables.
			SqlStr = "select hid,hid || '(' || coalesce(matid,'') || ')' as engname from minordh where compid = '"+Quote(compid)+"' and (vendid1='"+Quote(vendid)+"' or vendid2 = '"+Quote(vendid)+"') and closed='0'";
			SqlStr += "union all ";

			SqlStr += "select hid,hid as engname from mpumntordh where compid = '"+Quote(compid)+"' and vendid='"+Quote(vendid)+"' and closed='0'";
			SqlStr += "union all ";

			SqlStr += "select hid,hid || '(' || coalesce(meansname,'') || ')' as engname from mpuassord where compid = '"+Quote(compid)+"' and vendid='"+Quote(vendid)+"' and closed='0'";

			return SqlStr;
		}

		public string DDLmpuname(string compid,string ordid)
		{
			string SqlStr;
						
			SqlStr="select hid,hid || '(' || coalesce(matid,'') || ')' as engname from minordh where compid = '"+Quote(compid)+"' and hid='"+Quote(ordid)+"'";
			SqlStr += "union all ";

			SqlStr += "select hid,hid as engname from mpumntordh where compid = '"+Quote(compid)+"' and hid='"+Quote(ordid)+"'";
			SqlStr += "union all ";
			SqlStr += "select hid,hid || '(' || coalesce(meansname,'') || ')' as engname from mpuassord where compid = '"+Quote(compid)+"' and hid='"+Quote(ordid)+"'";
			
			return SqlStr;
		}

		public string DDLvend(string queryvendid)
		{
			string SqlStr;

			SqlStr = "select shortname,vendid from vend where vendid like '%"+Quote(queryvendid)+"%' or "+
				" shortname like '%"+Quote(queryvendid)+"%' order by vendid";

			return SqlStr;
		}
		
		public string DDLcustinempid(string Empid)
		{
			string SqlStr;

			SqlStr = "select custid,shortname from cust where empid = '"+Quote(Empid)+"' order by custid";

			return SqlStr;
		}

		public void Delincorech(string HID,string compid)
		{
			iPgSqlProvider mydb = new iPgSqlProvider();
			string sqlStr;
			
			// Removes the detail tables incorecb and incorecc before the header incorech, each in
			// its own ExecuteSQL call.
			sqlStr = "delete from incorecb where hid = '"+Quote(HID)+"' and incorecb.compid = '"+Quote(compid)+"'";
			mydb.ExecuteSQL(sqlStr);

			sqlStr = "delete from incorecc where hid = '"+Quote(HID)+"' and incorecc.compid = '"+Quote(compid)+"'";
			mydb.ExecuteSQL(sqlStr);
			
			sqlStr = "delete from incorech where hid = '"+Quote(HID)+"' and incorech.compid = '"+Quote(compid)+"'";
			mydb.ExecuteSQL(sqlStr);
			
			mydb.Dispose();
		}

		public void Delincpayh(string HID,string compid)
		{
			iPgSqlProvider mydb = new iPgSqlProvider();
			string sqlStr;
			
			sqlStr = "delete from incpayb where hid = '"+Quote(HID)+"' and compid = '"+Quote(compid)+"'";
			mydb.ExecuteSQL(sqlStr);

			// incorecc is the same detail table that Delincorech clears. Here it is matched by the
			// payment's hid and compid.
			sqlStr = "delete from incorecc where hid = '"+Quote(HID)+"' and incorecc.compid = '"+Quote(compid)+"'";
			mydb.ExecuteSQL(sqlStr);
			
			sqlStr = "delete from incpayh where hid = '"+Quote(HID)+"' and compid = '"+Quote(compid)+"'";
			mydb.ExecuteSQL(sqlStr);

			mydb.Dispose();
		}

		public DataView GetincorecbDataView(string Hid,string compid)
		{
			string sqlStr;
			sqlStr = "select coalesce(incorecb.bodyno,0) as o_bodyno,coalesce(incorecb.scredit,0) as o_scredit,coalesce(incorecb.ncredit,0) as o_ncredit,";
			// With LIMIT 1 and no ORDER BY, any one matching apsetidh row supplies the name. The
			// result is null when incset has no matching row.
			sqlStr += "(select apsetidh.name from apsetidh where apsetidh.hid=incset.hid and apsetidh.compid=incset.compid limit 1) as o_incsetname,";
			sqlStr += "coalesce(incorecb.credit,0) as o_credit,coalesce(incorecb.icddate,'') as o_ddate,coalesce(incorecb.ichid,'') as o_hid,";
			sqlStr += "coalesce(incorecb.icbodyno,0) as o_icbodyno,coalesce(incorecb.incsethid,'') as o_incsethid,coalesce(incorecb.iscash,'0') as o_iscash";
			sqlStr += " from incorecb ";
			sqlStr += " left join incset on incset.compid = incorecb.compid and incset.hid = incorecb.incsethid ";
			sqlStr += " where  incorecb.hid = '"+Quote(Hid)+"' and incorecb.compid = '"+Quote(compid)+"'";				
			return GetDataView(sqlStr);			
		}

		public DataView GetincoreccDataView(string Hid,string compid,string type)
		{
			string sqlStr;
			sqlStr = "select coalesce(incorecc.sethid,'') as sethid,coalesce(incoreset.name,'') as setname,coalesce(incoreset.codeias,'') as codeias,";
			sqlStr += "coalesce(incorecc.amt,0) as amt,coalesce(incorecc.recchkid,'') as recchkid,apcodeb.othername as codeiasname,coalesce(incorecc.memo,'') as memo,coalesce(incorecc.coursebid,'') as coursebid,coalesce(incorecc.bankid,'') as bankid,coalesce(bank.name,'') as name ";
			sqlStr += ",coalesce(incorecc.deptid,'') as deptid,coalesce(dept.name,'') as deptname,coalesce(incorecc.temphid,'') as temphid,coalesce(acttemp.memo,'') as tempname,coalesce(incorecc.codeacf,'') as codeacf,coalesce(u1.othername,'') as acfname ";
			// The type test sits in the join condition, not in WHERE. Detail rows whose set has
			// another type are still returned, with empty setname and codeias.
			sqlStr += " from incorecc left join incoreset on incoreset.compid = incorecc.compid and incoreset.hid = incorecc.sethid and incoreset.type = '"+Quote(type)+"'";
			// codeiasname is not coalesced, so it is null when no IAS code row matches.
			sqlStr += " left join apcodeb on incoreset.codeias = apcodeb.code and apcodeb.otherid = 'IAS' ";
			sqlStr += " left join apcodeb u1 on incorecc.codeacf = u1.code and u1.otherid = 'acf' ";
			sqlStr += " left join bank on incorecc.compid = bank.compid and incorecc.bankid = bank.bankid ";
			sqlStr += " left join dept on incorecc.compid = dept.compid and incorecc.deptid = dept.deptid ";
			sqlStr += " left join acttemp on incorecc.temphid = acttemp.hid  and incorecc.compid = acttemp.compid ";
			sqlStr += " where  incorecc.hid = '"+Quote(Hid)+"' and incorecc.compid = '"+Quote(compid)+"'";
			
			return GetDataView(sqlStr);			
		}

		public string Getcodeinv(string compid)
		{
			string sqlStr,codeinv;
						
			BaseDataProvider dataProvider=DbSelector.GetDbClass();			
			
			codeinv="";
			// A comp row with a null codeinv gives '1'. A missing comp row leaves the method's ""
			// default.
			sqlStr="Select coalesce(codeinv,'1') from comp where compid = '"+Quote(compid)+"'";
			
			Npgsql.NpgsqlDataReader dr=(Npgsql.NpgsqlDataReader)dataProvider.GetDataReader(sqlStr);
			
			while(dr.Read())
			{
				codeinv= System.Convert.ToString(dr.GetValue(0));
			}
			dr.Close();

			return codeinv;
		}

		public DataView GetincpaybDataView(string Hid,string compid)
		{
			string sqlStr;
			sqlStr = "select coalesce(incpayb.bodyno,0) as o_bodyno,coalesce(incpayb.scredit,0) as o_scredit,coalesce(incpayb.ncredit,0) as o_ncredit,";
			sqlStr += "(select apsetidh.name from apsetidh where apsetidh.hid=incset.hid and apsetidh.compid=incset.compid limit 1) as o_incsetname,";
			sqlStr += "coalesce(incpayb.credit,0) as o_credit,coalesce(incpayb.icddate,'') as o_ddate,coalesce(incpayb.ichid,'') as o_hid,coalesce(incpayb.icbodyno,0) as o_icbodyno,coalesce(incpayb.incsethid,'') as o_incsethid";
			sqlStr += " from incpayb ";
			sqlStr += " left join incset on incset.compid = incpayb.compid and incset.hid = incpayb.incsethid ";
			sqlStr += " where  incpayb.hid = '"+Quote(Hid)+"' and incpayb.compid = '"+Quote(compid)+"'";				
			return GetDataView(sqlStr);			
		}

		public DataView GetincorecbIncustidDataView(string Compid,string Custid,string ddate1,string ddate2,string ordid,string totalValue)
		{
			string sqlStr;
			// Calls the set-returning function with mode '2' for a customer. The AS (...) column
			// list gives the record columns their names and types, and totalValue goes in unquoted
			// through Number.
			sqlStr="select * from sp_inc010201('"+Quote(Compid)+"','"+Quote(Custid)+"','"+Quote(ddate1)+"','"+Quote(ddate2)+"','"+Quote(ordid)+"','2',"+Number(totalValue)+") ";
			sqlStr += "as (o_bodyno integer,o_hid varchar,o_icbodyno integer,o_ddate varchar,";
			sqlStr += "o_begdate varchar,o_enddate varchar,o_credit decimal,o_ncredit decimal,"; 
			sqlStr += "o_scredit decimal,o_compute decimal,o_incsetname varchar,";
			sqlStr += "o_incsethid varchar,o_iscash varchar)";
				
			return GetDataView(sqlStr);
		}

		public DataView GetincpaybInvendidDataView(string Compid,string Vendid,string ddate1,string ddate2,string ordid,string totalValue)
		{
			string sqlStr;
			// Uses the same function as the receipt version, with mode '3' and a vendor id in the
			// second argument.
			sqlStr="select * from sp_inc010201('"+Quote(Compid)+"','"+Quote(Vendid)+"','"+Quote(ddate1)+"','"+Quote(ddate2)+"','"+Quote(ordid)+"','3',"+Number(totalValue)+") ";
			sqlStr += "as (o_bodyno integer,o_hid varchar,o_icbodyno integer,o_ddate varchar,"; 
			sqlStr += "o_begdate varchar,o_enddate varchar,o_credit decimal,o_ncredit decimal,"; 
			sqlStr += "o_scredit decimal,o_compute decimal,o_incsetname varchar,";
			sqlStr += "o_incsethid varchar,o_iscash varchar)";
				
			return GetDataView(sqlStr);
		}

		/// <summary>
		/// Header insert is passed in full to the data-process layer, with the panel's controls and
		/// _GID. Insertincpayh does the same.
		/// </summary>
		public void Insertincorech(iPanel panel1,string _GID)
		{
			BaseDataProcess _DbProces = DbSelector.GetDbProcess();
			_DbProces.db_Insert(panel1, _GID);
		}

		public void Insertincpayh(iPanel panel1,string _GID)
		{
			BaseDataProcess _DbProces = DbSelector.GetDbProcess();
			_DbProces.db_Insert(panel1, _GID);
		}
		
		public void Insertincorecb(string compid,string hid,string custid,string credit,string scredit,string ncredit,string ichid,string icbodyno,string createdate,
			string incsethid,string iscash)
		{
			string sqlStr;						
			iPgSqlProvider mydb = new iPgSqlProvider();
			
			sqlStr = "insert into incorecb(compid,hid,custid,ichid,scredit,ncredit,icddate,credit,incsethid,iscash,icbodyno)";
			// Number runs on credit, scredit, ncredit and icbodyno while this text is built. A
			// non-numeric value throws here, before ExecuteSQL, so no row is written.
			sqlStr += " values('"+Quote(compid)+"','"+Quote(hid)+"','"+Quote(custid)+"','"+Quote(ichid)+"',"+Number(scredit)+","+Number(ncredit)+",'"+Quote(createdate)+"',"+Number(credit)+",'"+Quote(incsethid)+"','"+Quote(iscash)+"',"+Number(icbodyno)+")";
			
			mydb.ExecuteSQL(sqlStr);

			mydb.Dispose();
		}

		public void Insertincorecc(string compid,string hid,string sethid,string amt,string recchkid,string bankid,string memo,
			string coursebid,string type,string deptid,string temphid,string codeacf)
		{
			string sqlStr;						
			iPgSqlProvider mydb = new iPgSqlProvider();
			
			sqlStr = "insert into incorecc(compid,hid,sethid,amt,recchkid,bankid,coursebid,type,memo,deptid,temphid,codeacf)";
			// Only amt is bare numeric; every other column goes through Quote as text.
			sqlStr += " values('"+Quote(compid)+"','"+Quote(hid)+"','"+Quote(sethid)+"',"+Number(amt)+",'"+Quote(recchkid)+"','"+Quote(bankid)+"','"+Quote(coursebid)+"','"+Quote(type)+"','"+Quote(memo)+"','"+Quote(deptid)+"','"+Quote(temphid)+"','"+Quote(codeacf)+"')";
			
			mydb.ExecuteSQL(sqlStr);

			mydb.Dispose();
		}

		public void Insertincpayb(string compid,string hid,string vendid,string credit,string scredit,string ncredit,string ichid,string icbodyno,string createdate,
			string incsethid)
		{
			string sqlStr;						
			iPgSqlProvider mydb = new iPgSqlProvider();
			
			sqlStr = "insert into incpayb(compid,hid,vendid,ichid,scredit,ncredit,icddate,credit,incsethid,icbodyno)";
			sqlStr += " values('"+Quote(compid)+"','"+Quote(hid)+"','"+Quote(vendid)+"','"+Quote(ichid)+"',"+Number(scredit)+","+Number(ncredit)+",'"+Quote(createdate)+"',"+Number(credit)+",'"+Quote(incsethid)+"',"+Number(icbodyno)+")";
			
			mydb.ExecuteSQL(sqlStr);

			mydb.Dispose();
		}

		public DataView GetincorechDataView(string compid,string begddate,string endddate,string begcustid,string endcustid,string empid)
		{
			string sqlStr;
			// hpstr is a ready query string, for example hid=R001&compid=C1, for a link to the
			// record.
			sqlStr="Select 'hid=' || incorech.hid || '&compid=' || incorech.compid as hpstr,";
			// If the left join finds no customer, shortname is null, and the || concatenation
			// makes the whole custid column null.
			sqlStr += "incorech.compid,incorech.hid,incorech.ddate,'(' || incorech.custid || ')' || cust.shortname as custid,incorech.total,apuser.uname as precheck";
			sqlStr += " from incorech";
			sqlStr += " left join apuser on incorech.precheck = apuser.userid";
			sqlStr += " left join cust on cust.custid=incorech.custid and cust.compid=incorech.compid";
			sqlStr += " where incorech.compid = '"+Quote(compid)+"' and ";

			// An empty end date gives an open range, ddate >= begddate. Otherwise BETWEEN includes
			// both ends. The comparison is on the stored values as they are.
			if (endddate=="")
				sqlStr += " incorech.ddate >= '"+Quote(begddate) +"' and ";
			else
			sqlStr += " incorech.ddate between '"+Quote(begddate)+"' and '"+Quote(endddate)+"' and";
			
			// coalesce turns a null custid into ''. With begcustid "" and endcustid "", the test
			// '' >= '' keeps every row, including rows with no customer.
			if (endcustid=="")
				sqlStr += " coalesce(incorech.custid,'') >= '"+Quote(begcustid) +"'";
			else
				sqlStr += " coalesce(incorech.custid,'') between '"+Quote(begcustid)+"' and '"+Quote(endcustid)+"'";

			// The employee filter is added only when empid is non-empty.
			if (empid!="")
				sqlStr += " and coalesce(incorech.empid,'') = '"+Quote(empid)+"'";
			
			sqlStr += " order by incorech.hid desc";

			return GetDataView(sqlStr);
		}

		public DataView GetincpayhDataView(string compid,string begddate,string endddate,string begvendid,string endvendid)
		{
			string sqlStr;
			sqlStr="Select 'hid=' || incpayh.hid || '&compid=' || incpayh.compid as hpstr,";
			sqlStr += "incpayh.compid,incpayh.hid,incpayh.ddate,'(' || incpayh.vendid || ')' || vend.shortname as vendid";
			sqlStr += ",incpayh.total,apuser.uname as precheck";
			sqlStr += " from incpayh";
			sqlStr += " left join apuser on incpayh.precheck = apuser.userid";
			sqlStr += " left join vend on vend.vendid=incpayh.vendid and vend.compid=incpayh.compid";
			sqlStr += " where incpayh.compid = '"+Quote(compid)+"' and ";

			if (endddate=="")
				sqlStr += " incpayh.ddate >= '"+Quote(begddate) +"' and ";
			else
				sqlStr += " incpayh.ddate between '"+Quote(begddate)+"' and '"+Quote(endddate)+"' and";
			
			// Same vendor range rule as the customer range in GetincorechDataView. There is no
			// employee filter here.
			if (endvendid=="")
				sqlStr += " coalesce(incpayh.vendid,'') >= '"+Quote(begvendid) +"'";
			else
				sqlStr += " coalesce(incpayh.vendid,'') between '"+Quote(begvendid)+"' and '"+Quote(endvendid)+"'";

			sqlStr += " order by incpayh.hid desc";

			return GetDataView(sqlStr);
		}

		public string GetAllsethid(string compid,string type)
		{
			string sqlStr,str;
						
			BaseDataProvider dataProvider=DbSelector.GetDbClass();			
			
			str="";
			sqlStr="Select coalesce(incoreset.hid,'') as sethid,coalesce(incoreset.name,'') as setname,coalesce(incoreset.codeias,'') as codeias,apcodeb.othername as codeiasname ";
			sqlStr += " from incoreset left join apcodeb on incoreset.codeias = apcodeb.code and apcodeb.otherid = 'IAS' ";
			sqlStr += "where incoreset.compid='"+Quote(compid)+"' and type = '"+Quote(type)+"'";
			
			Npgsql.NpgsqlDataReader dr=(Npgsql.NpgsqlDataReader)dataProvider.GetDataReader(sqlStr);
			
			while(dr.Read())
			{
				// Each row becomes its four columns joined by "@@@", followed by a comma. For
				// example, A1@@@Cash@@@01@@@Bank, and the result always ends with a trailing
				// comma. With no rows the method returns "". A null codeiasname becomes "".
				str = str+System.Convert.ToString(dr.GetValue(0))+"@@@"+System.Convert.ToString(dr.GetValue(1)) +"@@@"+System.Convert.ToString(dr.GetValue(2)) +"@@@"+System.Convert.ToString(dr.GetValue(3))+",";
			}
			dr.Close();

			return str;
		}

		private DataView GetDataView(string sqlstr)
		{
			// Helper that all DataView methods share. It opens a provider for one query.
			iPgSqlProvider mydb = new iPgSqlProvider();
			try
			{
				return mydb.GetDataView(sqlstr); 
			}
			catch(Exception e)
			{
				throw e;
			}
			finally
			{
				// Runs whether the query succeeds or throws, so the provider is disposed after the
				// view is handed back, and also on failure.
				mydb.Dispose();
			}			
		}
	}
}
