/*
 * Provides SQL Server access through System.Data.SqlClient over one connection, with a command and
 * an adapter created on first use and kept for the life of the instance. Every call reuses that
 * command, replacing its text, and closes the connection in a finally block once done.
 * GetDataReader is the exception: it hands closing to the returned reader. RunSqlTransaction
 * executes a list of statements in one transaction, committing after the last one and rolling back
 * on the first failure.
 */
using System;
using System.Data;
using System.Collections;
using System.Data.SqlClient;
using DataAccess;
namespace DataAccess
{
	/// <summary>
	/// Sql数据提供者的程序集
	/// 一般情况下我们不加密数据库连接参数
	/// </summary>
	public class SqlProvider
	{
		//连接对象
		private SqlConnection cn;

		//命令对象
		private SqlCommand cmd;

		//读取用的对象
		private SqlDataAdapter sda;

		public SqlProvider()
		{
			// Uses the connectstring value from SystemSettings.xml, which is read when this
			// constructor runs.
			cn=new SqlConnection(SystemSettings.getConnectString);
		}

		public SqlProvider(string ConnectString)
		{
			cn=new SqlConnection(ConnectString);
		}

		public SqlConnection getConnection()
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
				SqlDataAdapter _sda=GetDataAdapter(sqlstr);
				_sda.Fill(dt);
				return dt;				
			}
			catch(SqlException e)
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
				SqlDataAdapter _sda=GetDataAdapter("select * from " +tbName+ " where 1=0");
				// FillSchema on a query that matches no rows gives an empty table whose columns,
				// types and key information mirror the table's definition.
				_sda.FillSchema(dt,SchemaType.Source);
				return dt;				
			}
			catch(SqlException e)
			{
				throw e;
			}
			finally
			{
				disCounect();
			}
		}
		//取得命令
		public SqlCommand GetCommand()
		{
			if( cmd == null )
			{
				cmd=new SqlCommand();
				cmd.Connection=this.cn;
			}
			return cmd;
		}
		public SqlCommand GetCommand(string sqlstr)
		{
			GetCommand();
			cmd.CommandText=sqlstr;
			return cmd;
		}
		//获得数据适配器
		public SqlDataAdapter GetDataAdapter(string sqlstr)
		{
			return GetDataAdapter(GetCommand(sqlstr));
		}
		public SqlDataAdapter GetDataAdapter(SqlCommand _Cmd)
		{
			// The adapter is created once and runs the command passed on each call.
			if( sda == null )
				sda=new SqlDataAdapter(_Cmd);
			else
				sda.SelectCommand=_Cmd;
			return sda;
		}

		//获得DataReader
		public SqlDataReader GetDataReader(string sqlstr)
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
				// ExecuteNonQuery returns the rows affected, for example 3 for an update touching
				// three rows, and -1 for statements that change no rows, such as DDL.
				rct=cmd.ExecuteNonQuery();
				return rct;
			}
			catch(SqlException e)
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
			// BeginTransaction requires an open connection, hence the Open call before it.
			SqlTransaction Sql_Tran=cn.BeginTransaction();

			GetCommand();
			
			cmd.Transaction=Sql_Tran;
			try
			{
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
