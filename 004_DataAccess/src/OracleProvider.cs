/*
 * Runs SQL through an OracleClient connection that is built at construction, with one command and
 * one adapter created lazily and shared by all later calls. Each method points the shared command
 * at its SQL text, opens the connection when it is closed, runs the work and closes the connection
 * in finally. GetDataReader instead leaves closing to its reader. RunSqlTransaction runs a list of
 * statements on that command inside one transaction and commits only if all of them succeed.
 */
using System;
using System.Data;
using System.Collections;
using System.Data.OracleClient;
using DataAccess;
namespace DataAccess
{
	/// <summary>
	/// Oracle数据提供者的程序集
	/// 一般情况下我们不加密数据库连接参数
	/// </summary>
	public class OracleProvider
	{
		//连接对象
		private OracleConnection cn;

		//命令对象
		private OracleCommand cmd;

		//读取用的对象
		private OracleDataAdapter sda;

		public OracleProvider()
		{
			cn=new OracleConnection(SystemSettings.getConnectString);
		}
		public OracleProvider(string ConnectString)
		{
			cn=new OracleConnection(ConnectString);
		}
		public OracleConnection getConnection()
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

		/// <summary>
		/// 通过数据适配器将数据库表数据读取到一个内存中的DataTable
		/// </summary>
		/// <param name="sqlstr"></param>
		/// <returns></returns>
		public DataTable GetDataTable(string sqlstr)
		{
			DataTable dt=new DataTable();
			try
			{
				OracleDataAdapter _sda=GetDataAdapter(sqlstr);
				_sda.Fill(dt);
				return dt;				
			}
			catch(OracleException e)
			{
				throw e;
			}
			finally
			{
				disCounect();
			}
		}
		/// <summary>
		/// 获得表结构
		/// </summary>
		/// <param name="tbName"></param>
		/// <returns></returns>
		public DataTable GetDataTableSchemaOnly(string tbName)
		{
			DataTable dt=new DataTable();
			try
			{
				// For tbName Orders the text is select * from Orders where 1=0, which matches no
				// rows, so FillSchema reads column names, types and key information without
				// fetching any data.
				OracleDataAdapter _sda=GetDataAdapter("select * from " +tbName+ " where 1=0");
				_sda.FillSchema(dt,SchemaType.Source);
				return dt;				
			}
			catch(OracleException e)
			{
				throw e;
			}
			finally
			{
				disCounect();
			}
		}
		/// <summary>
		/// Creates the single command bound to cn on the first call. Every later call returns that
		/// same object, so text set through one caller is seen by all the others.
		/// </summary>
		public OracleCommand GetCommand()
		{
			if( cmd == null )
			{
				cmd=new OracleCommand();
				cmd.Connection=this.cn;
			}
			return cmd;
		}
		public OracleCommand GetCommand(string sqlstr)
		{
			GetCommand();
			// Overwriting CommandText also changes any command object handed out earlier, since it
			// is the same instance.
			cmd.CommandText=sqlstr;
			return cmd;
		}
		//获得数据适配器
		public OracleDataAdapter GetDataAdapter(string sqlstr)
		{
			return GetDataAdapter(GetCommand(sqlstr));
		}
		/// <summary>
		/// 获得数据适配器
		/// </summary>
		/// <param name="_Cmd"></param>
		/// <returns></returns>
		public OracleDataAdapter GetDataAdapter(OracleCommand _Cmd)
		{
			// The adapter is created once and runs the command passed on each call.
			if( sda == null )
				sda=new OracleDataAdapter(_Cmd);
			else
				sda.SelectCommand=_Cmd;
			return sda;
		}

		/// <summary>
		/// 通过数据库执行查询返回数据读取器(单向读取)
		/// ExecuteReader(CommandBehavior.CloseConnection)参数   -- 关闭数据库连接
		/// 带有关不数据库连接功能的通过数据库执行查询
		/// </summary>
		/// <param name="sqlstr"></param>
		/// <returns></returns>
		public OracleDataReader GetDataReader(string sqlstr)
		{
			GetCommand(sqlstr);
			Open();
			// Other calls on this instance must wait until the reader is closed, because the
			// reader still uses the shared command and the open connection.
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

		/// <summary>
		/// 通过数据库执行普通的SQL语句
		/// </summary>
		/// <param name="Sqlstr"></param>
		/// <returns></returns>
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
			catch(OracleException e)
			{
				throw e;
			} 
			finally
			{
				disCounect();
			}

		}

		/// <summary>
		/// 批量执行SQL语句
		/// 异常处理包含在一个事务当中
		/// </summary>
		/// <param name="SqlArrayList"></param>
		public void RunSqlTransaction(ArrayList SqlArrayList)
		{
			Open();
			OracleTransaction Sql_Tran=cn.BeginTransaction();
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
				// Rollback undoes every statement already run in the loop, and then the exception
				// is thrown on to the caller.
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
