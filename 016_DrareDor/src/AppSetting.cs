/*
 * Maps rows of a store's AppSetting table to AppSetting objects and back. Query pastes the
 * caller's where text and a sort column into a SELECT and copies each row into a new AppSetting.
 * Update, Insert and Remove each build a command, take all its values from AddParameters and hand
 * it to Execute. The five key fields choose the row for Update and Remove. The connection string
 * is decrypted once in the constructor, and every Query or Execute opens its own DBDML on it and
 * closes it afterwards.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace DrareDor
{
    /// <summary>
    /// One row of the store's AppSetting table. A setting is identified by Name, Category, Owner,
    /// Source and SeqNo.
    /// </summary>
    public class AppSetting
    {
        /// <summary>
        /// Query puts the member's name straight after ORDER BY, so each member must also be a
        /// column of AppSetting; SortItem.SeqNo gives "ORDER BY SeqNo".
        /// </summary>
        public enum SortItem
        {
            Name,
            Category,
            Owner,
            Source,
            SeqNo,
            DateStamp
        }

        public string Name = "";
        public string Category = "";
        public string Owner = "";
        public string Source = "";
        public int SeqNo;
        public string Value = "";
        /// <summary>
        /// Taken when the object is made, not when it is saved: Update and Insert write whatever
        /// time it holds at that point.
        /// </summary>
        public DateTime DateStamp = DateTime.Now;
        public DateTime StartDate = DateTime.Now;
        public DateTime EndDate = DateTime.MaxValue;
        /// <summary>
        /// Unlike the text fields above, these start as null, which AddParameters writes to the
        /// column as NULL.
        /// </summary>
        public string Argument0, Argument1, Argument2, Argument3, Argument4,
                      Argument5, Argument6, Argument7, Argument8, Argument9;
    }

    public class AppSettingCollection : List<AppSetting>
    {
    }

    /// <summary>
    /// Reads and writes the AppSetting table of a store's database. The connection string comes
    /// encrypted, as StoreEntity keeps it.
    /// </summary>
    public class AppSettingManager
    {
        /// <summary>
        /// Query reads columns by name, so this order matters only to Insert, whose VALUES list
        /// follows it one for one.
        /// </summary>
        private const string Columns = "Name, Category, Owner, Source, SeqNo, Value, DateStamp, StartDate, EndDate, " +
            "Argument0, Argument1, Argument2, Argument3, Argument4, Argument5, Argument6, Argument7, Argument8, Argument9";
        /// <summary>
        /// The five fields that name one setting; their @ parameters come from AddParameters.
        /// </summary>
        private const string KeyCondition = "(Name = @Name) AND (Category = @Category) AND (Owner = @Owner) AND (Source = @Source) AND (SeqNo = @SeqNo)";
        private string _ConnectionString;
        private string _UserName;

        public AppSettingManager(string EncryptedConnectionString, string UserName)
        {
            _ConnectionString = DorviRix.SSOBASE.Security.DecryptText(EncryptedConnectionString);
            _UserName = UserName;
        }

        /// <summary>
        /// WhereClause is empty or starts with WHERE.
        /// </summary>
        public AppSettingCollection Query(string WhereClause, AppSetting.SortItem OrderBy)
        {
            AppSettingCollection list = new AppSettingCollection();
            DBDML DML = new DBDML(_ConnectionString);
            // WhereClause goes in as it is: with "" and SortItem.Name the command reads the whole
            // table ordered by Name.
            SqlDataReader DR = DML.Query(new SqlCommand("SELECT " + Columns + " FROM AppSetting " + WhereClause + " ORDER BY " + OrderBy.ToString()));
            while (DR.Read())
            {
                AppSetting s = new AppSetting();
                // string.Format turns a NULL column (DBNull) into "", so text fields and arguments
                // are never null after a read.
                s.Name = string.Format("{0}", DR["Name"]);
                s.Category = string.Format("{0}", DR["Category"]);
                s.Owner = string.Format("{0}", DR["Owner"]);
                s.Source = string.Format("{0}", DR["Source"]);
                // Convert throws InvalidCastException on DBNull, so a NULL SeqNo or date column
                // ends the whole Query.
                s.SeqNo = Convert.ToInt32(DR["SeqNo"]);
                s.Value = string.Format("{0}", DR["Value"]);
                s.DateStamp = Convert.ToDateTime(DR["DateStamp"]);
                s.StartDate = Convert.ToDateTime(DR["StartDate"]);
                s.EndDate = Convert.ToDateTime(DR["EndDate"]);
                s.Argument0 = string.Format("{0}", DR["Argument0"]);
                s.Argument1 = string.Format("{0}", DR["Argument1"]);
                s.Argument2 = string.Format("{0}", DR["Argument2"]);
                s.Argument3 = string.Format("{0}", DR["Argument3"]);
                s.Argument4 = string.Format("{0}", DR["Argument4"]);
                s.Argument5 = string.Format("{0}", DR["Argument5"]);
                s.Argument6 = string.Format("{0}", DR["Argument6"]);
                s.Argument7 = string.Format("{0}", DR["Argument7"]);
                s.Argument8 = string.Format("{0}", DR["Argument8"]);
                s.Argument9 = string.Format("{0}", DR["Argument9"]);
                list.Add(s);
            }
            DML.Close();
            return list;
        }

        /// <summary>
        /// False when no row has the setting's key.
        /// </summary>
        public bool Update(AppSetting MySetting)
        {
            SqlCommand Command = new SqlCommand("UPDATE AppSetting SET Value = @Value, DateStamp = @DateStamp, " +
                "StartDate = @StartDate, EndDate = @EndDate, Argument0 = @Argument0, Argument1 = @Argument1, " +
                "Argument2 = @Argument2, Argument3 = @Argument3, Argument4 = @Argument4, Argument5 = @Argument5, " +
                "Argument6 = @Argument6, Argument7 = @Argument7, Argument8 = @Argument8, Argument9 = @Argument9 " +
                "WHERE " + KeyCondition);
            AddParameters(Command, MySetting);
            // Execute gives the affected row count: a key that matches no row gives 0 and so
            // false.
            return Execute(Command) > 0;
        }

        public AppSetting Insert(AppSetting MySetting)
        {
            SqlCommand Command = new SqlCommand("INSERT INTO AppSetting (" + Columns + ") VALUES (@Name, @Category, @Owner, " +
                "@Source, @SeqNo, @Value, @DateStamp, @StartDate, @EndDate, @Argument0, @Argument1, @Argument2, " +
                "@Argument3, @Argument4, @Argument5, @Argument6, @Argument7, @Argument8, @Argument9)");
            AddParameters(Command, MySetting);
            Execute(Command);
            // Nothing is read back: the caller's own object returns unchanged.
            return MySetting;
        }

        public void Remove(AppSetting MySetting)
        {
            SqlCommand Command = new SqlCommand("DELETE FROM AppSetting WHERE " + KeyCondition);
            AddParameters(Command, MySetting);
            // The affected row count is dropped, so removing a setting that is not there passes
            // silently.
            Execute(Command);
        }

        private int Execute(SqlCommand Command)
        {
            DBDML DML = new DBDML(_ConnectionString);
            int rows = DML.Execute(Command);
            DML.Close();
            return rows;
        }

        private static void AddParameters(SqlCommand Command, AppSetting s)
        {
            // Every command gets all nineteen values, even Remove's DELETE, which uses only the
            // five key ones; SqlClient matches a name without the @ to @Name in the text.
            Command.Parameters.Add(new SqlParameter("Name", s.Name));
            Command.Parameters.Add(new SqlParameter("Category", s.Category));
            Command.Parameters.Add(new SqlParameter("Owner", s.Owner));
            Command.Parameters.Add(new SqlParameter("Source", s.Source));
            Command.Parameters.Add(new SqlParameter("SeqNo", s.SeqNo));
            // The cast gives ?? an object on both sides, so a null Value is sent as DBNull and
            // stored as NULL.
            Command.Parameters.Add(new SqlParameter("Value", (object)s.Value ?? DBNull.Value));
            Command.Parameters.Add(new SqlParameter("DateStamp", s.DateStamp));
            Command.Parameters.Add(new SqlParameter("StartDate", s.StartDate));
            Command.Parameters.Add(new SqlParameter("EndDate", s.EndDate));
            // Held in an array so the loop can name each by its index: i = 3 pairs "Argument3"
            // with s.Argument3.
            string[] args = { s.Argument0, s.Argument1, s.Argument2, s.Argument3, s.Argument4,
                              s.Argument5, s.Argument6, s.Argument7, s.Argument8, s.Argument9 };
            for (int i = 0; i < args.Length; i++)
                Command.Parameters.Add(new SqlParameter("Argument" + i, (object)args[i] ?? DBNull.Value));
        }
    }
}
