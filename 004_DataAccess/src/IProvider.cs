/*
 * Declares an abstract contract for a database provider. A provider hands out its connection,
 * opens and closes it, and builds commands and adapters. It also reads a query into a DataTable or
 * a reader, runs one statement for its affected row count, and runs a list of statements inside
 * one transaction.
 */
using System.Data;
using System.Collections;
namespace DataAccess
{
	/// <summary>
	/// 数据处理提供者的抽象类
	/// </summary>
	public abstract class iProvider
	{
		protected iProvider()
		{
			
		}

		//返回连接对象
		public abstract IDbConnection getConnection();

		//关闭连接;
		public abstract void disCounect();

		public abstract void Open();
		
		//返回一个DataTable
		public abstract DataTable GetDataTable(string sqlstr);
		
		//返回一个命令对象
		public abstract IDbCommand GetCommand();

		//返回一个命令对象
		public abstract IDbCommand GetCommand(string sqlstr);

		//返回Dataaadapter对象
		public abstract IDataAdapter GetDataAdapter(string sqlstr);

		//返回Dataaadapter对象
		public abstract IDataAdapter GetDataAdapter(IDbCommand _Cmd);

		//返回一个IDataReader对象
		public abstract IDataReader GetDataReader(string sqlstr);

		//数据库执行SQL返回影响行数
		public abstract int ExecuteSQL(string Sqlstr);

		//带事务的执行SQL
		public abstract void RunSqlTransaction(ArrayList SqlArrayList);
	}
}
