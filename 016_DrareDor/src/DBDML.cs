using System.Data;
using System.Data.SqlClient;

namespace DrareDor
{
    /// <summary>
    /// One SQL Server connection for a series of commands. Query returns an open reader; the next
    /// Query or Execute closes the reader before it runs, and Close closes the connection.
    /// </summary>
    public class DBDML
    {
        private SqlConnection _Connection;
        private SqlDataReader _Reader;

        public DBDML(string ConnectionString)
        {
            _Connection = new SqlConnection(ConnectionString);
        }

        public string ConnectionString
        {
            get { return _Connection.ConnectionString; }
        }

        public SqlDataReader Query(SqlCommand Command)
        {
            Prepare(Command);
            _Reader = Command.ExecuteReader();
            return _Reader;
        }

        public int Execute(SqlCommand Command)
        {
            Prepare(Command);
            return Command.ExecuteNonQuery();
        }

        public void Close()
        {
            if (_Reader != null && !_Reader.IsClosed) _Reader.Close();
            if (_Connection.State != ConnectionState.Closed) _Connection.Close();
        }

        private void Prepare(SqlCommand Command)
        {
            if (_Reader != null && !_Reader.IsClosed) _Reader.Close();
            if (_Connection.State == ConnectionState.Closed) _Connection.Open();
            Command.Connection = _Connection;
        }
    }
}
