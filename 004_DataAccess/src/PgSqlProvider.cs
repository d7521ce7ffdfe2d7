/*
 * Runs SQL against PostgreSQL through Npgsql, holding one connection plus one command and one
 * adapter that are created on first use and shared by all later calls. Each method sets the shared
 * command's text, opens the connection if it is closed, runs the work and closes the connection in
 * finally. The exception is GetDataReader, whose reader closes the connection instead. Statements
 * arrive as finished SQL strings.
 */
using System;
using System.Data;
using System.Collections;
using System.Data.OracleClient;
using Npgsql;
namespace DataAccess
{
	/// <summary>
	/// PostgreSQL数据提供者的程序集
	/// 一般情况下我们不加密数据库连接参数
	/// </summary>
	public class PgSqlProvider
	{
		//连接对象
		private NpgsqlConnection cn;

		//命令对象
		private NpgsqlCommand cmd;

		//读取用的对象
		private NpgsqlDataAdapter sda;

		public PgSqlProvider()
		{
			// The parameterless constructor reads the connectstring setting from
			// SystemSettings.xml at construction, so that file must be loadable at that moment.
			cn=new NpgsqlConnection(SystemSettings.getConnectString);
		}
		public PgSqlProvider(string ConnectString)
		{
			cn=new NpgsqlConnection(ConnectString);
		}
		public NpgsqlConnection getConnection()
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
				NpgsqlDataAdapter _sda=GetDataAdapter(sqlstr);
				// Fill opens the connection when it finds it closed and closes it afterwards. The
				// disCounect call in finally covers a connection left open by an earlier Open
				// call.
				_sda.Fill(dt);
				return dt;				
			}
			catch(NpgsqlException e)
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
				NpgsqlDataAdapter _sda=GetDataAdapter("select * from " +tbName+ " where 1=0");
                // The 1=0 condition matches no rows, so only the column layout is read. With
                // SchemaType.Source, column names and types come from the database without any
                // table mappings applied.
                _sda.FillSchema(dt,SchemaType.Source);
				return dt;				
			}
			catch(NpgsqlException e)
			{
				throw e;
			}
			finally
			{
				disCounect();
			}
		}
		public NpgsqlCommand GetCommand()
		{
			if( cmd == null )
			{
				cmd=new NpgsqlCommand();
				cmd.Connection=this.cn;
			}
			return cmd;
		}
		public NpgsqlCommand GetCommand(string sqlstr)
		{
			GetCommand();
			// Setting the text on the shared command also changes it for any reference handed out
			// earlier.
			cmd.CommandText=sqlstr;
			return cmd;
		}
		//获得数据适配器
		public NpgsqlDataAdapter GetDataAdapter(string sqlstr)
		{
			return GetDataAdapter(GetCommand(sqlstr));
		}
		/// <summary>
		/// 获得数据适配器
		/// </summary>
		/// <param name="_Cmd"></param>
		/// <returns></returns>
		public NpgsqlDataAdapter GetDataAdapter(NpgsqlCommand _Cmd)
		{
			// The adapter is created once and runs the command passed on each call.
			if( sda == null )
				sda=new NpgsqlDataAdapter(_Cmd);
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
		public NpgsqlDataReader GetDataReader(string sqlstr)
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
			catch(NpgsqlException e)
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
			// BeginTransaction needs an open connection, which is why Open runs first. The
			// transaction stays on cn until it is committed or rolled back.
			NpgsqlTransaction Sql_Tran=cn.BeginTransaction();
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
				// On any failure, including a list item that is not a string, Rollback undoes the
				// statements already run before the exception goes on.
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
