/*
 * Looks up a store account for one application system, logs a user in against it, and then serves
 * that store's settings and FTP paths. Exist is the entry point: it resolves the application code
 * and the store in the database named by the "SelmeLia" connection string, fills a StoreEntity
 * with request details and writes a visit record. Login must come next; it builds a store
 * connection string from mbrSetting, tries that database first and the store account view second,
 * and records each attempt in usrLogbook with a try counter that drives a 0.05-day lockout. Every
 * setting and FTP member throws until IsLogon is true.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Configuration;
using System.Web.UI;
using Security = DorviRix.SSOBASE.Security;

namespace DrareDor
{
    public class StoreEntity
    {
        /// <summary>
        /// Request details copied from the page in Exist; Login passes them on to every usrLogbook
        /// write.
        /// </summary>
        private string _UrlOriginalString;
        private string _UserHostAddress;
        private string _ServerMachineName;
        private string _Authority;

        /// <summary>
        /// Set by a successful Login: 32 hex digits with no hyphens on the user path, hyphenated
        /// GUID form on the store-account path.
        /// </summary>
        private string _LogonID;
        /// <summary>
        /// Store account ID read in ReadData; used as Account when reading mbrSetting and when
        /// checking or writing login records.
        /// </summary>
        private int _ID;
        private DrareDor.MemberType _MemberType;
        private string _Name;
        private string _UserName;
        private string _HomePage;
        private string _MemberTitle;
        private System.DateTime _StartDate;
        private System.DateTime _EndDate;
        private System.DateTime _ExpirationDate;
        private System.DateTime _AlarmDate;
        /// <summary>
        /// Copied from the reader in ReadData; the setters below can change these later without
        /// touching the database.
        /// </summary>
        private int _MemberLevel;
        private bool _IsOriginal;
        private int _Status;
        private string _AppSysCode;
        /// <summary>
        /// ID of the AppSystem row whose Name equals AppSysCode; Login's role query checks it
        /// against usrRolePower.Program.
        /// </summary>
        private int _AppSysID;
        /// <summary>
        /// Filled only when the user account query in Login finds a row; the store-account login
        /// path leaves it unchanged.
        /// </summary>
        private int _UserID;
        /// <summary>
        /// ReadData sets this to true once it has copied a row; Exist throws when it is still
        /// false.
        /// </summary>
        private bool _IsExist = false;
        private bool _IsLogon = false;
        /// <summary>
        /// Filled by Sub_GetMemberSetting with the Security.EncryptText output of the built
        /// connection string; Login passes it through DecryptText, while the setting methods hand
        /// it to AppSettingManager unchanged.
        /// </summary>
        private string _LocalDatabase = "";
        /// <summary>
        /// True when the appSettings key "Just" exists, whatever its value; set in Exist.
        /// </summary>
        private bool _Registry = false;

        /// <summary>
        /// An instance made here has IsExist and IsLogon false and no application or request data,
        /// so Login and the guarded methods need an instance from Exist.
        /// </summary>
        public StoreEntity() { }
        #region "Store Exist"
        /// <summary>
        /// Expects the reader to be on a row already; it does not call Read first.
        /// </summary>
        internal StoreEntity(IDataReader DR)
        {
            ReadData(DR, false);
        }
        internal StoreEntity(IDataReader DR, bool Read)
        {
            ReadData(DR, Read);
        }

        /// <summary>
        /// With Read true the reader is advanced first, and when there is no row the method returns
        /// early, leaving every field at its default and IsExist false. Text columns go through
        /// string.Format("{0}", ...), so a DBNull becomes an empty string, while Convert.ToInt32,
        /// ToDateTime and ToBoolean throw on DBNull, so ID, the four dates, MemberLevel, IsOriginal
        /// and Status must hold values.
        /// </summary>
        private void ReadData(IDataReader DR, bool Read)
        {
            if (Read)
            {
                if (!DR.Read()) return;
            }
            _ID = Convert.ToInt32(DR["ID"]); ;
            _Name = string.Format("{0}", DR["Name"]); ;
            _HomePage = string.Format("{0}", DR["HomePage"]);
            _MemberTitle = string.Format("{0}", DR["MemberTitle"]);
            _StartDate = Convert.ToDateTime(DR["StartDate"]);
            _EndDate = Convert.ToDateTime(DR["EndDate"]);
            _ExpirationDate = Convert.ToDateTime(DR["ExpirationDate"]);
            _AlarmDate = Convert.ToDateTime(DR["AlarmDate"]);
            _MemberLevel = Convert.ToInt32(DR["MemberLevel"]);
            _IsOriginal = Convert.ToBoolean(DR["IsOriginal"]);
            _Status = Convert.ToInt32(DR["Status"]);
            _IsExist = true;
        }
        /// <summary>
        /// The two queries run in order: the AppSystem lookup must succeed before the store query,
        /// because its ID is kept in AppSysID. The store row must also appear in
        /// vwMembers_mbrApplicationWithStatus for this system name, so a store that exists but is
        /// not linked to the system throws the same way as a missing one. Each null or empty
        /// argument throws before any database work.
        /// </summary>
        public static StoreEntity Exist(string StoreID, string AppSysCode, Page webPage)
        {
            if ((StoreID == null) || (StoreID == ""))
                throw new Exception("StoreID 不可以是NULL或是空白!");
            if ((AppSysCode == null) || (AppSysCode == ""))
                throw new Exception("AppSysCode 不可以是NULL或是空白!");
            if (webPage == null)
                throw new Exception("webPage 不可以是NULL!");
            DBDML DML = new DBDML(ConfigurationManager.ConnectionStrings["SelmeLia"].ConnectionString);
            int AppSysID=0;
            SqlCommand Command;
            string strSQL;
            SqlDataReader DR;
            strSQL = "SELECT ID, Name, Title, Category, SeqNo, Description, ImageUrl, WebSite, Status, PostDate, OffDate " +
                "FROM AppSystem " +
                "WHERE (Name = @AppSysCode)";
            Command = new SqlCommand(strSQL);
            Command.Parameters.Add(new SqlParameter("AppSysCode", AppSysCode));
            DR = DML.Query(Command);
            // Only the first matching AppSystem row is used; no row stops Exist with an exception.
            if (DR.Read())
            {
                AppSysID = Convert.ToInt32(DR["ID"]);
            }
            else
            {
                throw new Exception("系統代碼不存在!");
            }
            strSQL = "SELECT ID, Member, MemberType, Name, UserName, PassWord, PassKey, ChangePassword, HomePage, " +
                "MemberTitle, StartDate, EndDate, ExpirationDate, AlarmDate, MemberLevel, IsOriginal, Status " +
                "FROM vwMembers_mbrAccount " +
                "WHERE " +
                "Name=@StoreID " +
                "AND (ID IN (" +
                "SELECT Account " +
                "FROM vwMembers_mbrApplicationWithStatus " +
                "WHERE (SystemName = @SystemName)" +
                "))";
            Command = new SqlCommand(strSQL);
            Command.Parameters.Add(new SqlParameter("StoreID", StoreID));
            Command.Parameters.Add(new SqlParameter("SystemName", AppSysCode));
            DR = DML.Query(Command);
            // Reads only the first row the reader returns; no row leaves IsExist false for the
            // check below.
            StoreEntity _store = new StoreEntity(DR, true);
            // The database work is closed before WriteExistLog, which opens its own DBDML.
            DML.Close();
            if (!_store.IsExist) throw new Exception("店家代號不存在，或是未獲授權!");
            _store._UrlOriginalString = webPage.Request.Url.OriginalString;
            _store._UserHostAddress = webPage.Request.UserHostAddress;
            _store._ServerMachineName = webPage.Server.MachineName;
            _store._Authority = webPage.Request.Url.Authority;
            _store._AppSysCode = AppSysCode;
            _store._AppSysID = AppSysID;
            _store._Registry = (ConfigurationManager.AppSettings["Just"] != null);
            // UserName, Password and Passkey are passed as empty strings, and LoginResult is
            // always false from this call.
            WriteExistLog(_store._ID, StoreID, "", "", "",
                        _store.UserHostAddress, _store.ServerMachineName,
                        _store.Authority, _store.UrlOriginalString,
                        webPage.Request.Url.Port, webPage.Request.Browser.Browser,
                        _store.IsExist, false);
            return _store;
        }

        #endregion
        #region "Store Login"

        /// <summary>
        /// Returns true only when one of two account checks matches; a wrong password returns false
        /// after writing a failure record, while a lockout or a missing role throws. Password and
        /// PassKey are run through Security.EncryptText first, so the queries compare that output
        /// with the stored columns. Sub_GetMemberSetting must fill _LocalDatabase before the DBDML
        /// below is built from it.
        /// </summary>
        public bool Login(string UserName, string Password, string PassKey)
        {
            _IsLogon = false;
            PassKey = Security.EncryptText(PassKey);
            Password = Security.EncryptText(Password);
            Sub_GetMemberSetting();
            DBDML DML = new DBDML(Security.DecryptText(_LocalDatabase));
            LogItem myLog = new LogItem();
            // Reads the newest usrLogbook row for this user name from the store database, whatever
            // its account.
            myLog = ReadLastLoginLog(DML.ConnectionString, UserName);
            // A lockout needs a last record with Account 0 (written by the failed user-path
            // attempt below), more than five tries, and a LogonDate within 0.05 day of the
            // database clock. For example, with DBSVRDATE at 10:00 the limit is 08:48, so six
            // failures logged at 09:00 block a new try until 10:12. When no record exists,
            // TryTimes stays 0 and no lockout happens.
            if (
                (myLog.Account == 0)
                && (myLog.TryTimes > 5)
                && (myLog.LogonDate > myLog.DBSVRDATE.AddDays(-0.05))
                )
            {
                throw new Exception("登入次數過多，暫時凍結，請稍後再登入!");
            }
            // The NOT IN part drops a user whose ID equals the store's _ID when usrLogbook holds a
            // row for that account and store name with more than five tries in the last 0.05 day.
            string strSQL = "SELECT ID " +
                "FROM vwMembers_usrAccount " +
                "WHERE " +
                "(UserName = @UserName) " +
                "AND (PassWord = @PassWord)" +
                "AND (ID NOT IN (" +
                "SELECT Account " +
                "FROM usrLogbook " +
                "WHERE (Account = @Account) AND (Name = @Name) AND (TryTimes > 5) " +
                "AND (LogonDate > GETDATE() - 0.05)))";
            SqlCommand Command = new SqlCommand(strSQL);
            Command.Parameters.Add(new SqlParameter("UserName", UserName));
            Command.Parameters.Add(new SqlParameter("Password", Password));
            Command.Parameters.Add(new SqlParameter("Account", _ID));
            Command.Parameters.Add(new SqlParameter("Name", _Name));
            SqlDataReader DR = DML.Query(Command);
            if (DR.Read())
            {
                _LogonID = Guid.NewGuid().ToString("N");
                _IsLogon = true;
                _UserName = UserName;
                _UserID = Convert.ToInt32(DR["ID"]);
                // A login counts only when one of the user's roles grants power over this
                // application's ID.
                strSQL = "SELECT * " +
                    "FROM usrRole INNER JOIN " +
                    "usrRolePower ON usrRole.ID = usrRolePower.Role INNER JOIN " +
                    "usrRoleMember ON usrRole.ID = usrRoleMember.Role " +
                    "WHERE (usrRoleMember.Account = @Account) AND (usrRolePower.Program = @Program)";
                Command = new SqlCommand(strSQL);
                Command.Parameters.Add(new SqlParameter("Account", _UserID));
                Command.Parameters.Add(new SqlParameter("Program", _AppSysID));
                DR = DML.Query(Command);
                if (DR.Read())
                {
                    WriteLoginLog(DML.ConnectionString ,_UserID, _LogonID, _Name,
                        UserName, Password, PassKey,
                        _UrlOriginalString, _UserHostAddress,
                        _ServerMachineName, _Authority);
                }
                else
                {
                    // The record uses Account 0 and the LogonID text "NoEmpower(" plus the
                    // application ID, and Login then throws instead of returning.
                    WriteLoginLog(DML.ConnectionString ,0, "NoEmpower(" + _AppSysID + ")",
                         _Name, UserName, Password, PassKey,
                        _UrlOriginalString, _UserHostAddress,
                        _ServerMachineName, _Authority);
                    throw new Exception("程式尚未授權使用，請洽管理員處理");
                }
            }
            else
            {
                // Records the failed user-path try with Account 0, the value the lockout check
                // above looks for.
                WriteLoginLog(DML.ConnectionString ,0, "",
                        _Name, UserName, Password, PassKey,
                        _UrlOriginalString, _UserHostAddress,
                        _ServerMachineName, _Authority);
                DML.Close();
                // The second check runs on the "SelmeLia" database and needs the store name,
                // PassKey, user name and password to match one account row.
                DML = new DBDML(ConfigurationManager.ConnectionStrings["SelmeLia"].ConnectionString);
                strSQL = "SELECT ID FROM vwMembers_mbrAccount " +
                    "WHERE (Name = @Name) " +
                    "AND (PassKey = @PassKey)" +
                    "AND (UserName = @UserName) " +
                    "AND (PassWord = @PassWord)" +
                    "AND (ID NOT IN (" +
                    "SELECT Account " +
                    "FROM usrLogbook " +
                    "WHERE (Account = @Account) AND (Name = @Name) AND (TryTimes > 5) " +
                    "AND (LogonDate > GETDATE() - 0.05)))";
                Command = new SqlCommand(strSQL);
                Command.Parameters.Add(new SqlParameter("UserName", UserName));
                Command.Parameters.Add(new SqlParameter("Password", Password));
                Command.Parameters.Add(new SqlParameter("PassKey", PassKey));
                Command.Parameters.Add(new SqlParameter("Account", _ID));
                Command.Parameters.Add(new SqlParameter("Name", _Name));
                DR = DML.Query(Command);
                if (DR.Read())
                {
                    _LogonID = Guid.NewGuid().ToString("D");
                    _IsLogon = true;
                    _UserName = UserName;
                    // On this path the record carries the store's _ID as its account, and _UserID
                    // is not set.
                    WriteLoginLog(DML.ConnectionString ,_ID, _LogonID, _Name,
                        UserName, Password, PassKey,
                        _UrlOriginalString, _UserHostAddress,
                        _ServerMachineName, _Authority);
                }
                else
                { 
                    // 記錄登入失敗
                    WriteLoginLog(DML.ConnectionString, _ID, "Fail", _Name,
                        UserName, Password, PassKey,
                        _UrlOriginalString, _UserHostAddress,
                        _ServerMachineName, _Authority);
                }
            }
            DML.Close();
            return _IsLogon;
        }
        /// <summary>
        /// Reads the first mbrSetting row for this store with Category 0. When no row matches,
        /// _LocalDatabase keeps its previous value.
        /// </summary>
        private void Sub_GetMemberSetting()
        {
            SqlCommand Command = new SqlCommand("SELECT ID, Account, Category, ConnectionString, DataSource, InitialCatalog, UserID, Password FROM mbrSetting WHERE (Account = @Account) AND (Category = 0)");
            Command.Parameters.Add(new SqlParameter("Account", _ID));
            DBDML DML = new DBDML(ConfigurationManager.ConnectionStrings["SelmeLia"].ConnectionString);
            SqlDataReader DR = DML.Query(Command);
            if (DR.Read())
            {
                _LocalDatabase = string.Format("{0}", DR["ConnectionString"]);
                // The ConnectionString column is used as a composite format: {0} to {3} take
                // DataSource, InitialCatalog, UserID and Password in that order. Any other brace
                // text in it makes string.Format throw.
                _LocalDatabase = string.Format(_LocalDatabase, DR["DataSource"], DR["InitialCatalog"], DR["UserID"], DR["Password"]);
                _LocalDatabase = Security.EncryptText(_LocalDatabase);
            }
            DML.Close();
        }
        #endregion
        #region "Get Setting"
        /// <summary>
        /// Builds a WHERE clause from the non-empty filters, each value quoted by QuoteSql, and
        /// passes it with the sort choice to AppSettingManager.Query. For example, Name "A" and
        /// Owner "B's" give " WHERE Name = 'A' AND Owner = 'B''s'".
        /// </summary>
        public AppSettingCollection GetSetting(string Name, string Category, string Owner, string Source, AppSetting.SortItem OrderBy)
        {
            if (!_IsLogon) throw new Exception("Not Login yet !");
            // Null and empty filters both format as nothing, so four missing filters give ",,,"
            // and an empty collection without querying.
            if (string.Format("{0},{1},{2},{3}", Name, Category, Owner, Source) == ",,,")
                return new AppSettingCollection();
            string Condition = "";
            // The first condition opens with WHERE and later ones with AND. A null value, like "",
            // adds no condition.
            if (!string.IsNullOrEmpty(Name)) Condition += string.Format(" {0} Name = '{1}'", (Condition == "") ? "WHERE" : "AND", QuoteSql(Name));
            if (!string.IsNullOrEmpty(Category)) Condition += string.Format(" {0} Category = '{1}'", (Condition == "") ? "WHERE" : "AND", QuoteSql(Category));
            if (!string.IsNullOrEmpty(Owner)) Condition += string.Format(" {0} Owner = '{1}'", (Condition == "") ? "WHERE" : "AND", QuoteSql(Owner));
            if (!string.IsNullOrEmpty(Source)) Condition += string.Format(" {0} Source = '{1}'", (Condition == "") ? "WHERE" : "AND", QuoteSql(Source));
            AppSettingManager Manager = new AppSettingManager(_LocalDatabase, _UserName);
            return Manager.Query(Condition, OrderBy); 
        }
        /// <summary>
        /// Doubles each single quote so the value stays inside a SQL string literal: O'Neil becomes
        /// O''Neil. Null gives null, though the callers above pass only non-empty values.
        /// </summary>
        private static string QuoteSql(string Value)
        {
            return (Value == null) ? null : Value.Replace("'", "''");
        }
        /// <summary>
        /// Tries Update first and inserts only when Update returns false; the inserted setting that
        /// Insert returns is discarded.
        /// </summary>
        public void SaveSetting(AppSetting MySetting)
        {
            if (!_IsLogon) throw new Exception("Not Login yet !");
            AppSettingManager Manager = new AppSettingManager(_LocalDatabase, _UserName);
            if (!Manager.Update(MySetting)) Manager.Insert(MySetting);
        }
        /// <summary>
        /// Copies up to ten extra arguments into Argument0 to Argument9 by position; values past
        /// the tenth are ignored, and missing positions keep the new AppSetting's defaults. Returns
        /// whatever AppSettingManager.Insert returns.
        /// </summary>
        public AppSetting InsertSetting(string Name, string Category, string Owner, string Source,
                                         int SeqNo, string Value, DateTime DateStamp, DateTime StartDate,
                                         DateTime EndDate, params string[] Argument )
        {
            if (!_IsLogon) throw new Exception("Not Login yet !");
            AppSetting NewSetting = new AppSetting();
            NewSetting.Name = Name;
            NewSetting.Category = Category;
            NewSetting.Owner = Owner;
            NewSetting.Source = Source;
            NewSetting.SeqNo = SeqNo;
            NewSetting.Value = Value;
            NewSetting.DateStamp = DateStamp;
            NewSetting.EndDate = EndDate;
            NewSetting.StartDate = StartDate;
            if( Argument.Length>0) NewSetting.Argument0 = Argument[0];
            if( Argument.Length>1) NewSetting.Argument1 = Argument[1];
            if( Argument.Length>2) NewSetting.Argument2 = Argument[2];
            if( Argument.Length>3) NewSetting.Argument3 = Argument[3];
            if( Argument.Length>4) NewSetting.Argument4 = Argument[4];
            if( Argument.Length>5) NewSetting.Argument5 = Argument[5];
            if( Argument.Length>6) NewSetting.Argument6 = Argument[6];
            if( Argument.Length>7) NewSetting.Argument7 = Argument[7];
            if( Argument.Length>8) NewSetting.Argument8 = Argument[8];
            if( Argument.Length>9) NewSetting.Argument9 = Argument[9];
            AppSettingManager Manager = new AppSettingManager(_LocalDatabase, _UserName);
            return Manager.Insert(NewSetting);
        }
        public void Remove(AppSetting MySetting)
        {
            if (!_IsLogon) throw new Exception("Not Login yet !");
            AppSettingManager Manager = new AppSettingManager(_LocalDatabase, _UserName);
            Manager.Remove(MySetting);
        }
        #endregion
        #region
        /// <summary>
        /// Holds the newest usrLogbook row for a user name. When ReadLastLoginLog finds no row,
        /// IsEmpty stays true, Account stays 0 and TryTimes stays 0.
        /// </summary>
        private class LogItem
        {
            private bool _IsEmpty = true;
            private DateTime _DBSVRDATE;
            public bool IsEmpty
            {
                get { return _IsEmpty; }
                set { _IsEmpty = value; }
            }

            /// <summary>
            /// The database server's GETDATE() at the time of the read, so the lockout window is
            /// measured on the database clock.
            /// </summary>
            public DateTime DBSVRDATE
            {
                get { return _DBSVRDATE; }
                set { _DBSVRDATE = value; }
            }
            private DateTime _LogonDate;
            public DateTime LogonDate
            {
                get { return _LogonDate; }
                set { _LogonDate = value; }
            }
            private string _LogonID;
            public string LogonID
            {
                get { return _LogonID; }
                set { _LogonID = value; }
            }
            private int _Account = 0;
            public int Account
            {
                get { return _Account; }
                set { _Account = value; }
            }
            private string _UserName;
            public string UserName
            {
                get { return _UserName; }
                set { _UserName = value; }
            }
            private string _Name;
            public string Name
            {
                get { return _Name; }
                set { _Name = value; }
            }
            private string _UrlOriginalString;
            public string UrlOriginalString
            {
                get { return _UrlOriginalString; }
                set { _UrlOriginalString = value; }
            }
            private string _UserHostAddress;
            public string UserHostAddress
            {
                get { return _UserHostAddress; }
                set { _UserHostAddress = value; }
            }
            private string _ServerMachineName;
            public string ServerMachineName
            {
                get { return _ServerMachineName; }
                set { _ServerMachineName = value; }
            }
            private string _Authority;
            public string Authority
            {
                get { return _Authority; }
                set { _Authority = value; }
            }
            private int _TryTimes;
            public int TryTimes
            {
                get { return _TryTimes; }
                set { _TryTimes = value; }
            }

        }
        #endregion
        #region "public property"
        public string UrlOriginalString
        {
            get { return _UrlOriginalString; }
        }
        public string UserHostAddress
        {
            get { return _UserHostAddress; }
        }
        public string ServerMachineName
        {
            get { return _ServerMachineName; }
        }
        public string Authority
        {
            get { return _Authority; }
        }
        public bool IsExist
        {
            get { return _IsExist; }
        }
        public bool IsLogon
        {
            get { return _IsLogon; }
        }
        public string LogonID
        {
            get { return _LogonID; }
        }
        public MemberType MemberType
        { get { return _MemberType; } set { _MemberType = value; } }
        /// <summary>
        /// Builds a new four-entry array on each get, so a caller changing it affects no other
        /// caller.
        /// </summary>
        public static string[] MemberTypeText
        {
            get { string[] MemberTypeText = { "總部", "正式", "業務", "試用" }; return MemberTypeText; }
        }
        /// <summary>
        /// Reads and writes the store name field, the value Exist matched against StoreID; it also
        /// forms the second part of every FTP path.
        /// </summary>
        public string StoreID
        {
            get { return _Name; }
            set { _Name = value; }
        }
        public string UserName
        {
            get { return _UserName; }
        }
        public string HomePage
        {
            get { return _HomePage; }
            set { _HomePage = value; }
        }
        /// <summary>
        /// Maps to the MemberTitle column read in ReadData.
        /// </summary>
        public string StoreName
        {
            get { return _MemberTitle; }
            set { _MemberTitle = value; }
        }
        public int MemberLevel
        {
            get { return _MemberLevel; }
            set { _MemberLevel = value; }
        }
        public bool IsOriginal
        {
            get { return _IsOriginal; }
            set { _IsOriginal = value; }
        }
        public bool Registry
        { get { return _Registry; } set { _Registry = value; } }

        public string AppSysCode
        { get { return _AppSysCode; } }
        public int AppSysID
        { get { return _AppSysID; } }
        public int UserID
        { get { return _UserID; } }
        #endregion

        #region "File Handlin"
        /// <summary>
        /// Splits on both slash kinds and decodes percent escapes in each part, so "a/%2E%2E/b" and
        /// "a\ .. \b" both throw because a part becomes "..". A null target passes.
        /// </summary>
        private static void CheckFtpTarget(string Target)
        {
            if (Target == null) return;
            foreach (string Part in Target.Split('/', '\\'))
            {
                if (Uri.UnescapeDataString(Part).Trim() == "..")
                    throw new Exception("路徑不可包含上層目錄!");
            }
        }
        /// <summary>
        /// The store-relative Target is prefixed with the application code and store name, so
        /// "POS", "S001" and "img/a.png" give "POS/S001/img/a.png". A null Target gives
        /// "POS/S001/".
        /// </summary>
        public string FtpUpload(string UID, string PWD, string Target, byte[] FileData)
        {
            if (!_IsLogon) throw new Exception("請先登入，方能使用");
            CheckFtpTarget(Target);
            string rTarget = string.Format("{0}/{1}/{2}", _AppSysCode, _Name, Target);
            return FTP.UpLoader.FtpUpload(UID, PWD, rTarget, FileData);
        }
        public string[] GetDirectory(string UID, string PWD, string Target)
        {
            if (!_IsLogon) throw new Exception("請先登入，方能使用");
            CheckFtpTarget(Target);
            string rTarget = string.Format("{0}/{1}/{2}", _AppSysCode, _Name, Target);
            return FTP.UpLoader.GetDirectory(UID, PWD, rTarget);
        }
        public string[] GetDirectoryDetails(string UID, string PWD, string Target)
        {
            if (!_IsLogon) throw new Exception("請先登入，方能使用");
            CheckFtpTarget(Target);
            string rTarget = string.Format("{0}/{1}/{2}", _AppSysCode, _Name, Target);
            return FTP.UpLoader.GetDirectoryDetails(UID, PWD, rTarget);
        }
        /// <summary>
        /// Returns the composed path, not a value from the FTP call.
        /// </summary>
        public string NewDirectory(string UID, string PWD, string Target)
        {
            if (!_IsLogon) throw new Exception("請先登入，方能使用");
            CheckFtpTarget(Target);
            string rTarget = string.Format("{0}/{1}/{2}", _AppSysCode, _Name, Target);
            FTP.UpLoader.NewDirectory(UID, PWD, rTarget);
            return rTarget;
        }
        #endregion

        #region "Write Log"
        /// <summary>
        /// Takes the newest usrLogbook row by LogonDate for the user name on the given connection.
        /// A null TryTimes is read as 1, and the reader's other columns, such as Password and
        /// IsLocal, are not copied.
        /// </summary>
        private static LogItem ReadLastLoginLog(string ConnectionString, string UserName)
        {
            LogItem myLog = new LogItem();
            DBDML DML = new DBDML(ConnectionString);
            SqlCommand Command = new SqlCommand("SELECT TOP (1)  ID, Account, LogonID, LogonDate, " +
                "Name, UserName, Password, Passkey, UrlOriginalString, UserHostAddress, " +
                "ServerMachineName, Authority, IsLocal, TryTimes, GETDATE() AS DBSVRDATE " +
                "FROM usrLogbook WHERE (UserName = @UserName) ORDER BY LogonDate DESC");
            Command.Parameters.Add(new SqlParameter("UserName", UserName));
            SqlDataReader DR = DML.Query(Command);
            if (DR.Read())
            {
                myLog.IsEmpty = false;
                myLog.Authority = string.Format("{0}", DR["Authority"]);
                myLog.LogonDate = Convert.ToDateTime(DR["LogonDate"]);
                myLog.LogonID = string.Format("{0}", DR["LogonID"]);
                myLog.Name = string.Format("{0}", DR["Name"]);
                myLog.ServerMachineName = string.Format("{0}", DR["ServerMachineName"]);
                myLog.Account = Convert.ToInt32(DR["Account"]);
                if (DR["TryTimes"] == DBNull.Value)
                {
                    myLog.TryTimes = 1;
                }
                else
                {
                    myLog.TryTimes = Convert.ToInt32(DR["TryTimes"]);
                }
                myLog.UrlOriginalString = string.Format("{0}", DR["UrlOriginalString"]);
                myLog.UserHostAddress = string.Format("{0}", DR["UserHostAddress"]);
                myLog.UserName = string.Format("{0}", DR["UserName"]);
                myLog.DBSVRDATE = Convert.ToDateTime(DR["DBSVRDATE"]);
            }
            DML.Close();
            return myLog;
        }
        /// <summary>
        /// Updates any record for this account, user name and store name whose LogonDate falls
        /// within the last 0.05 day (72 minutes), adding one to TryTimes; only when none match does
        /// it insert a new record with TryTimes 1. LogonDate is neither set by the UPDATE nor
        /// supplied by the INSERT, so the window counts from the value the row already holds.
        /// Password and Passkey are always written as empty strings and IsLocal as true.
        /// </summary>
        private static void WriteLoginLog(string ConnectionString ,int Account, string LogonID, string Name,
            string UserName, string Password, string Passkey,
            string UrlOriginalString, string UserHostAddress,
            string ServerMachineName, string Authority)
        {
            DBDML DML = new DBDML(ConnectionString);
            SqlCommand Command =
                new SqlCommand("UPDATE usrLogbook SET LogonID = @LogonID, " +
                    "Password = @Password, Passkey = @Passkey, UrlOriginalString = @UrlOriginalString, " +
                    "UserHostAddress = @UserHostAddress, " +
                    "ServerMachineName = @ServerMachineName, Authority = @Authority, IsLocal = @IsLocal, " +
                    "TryTimes = {0} " +
                    "WHERE (Account = @Account) AND (UserName = @UserName) " +
                    "AND (Name = @Name) AND (LogonDate  > GETDATE() - 0.05)");
            // Fills the {0} placeholder with the SQL text "TryTimes + 1" before the command runs;
            // the UPDATE text has no other braces.
            Command.CommandText = string.Format(Command.CommandText, "TryTimes + 1");
            Command.Parameters.Add(new SqlParameter("Account", Account));
            Command.Parameters.Add(new SqlParameter("LogonID", LogonID));
            Command.Parameters.Add(new SqlParameter("Name", Name));
            Command.Parameters.Add(new SqlParameter("UserName", UserName));
            Command.Parameters.Add(new SqlParameter("Password", ""));
            Command.Parameters.Add(new SqlParameter("Passkey", ""));
            Command.Parameters.Add(new SqlParameter("UrlOriginalString", UrlOriginalString));
            Command.Parameters.Add(new SqlParameter("UserHostAddress", UserHostAddress));
            Command.Parameters.Add(new SqlParameter("ServerMachineName", ServerMachineName));
            Command.Parameters.Add(new SqlParameter("Authority", Authority));
            Command.Parameters.Add(new SqlParameter("IsLocal", true));
            if (DML.Execute( Command) > 0) { DML.Close(); return; }
            //否則
            Command = new SqlCommand("INSERT INTO usrLogbook " +
                "(Account, LogonID, Name, UserName, Password, Passkey, UrlOriginalString, " +
                "UserHostAddress, ServerMachineName, Authority, IsLocal, TryTimes) VALUES " +
                "(@Account, @LogonID, @Name, @UserName, @Password, @Passkey, @UrlOriginalString, " +
                "@UserHostAddress, @ServerMachineName, @Authority, @IsLocal, 1)");
            Command.Parameters.Add(new SqlParameter("Account", Account));
            Command.Parameters.Add(new SqlParameter("LogonID", LogonID));
            Command.Parameters.Add(new SqlParameter("Name", Name));
            Command.Parameters.Add(new SqlParameter("UserName", UserName));
            Command.Parameters.Add(new SqlParameter("Password", ""));
            Command.Parameters.Add(new SqlParameter("Passkey", ""));
            Command.Parameters.Add(new SqlParameter("UrlOriginalString", UrlOriginalString));
            Command.Parameters.Add(new SqlParameter("UserHostAddress", UserHostAddress));
            Command.Parameters.Add(new SqlParameter("ServerMachineName", ServerMachineName));
            Command.Parameters.Add(new SqlParameter("Authority", Authority));
            Command.Parameters.Add(new SqlParameter("IsLocal", true ));
            DML.Execute( Command);
            DML.Close();
        }
        /// <summary>
        /// Keeps one LogExist record per client address and store name: an UPDATE refreshes a
        /// record whose EndDate lies between its StartDate and one day before now, adding one to
        /// LoginTimes; otherwise a new record with LoginTimes 0 is inserted. For example, at 10:00
        /// a record ending yesterday at 09:00 is updated, while one ending today at 08:00 does not
        /// match, so another record is added. Account is written only by the INSERT.
        /// </summary>
        private static void WriteExistLog(int Account, string Name, string UserName, string Password, string Passkey,
            string UserHostAddress, string ServerMachineName, string Authority, string UrlOriginalString,
            int UrlPort, string Browser, bool ExistResult, bool LoginResult)
        {
            string strSQL = "UPDATE LogExist SET " +
                "EndDate = GETDATE(), UserName = @UserName, Password = @Password, Passkey = @Passkey, " +
                "ServerMachineName = @ServerMachineName, Authority = @Authority, " +
                "UrlOriginalString = @UrlOriginalString, UrlPort = @UrlPort, Browser = @Browser, " +
                "LoginTimes = LoginTimes + 1, ExistResult = @ExistResult, LoginResult = @LoginResult " +
                "WHERE (UserHostAddress = @UserHostAddress) AND (Name = @Name) AND " +
                "EndDate BETWEEN StartDate AND GETDATE() -1";
            DBDML DML = new DBDML(ConfigurationManager.ConnectionStrings["SelmeLia"].ConnectionString);
            SqlCommand Command = new SqlCommand(strSQL);
            Command.Parameters.Add(new SqlParameter("Name", Name));
            Command.Parameters.Add(new SqlParameter("UserName", UserName));
            // Password and Passkey are stored as Security.EncryptText output, in both the UPDATE
            // and the INSERT.
            Command.Parameters.Add(new SqlParameter("Password", Security.EncryptText(Password)));
            Command.Parameters.Add(new SqlParameter("Passkey", Security.EncryptText(Passkey)));
            Command.Parameters.Add(new SqlParameter("UserHostAddress", UserHostAddress));
            Command.Parameters.Add(new SqlParameter("ServerMachineName", ServerMachineName));
            Command.Parameters.Add(new SqlParameter("Authority", Authority));
            Command.Parameters.Add(new SqlParameter("UrlOriginalString", UrlOriginalString));
            // The port is sent as text in both commands.
            Command.Parameters.Add(new SqlParameter("UrlPort", UrlPort.ToString()));
            Command.Parameters.Add(new SqlParameter("Browser", Browser));
            Command.Parameters.Add(new SqlParameter("ExistResult", ExistResult));
            Command.Parameters.Add(new SqlParameter("LoginResult", LoginResult));
            if (DML.Execute(Command) > 0) { DML.Close(); return; }
            //否則
            string strSQL2 = "INSERT INTO LogExist " +
                "(Name, Account, StartDate, EndDate, UserName, Password, Passkey, " +
                "UserHostAddress, ServerMachineName, Authority, UrlOriginalString, UrlPort, Browser, LoginTimes, " +
                "ExistResult, LoginResult) VALUES " +
                "(@Name, @Account, GETDATE(), GETDATE(), @UserName, @Password, @Passkey, " +
                "@UserHostAddress, @ServerMachineName, @Authority, @UrlOriginalString, @UrlPort, @Browser, 0, " +
                "@ExistResult, @LoginResult)";
            Command = new SqlCommand(strSQL2);
            Command.Parameters.Add(new SqlParameter("Name", Name));
            Command.Parameters.Add(new SqlParameter("Account", Account));
            Command.Parameters.Add(new SqlParameter("UserName", UserName));
            Command.Parameters.Add(new SqlParameter("Password", Security.EncryptText(Password)));
            Command.Parameters.Add(new SqlParameter("Passkey", Security.EncryptText(Passkey)));
            Command.Parameters.Add(new SqlParameter("UserHostAddress", UserHostAddress));
            Command.Parameters.Add(new SqlParameter("ServerMachineName", ServerMachineName));
            Command.Parameters.Add(new SqlParameter("Authority", Authority));
            Command.Parameters.Add(new SqlParameter("UrlOriginalString", UrlOriginalString));
            Command.Parameters.Add(new SqlParameter("UrlPort", UrlPort.ToString()));
            Command.Parameters.Add(new SqlParameter("Browser", Browser));
            Command.Parameters.Add(new SqlParameter("ExistResult", ExistResult));
            Command.Parameters.Add(new SqlParameter("LoginResult", LoginResult));
            DML.Execute(Command);
            DML.Close();
        }
        #endregion
    }
}
