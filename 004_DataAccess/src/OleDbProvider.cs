/*
 * Wraps one OLE DB connection together with a single command and a single data adapter, both
 * created on first use and reused by every later call on the instance. The query and execute
 * methods set the shared command's text, open the connection or let Fill open it, run the work and
 * close the connection again in a finally block. GetDataReader instead leaves the connection open
 * and ties its closing to the returned reader. Because the command and adapter are shared, one
 * instance runs one operation at a time.
 */
using System;
using System.Data;
using System.Collections;
using System.Data.OleDb;
using DataAccess;
namespace DataAccess
{
	/// <summary>
	/// OleDb数据提供者的程序集
	/// 一般情况下我们不加密数据库连接参数
	/// </summary>
	public class OleDbProvider
	{
		//连接对象
		private OleDbConnection cn;

		//命令对象
		private OleDbCommand cmd;

		//读取用的对象
		private OleDbDataAdapter sda;

		public OleDbProvider()
		{
			// The connection string comes from the connectstring setting in SystemSettings.xml,
			// which is read from disk when this constructor runs.
			cn=new OleDbConnection(SystemSettings.getConnectString);
		}
		public OleDbProvider(string ConnectString)
		{
			cn=new OleDbConnection(ConnectString);
		}
		public OleDbConnection getConnection()
		{
			return cn;
		}
		//关闭连接
		public void disCounect()
		{			
			if( cn.State==ConnectionState.Open )
			{
				cn.Close();
			}
		}

		//重新打开连接
		public void Open()
		{
			if( cn.State==ConnectionState.Closed )
				cn.Open();
		}

		//获得DataTable 
		public DataTable GetDataTable(string sqlstr)
		{
			DataTable dt=new DataTable();
			try
			{
				OleDbDataAdapter _sda=GetDataAdapter(sqlstr);
				// Fill opens a closed connection itself and closes it again, so the finally block
				// only matters when the connection was already open.
				_sda.Fill(dt);
				return dt;				
			}
			catch(OleDbException e)
			{
				throw e;
			}
			finally
			{
				disCounect();
			}
		}
		public DataTable GetDataTableSchemaOnly(string tbName)
		{
			DataTable dt=new DataTable();
			try
			{
				OleDbDataAdapter _sda=GetDataAdapter("select * from " +tbName+ " where 1=0");
				_sda.FillSchema(dt,SchemaType.Source);
				return dt;				
			}
			catch(OleDbException e)
			{
				throw e;
			}
			finally
			{
				disCounect();
			}
		}
		//取得命令
		public OleDbCommand GetCommand()
		{
			if( cmd == null )
			{
				cmd=new OleDbCommand();
				cmd.Connection=this.cn;
			}
			return cmd;
		}
		public OleDbCommand GetCommand(string sqlstr)
		{
			GetCommand();
			cmd.CommandText=sqlstr;
			return cmd;
		}
		//获得数据适配器
		public OleDbDataAdapter GetDataAdapter(string sqlstr)
		{
			return GetDataAdapter(GetCommand(sqlstr));
		}
		public OleDbDataAdapter GetDataAdapter(OleDbCommand _Cmd)
		{
			// The adapter is created once and runs the command passed on each call.
			if( sda == null )
				sda=new OleDbDataAdapter(_Cmd);
			else
				sda.SelectCommand=_Cmd;
			return sda;
		}

		//获得DataReader
		public OleDbDataReader GetDataReader(string sqlstr)
		{
			GetCommand(sqlstr);
			Open();
			return cmd.ExecuteReader(CommandBehavior.CloseConnection);
		}

		//返回查询的第一个值
		public object ExecuteScalar(string sqlstr)
		{
			try
			{
				GetCommand(sqlstr);
				Open();
				return cmd.ExecuteScalar();				     
			}
			catch(Exception e)
			{
				throw e;
			}
			finally
			{
				disCounect();
			}
		}

		//执行SQL
		public int ExecuteSQL(string Sqlstr)
		{
			int rct=0;
			GetCommand(Sqlstr);
			try
			{
				Open();
				rct=cmd.ExecuteNonQuery();
				return rct;
			}
			catch(OleDbException e)
			{
				throw e;
			} 
			finally
			{
				disCounect();
			}
		}
		public void RunSqlTransaction(ArrayList SqlArrayList)
		{
			Open();
			OleDbTransaction Sql_Tran=cn.BeginTransaction();

			GetCommand();
			
			cmd.Transaction=Sql_Tran;
			try
			{
				// An empty list commits a transaction with no statements. A list item that is not
				// a string throws inside the foreach and is rolled back like a failed statement.
				foreach(string SqlStr in SqlArrayList)
				{
					cmd.CommandText=SqlStr;
					cmd.ExecuteNonQuery();
				}
				Sql_Tran.Commit();

			}
			catch(Exception e)
			{
				Sql_Tran.Rollback();
				throw e;
			}
			finally
			{
				disCounect();
			}
		}
	}
}
