Imports System.Configuration
Imports System.ComponentModel
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI

''' <summary>
''' Handles sign-in and tracking of online sessions for a web application, keeping two shared
''' in-memory tables alongside the apuserstatus database table. LogVerify checks a user id and
''' encoded password against a user table named in configuration (or, for the manager account,
''' against an XML file), then reads company and group ids and checks the license key. Login adds a
''' per-store cap on online users and then calls AddUserOnline, which issues a forms-authentication
''' cookie carrying a session id and store id, writes the session to the database and the status
''' table, and can cache the user's row per session. RemoveUserOnline undoes this for one store and
''' user, and Items reads and writes per-session name/value pairs in that cache. Both shared tables
''' are per process and are changed under SyncLock on the table itself.
''' </summary>
Public Class LoginUser
    ''' <summary>
    ''' Loaded once when the type is first used, and shared by every request. AddUserOnline looks it
    ''' up with Rows.Find using only a session id, so its primary key is that single column.
    ''' </summary>
    Private Shared _ApuserStatus As DataTable = iUserInfo.GetUserStatus
    ''' <summary>
    ''' Per-session cache of name/value rows (sessionid, sname, svalue). It is searched with a
    ''' two-element key of session id then name, so its primary key has those two columns in that
    ''' order.
    ''' </summary>
    Private Shared _Apuser As DataTable = iUserInfo.GetUsers
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlValue(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Four reserved keys, compared case-insensitively, are answered from the dedicated properties.
    ''' Any other key is read from or written to the session cache under the current session id. A
    ''' missing key reads as an empty string.
    ''' </summary>
    Public Shared Property Items(ByVal Key As String) As String
        Get
            Dim vdr As DataRow
            Dim svalue As String = ""
            Dim _key() As Object
            ' Lower-casing both sides lets "USERID" match a configured UserField of "userid".
            Dim tmpkey As String = LCase(Key)
            If tmpkey = LCase(Utility.SystemSettings.UserField) Then
                Return Userid
            ElseIf tmpkey = LCase(Utility.SystemSettings.CompField) Then
                Return Compid
            ElseIf tmpkey = LCase(Utility.SystemSettings.GroupField) Then
                Return Groupid
            ElseIf tmpkey = "applicationid" OrElse tmpkey = "storeid" OrElse tmpkey = "apid" Then
                Return ApplicationId
            Else
                ' The element order must match the cache's primary key: session id first, then
                ' name.
                ReDim _key(1)
                _key(0) = iUserInfo.SessionID
                ' The original Key is used here, not the lower-cased tmpkey, so the name is
                ' matched as the caller wrote it.
                _key(1) = Key
                vdr = _Apuser.Rows.Find(_key)
                If vdr IsNot Nothing Then
                    svalue = vdr.Item("svalue")
                End If
                vdr = Nothing
                Return svalue
            End If
        End Get
        Set(ByVal value As String)
            ' Updates the row for (current session, Key) if it exists, otherwise adds one. Any
            ' exception in the block is discarded.
            Dim _key() As Object
            Try
                ReDim _key(1)
                _key(0) = iUserInfo.SessionID
                _key(1) = Key
                ' Find and Add run inside one lock so two setters cannot both add the same key.
                ' The getter reads without taking this lock.
                SyncLock _Apuser
                    Dim vdr As DataRow = _Apuser.Rows.Find(_key)
                    If vdr IsNot Nothing Then
                        vdr.Item("svalue") = value
                    Else
                        vdr = _Apuser.NewRow
                        vdr.Item("sessionid") = iUserInfo.SessionID
                        vdr.Item("sname") = Key
                        vdr.Item("svalue") = value
                        _Apuser.Rows.Add(vdr)
                    End If
                    ' Commits the change so the row is not left in the Added or Modified state.
                    _Apuser.AcceptChanges()
                End SyncLock
            Catch ex As Exception

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Returns the shared table itself, so changes the caller makes are visible to every session.
    ''' </summary>
    Public Shared Function GetUserStatus() As DataTable
        Return _ApuserStatus
    End Function
    ''' <summary>
    ''' Returns the shared session cache itself, not a copy.
    ''' </summary>
    Public Shared Function GetUsers() As DataTable
        Return _Apuser
    End Function
    Public Shared ReadOnly Property IsRedirecToLogin() As Boolean
        Get
            Return iUserInfo.IsRedirecToLogin
        End Get
    End Property
    Public Shared ReadOnly Property ApplicationId() As String
        Get
            Return iUserInfo.ApplicationId
        End Get
    End Property
    Public Shared Property Groupid() As String
        Get
            Return iUserInfo.Groupid
        End Get
        Set(ByVal value As String)
            iUserInfo.Groupid = value
        End Set
    End Property
    Public Shared Property Compid() As String
        Get
            Return iUserInfo.Compid
        End Get
        Set(ByVal value As String)
            iUserInfo.Compid = value
        End Set
    End Property
    Public Shared ReadOnly Property Userid() As String
        Get
            Return iUserInfo.Userid
        End Get
    End Property
    Public Shared ReadOnly Property LanguageType(ByVal _Userid As String) As String
        Get
            Return iUserInfo.LanguageType(_Userid)
        End Get
    End Property
    ''' <summary>
    ''' Same as the overload above, applied to the current Userid.
    ''' </summary>
    Public Shared ReadOnly Property LanguageType() As String
        Get
            Return iUserInfo.LanguageType(Userid)
        End Get
    End Property
    <Description("User Default ConnectString")> _
    Public Shared ReadOnly Property ConnectString() As String
        Get
            Return iUserInfo.ConnectString
        End Get
    End Property
    <Description("System Default ConnectString")> _
    Public Shared ReadOnly Property DefaultConnectString() As String
        Get
            Return iUserInfo.DefaultConnectString
        End Get
    End Property
    <Description("System Default ConnectString")> _
    Public Shared ReadOnly Property RightConnectString() As String
        Get
            Return iUserInfo.RightConnectString
        End Get
    End Property
    ''' <summary>
    ''' Queries the database table, not the in-memory one. It returns True when at least one session
    ''' row exists for this application id and user id. Each call opens and releases its own
    ''' provider on the default connection.
    ''' </summary>
    Public Shared ReadOnly Property isOnline(ByVal _ApplicationId As String, ByVal _Userid As String) As Boolean
        Get
            Dim on_off As Boolean = False
            Dim db_Login As BaseDataProvider
            Dim rowsum As Integer
            Dim tmpsql As String = "select count(*) from apuserstatus where applicationid='" + SqlValue(_ApplicationId) + "' and userid='" + SqlValue(_Userid) + "'"
            db_Login = DbSelector.GetDbClass(DefaultConnectString)
            ' The scalar count is converted implicitly to Integer.
            rowsum = db_Login.ExecuteScalar(tmpsql)
            on_off = (rowsum > 0)
            ' Every database use in this class ends with Disconnect and then Dispose.
            db_Login.Disconnect()
            db_Login.Dispose()
            Return on_off
        End Get
    End Property
    ''' <summary>
    ''' Same check as above, keyed only by session id.
    ''' </summary>
    Public Shared ReadOnly Property isOnline(ByVal _SessionId As String) As Boolean
        Get
            Dim on_off As Boolean = False
            Dim db_Login As BaseDataProvider
            Dim rowsum As Integer
            Dim tmpsql As String = "select count(*) from apuserstatus where sessionid='" + SqlValue(_SessionId) + "'"
            db_Login = DbSelector.GetDbClass(DefaultConnectString)
            rowsum = db_Login.ExecuteScalar(tmpsql)
            on_off = (rowsum > 0)
            db_Login.Disconnect()
            db_Login.Dispose()
            Return on_off
        End Get
    End Property
    ''' <summary>
    ''' Checks the session id of the current request.
    ''' </summary>
    Public Shared ReadOnly Property isOnline() As Boolean
        Get
            Return isOnline(iUserInfo.SessionID)
        End Get
    End Property
    ''' <summary>
    ''' Counts a store's sessions in the database, leaving out the manager account, so manager
    ''' logins never count toward the store's cap.
    ''' </summary>
    Public Shared Function getOnlineUsersLength(ByVal StoreId As String) As Integer
        Dim db_Login As BaseDataProvider = DbSelector.GetDbClass(DefaultConnectString)
        Dim rowsum As Integer
        Dim tmpsql As String = "select count(*) from apuserstatus where applicationid='" + SqlValue(StoreId) + "' " + " and userid<>'" + Business.ManagerUserID + "'"
        rowsum = db_Login.ExecuteScalar(tmpsql)
        db_Login.Disconnect()
        db_Login.Dispose()
        Return rowsum
    End Function
    ''' <summary>
    ''' Uses the current ApplicationId as the store.
    ''' </summary>
    Public Shared Function getOnlineUsersLength() As Integer
        Return getOnlineUsersLength(ApplicationId)
    End Function
    ''' <summary>
    ''' Returns False when the store is already at its online cap. An empty StoreID skips the check
    ''' and returns True. The cap comes from stores.maxonline and defaults to 5 when there is no row
    ''' or the column is null. Example: with a cap of 3 and 3 users online, 3 &gt;= 3 gives False. A
    ''' cap of -1 returns True before any count is made.
    ''' </summary>
    Public Shared Function LogVerifyMaxOnline(ByVal StoreID As String) As Boolean
        If StoreID <> "" Then

            Dim maxonline As String = "5"
            Dim db_Login As BaseDataProvider = DbSelector.GetDbClass(DefaultConnectString)
            Dim rdr As IDataReader
            Dim tmpsql As String = "Select maxonline,connectstring from stores where storeid='" + SqlValue(StoreID) + "'"
            rdr = db_Login.GetDataReader(tmpsql)
            ' Only the first matching stores row is read.
            If rdr.Read Then maxonline = IIf(IsDBNull(rdr("maxonline")), "5", rdr("maxonline"))
            rdr.Close()
            db_Login.Disconnect()
            ' Any negative cap switches the limit off.
            If CDec(maxonline) < 0 Then Return True
            If getOnlineUsersLength(StoreID) >= CInt(maxonline) Then Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same as the four-argument overload with single login turned off.
    ''' </summary>
    Public Shared Function LogVerify(ByVal _Userid As String, ByVal _Password As String, ByVal _LanguageType As String) As Boolean
        Return LogVerify(_Userid, _Password, _LanguageType, False)
    End Function
    ''' <summary>
    ''' A blank user id returns False without touching the database. Otherwise it checks against the
    ''' default connection, the built-in license key literal and an empty store id, and throws away
    ''' the company, group and database-type outputs.
    ''' </summary>
    Public Shared Function LogVerify(ByVal _Userid As String, ByVal _Password As String, ByVal _LanguageType As String, ByVal _SingleLogin As Boolean) As Boolean
        Dim tmp_Compid As String
        Dim tmp_Groupid As String
        Dim tmp_DBType As String
        Dim bln_LogVerify As Boolean = False
        If Trim(_Userid) <> "" Then
            bln_LogVerify = LogVerify(_Userid, _Password, _LanguageType, DefaultConnectString, "_LicenseKey_20090508", "", tmp_Compid, tmp_Groupid, tmp_DBType, _SingleLogin)
            Return bln_LogVerify

        Else
            bln_LogVerify = False
        End If
        Return bln_LogVerify
    End Function
    ''' <summary>
    ''' Returns True only when the password matches and, for anyone but the manager, the license key
    ''' matches. Through ByRef it returns the company id, the group id and the user id as stored in
    ''' the table. It throws when no provider can be created, when single-user login is on and the
    ''' user is already online without _SingleLogin, and when a non-manager user has no row in the
    ''' second query.
    ''' </summary>
    Public Shared Function LogVerify(ByRef _Userid As String, ByVal _Password As String, ByVal _LanguageType As String, ByVal _ConnectString As String, ByVal _LicenseKey As String, ByVal StoreID As String, ByRef _Compid As String, ByRef _Groupid As String, ByRef _DBType As String, ByVal _SingleLogin As Boolean) As Boolean
        Dim tmpsql As String
        Dim tmppwd As String
        ' Table and column names come from appSettings and are joined into the SQL text as they
        ' are, so they must be valid identifiers. UserCompField may be left empty to turn off
        ' store scoping.
        Dim tmp_tablename As String = System.Configuration.ConfigurationManager.AppSettings("UserTable")
        Dim tmp_userid As String = System.Configuration.ConfigurationManager.AppSettings("UserID")
        Dim tmp_username As String = System.Configuration.ConfigurationManager.AppSettings("UserName")
        Dim tmp_userpwd As String = System.Configuration.ConfigurationManager.AppSettings("UserPwd")
        Dim tmp_storeField As String = System.Configuration.ConfigurationManager.AppSettings("UserCompField")
        Dim bln_LogVerify As Boolean = False
        Dim maxonline As String = "5"
        Dim db_Login As BaseDataProvider
        If Trim(_Userid) <> "" Then
            Try
                ' A failure to create the provider is turned into the localized "EIS_confailed"
                ' message.
                db_Login = DbSelector.GetDbClass(_ConnectString)
            Catch ex As Exception
                Throw New Exception(iMessage.GetStringLanguage("EIS_confailed", _LanguageType))
            End Try
            ' Any user id containing an apostrophe is rejected at once, and the provider is
            ' released before returning.
            If _Userid.IndexOf("'") > -1 Then
                db_Login.Disconnect()
                db_Login.Dispose()
                Return False
            End If
            ' The manager account, matched case-insensitively, is checked against an XML file
            ' under the application root instead of the user table.
            If LCase(_Userid) = LCase(Business.ManagerUserID) Then
                Dim dsid As New DataSet
                Try
                    Dim path As String = HttpContext.Current.Request.MapPath("~")
                    path = System.IO.Path.Combine(path, "xmldata/apsppwd.xml")
                    dsid.ReadXml(path)
                    ' The first cell of the first table holds the stored password in encoded form.
                    ' The input is encoded with the same routine and the two are compared, so
                    ' nothing is decoded. A missing file or empty table falls into the Catch and
                    ' gives False.
                    Dim pwd As String = dsid.Tables(0).Rows(0)(0)
                    If pwd = EnOrDecCode.StringEnCode(_Password) Then
                        bln_LogVerify = True
                    Else
                        bln_LogVerify = False
                    End If
                Catch ex As Exception
                    bln_LogVerify = False
                Finally
                    dsid.Dispose()
                End Try
            Else
                ' The password and id columns are aliased to pwd and uid so the reader below does
                ' not depend on the configured names.
                tmpsql = "select " + tmp_userpwd + " as pwd,loginuser," + tmp_userid + " as uid from " + tmp_tablename
                tmpsql = tmpsql + " where " + tmp_userid + " = '" + SqlValue(_Userid) + "'"

                ' When a store field is configured, the user must belong to StoreID. With the
                ' short overloads StoreID is "", so only rows whose store field is an empty string
                ' match.
                If Not String.IsNullOrEmpty(tmp_storeField) Then
                    tmpsql = tmpsql + " and " + tmp_storeField + "='" + SqlValue(StoreID) + "'"
                End If
                Dim r As IDataReader = db_Login.GetDataReader(tmpsql)
                ' Only the first matching row is used.
                If r.Read Then
                    ' The id as stored overwrites the typed one. Because the parameter is ByRef,
                    ' callers such as Login go on with the stored form.
                    _Userid = r("uid")    '大小写
                    ' A null loginuser counts as "0". "0" blocks the account even when the
                    ' password is right, and any other value lets it through.
                    Dim tmp_loginuser As String = IIf(IsDBNull(r("loginuser")), "0", r("loginuser"))
                    If tmp_loginuser <> "0" Then
                        ' A null stored password is compared as an empty string.
                        If Not IsDBNull(r("pwd")) Then tmppwd = r("pwd") Else tmppwd = ""
                        If tmppwd = Belneren.Web.Utility.EnOrDecCode.StringEnCode(_Password) Then
                            bln_LogVerify = True
                        Else
                            bln_LogVerify = False
                        End If
                    Else
                        bln_LogVerify = False
                    End If
                Else
                    bln_LogVerify = False
                End If
                ' The reader is closed before the same provider runs the next query.
                r.Close()
            End If
            Dim singleuserlogin As String
            singleuserlogin = Utility.SystemSettings.GetSetting("singleuserlogin")
            ' The manager is never held to single-user login.
            If LCase(_Userid) = LCase(Business.ManagerUserID) Then singleuserlogin = "0"
            If bln_LogVerify Then
                ' When the caller passes the built-in key literal, the query returns that same
                ' literal as licensekey, so the check further down always passes. Otherwise the
                ' key is read from the company table.
                If _LicenseKey = "_LicenseKey_20090508" Then
                    tmpsql = "select u.compid,u.groupid,'_LicenseKey_20090508' as licensekey from " & tmp_tablename & " u"
                Else
                    tmpsql = "select u.compid,u.groupid,c.licensekey from " & tmp_tablename & " u"
                End If

                ' A left join keeps users who have no company row. Their licensekey is null,
                ' becomes "", and then fails the key check unless the user is the manager.
                tmpsql += " Left join " + Belneren.Web.Utility.SystemSettings.CompTableName + " c on c." + Belneren.Web.Utility.SystemSettings.CompIDField + "=u.compid"
                tmpsql += " where u." + tmp_userid + " = '" + SqlValue(_Userid) + "'"
                If Not String.IsNullOrEmpty(tmp_storeField) Then
                    tmpsql = tmpsql + " and u." + tmp_storeField + "='" + SqlValue(StoreID) + "'"
                End If
                Dim rdr As IDataReader = db_Login.GetDataReader(tmpsql)
                If rdr.Read Then

                    If Not IsDBNull(rdr("compid")) Then _Compid = rdr("compid") Else _Compid = ""
                    If Not IsDBNull(rdr("groupid")) Then _Groupid = rdr("groupid") Else _Groupid = ""
                    ' "0" allows several sessions per user. Any other value turns on the
                    ' duplicate-login check.
                    If singleuserlogin = "0" Then
                        bln_LogVerify = True
                    Else
                        ' And, unlike AndAlso, runs the isOnline query even when _SingleLogin is
                        ' True. With _SingleLogin the login goes ahead, and AddUserOnline later
                        ' removes the user's older sessions for the store. StoreID is used as the
                        ' application id, matching what AddUserOnline stores.
                        If isOnline(StoreID, _Userid) And (Not _SingleLogin) Then
                            ' Resources are released by hand before the throw because there is no
                            ' Finally block.
                            rdr.Close()
                            db_Login.Disconnect()
                            db_Login.Dispose()
                            ' The message starts with "LoginUser_ReLogin_", so a caller can tell
                            ' this case apart by its prefix.
                            Throw New Exception("LoginUser_ReLogin_" + iMessage.GetStringLanguage("LoginUser_ReLogin", _LanguageType))
                        Else
                            bln_LogVerify = True
                        End If
                    End If
                    Dim tmpver As String = ""
                    If Not IsDBNull(rdr("licensekey")) Then tmpver = rdr("licensekey") Else tmpver = ""
                    ' This runs after the password check and can turn a True back into False.
                    ' Example: the caller passes key "A" and the company row holds "B", so the
                    ' result is False. The manager is exempt.
                    If tmpver <> _LicenseKey And LCase(_Userid) <> LCase(Business.ManagerUserID) Then
                        bln_LogVerify = False
                    End If
                Else
                    ' A manager with no user-table row gets fixed company and group ids and an
                    ' empty database type.
                    If LCase(_Userid) = LCase(Business.ManagerUserID) Then
                        _Compid = "01"
                        _Groupid = "01"
                        _ConnectString = _ConnectString
                        _DBType = ""
                    Else
                        ' A non-manager with no row here gets the localized "LoginUser_NotUser"
                        ' error.
                        Throw New Exception(iMessage.GetStringLanguage("LoginUser_NotUser", _LanguageType))
                    End If
                End If

                ' The StoreType setting defaults to "0". When it equals "6", a manager's company
                ' id is replaced by the store id.
                Dim storetype As String = ConfigurationManager.AppSettings("StoreType")
                If String.IsNullOrEmpty(storetype) Then storetype = "0"
                If storetype = "6" And LCase(_Userid) = LCase(Business.ManagerUserID) Then _Compid = StoreID
                rdr.Close()
            End If
            db_Login.Disconnect()
            db_Login.Dispose()
        Else
            bln_LogVerify = False
        End If
        Return bln_LogVerify
    End Function
    ''' <summary>
    ''' Signs a user in without a password. It only needs the user to have a row (scoped to StoreID
    ''' when UserCompField is set), then registers the session. It does no license, loginuser or
    ''' online-cap checks.
    ''' </summary>
    Public Overloads Shared Function LoginRedirect(ByVal _Userid As String, ByVal _LanguageType As String, ByVal _ConnectString As String, ByVal StoreID As String, ByVal _SingleLogin As Boolean) As Boolean
        Dim tmp_Compid As String = ""
        Dim tmp_Groupid As String = ""
        Dim tmp_DBType As String = ""
        Dim bln_Login As Boolean = False
        If Trim(_Userid) <> "" Then
            Dim db_Login As BaseDataProvider
            Dim tmp_tablename As String = System.Configuration.ConfigurationManager.AppSettings("UserTable")
            Dim tmp_userid As String = System.Configuration.ConfigurationManager.AppSettings("UserID")
            Dim tmpsql As String = ""
            tmpsql = "select u.compid,u.groupid from " & tmp_tablename & " u"
            tmpsql += " where u." + tmp_userid + " = '" + SqlValue(_Userid) + "'"
            If Not String.IsNullOrEmpty(System.Configuration.ConfigurationManager.AppSettings("UserCompField")) Then
                tmpsql = tmpsql + " and u." + System.Configuration.ConfigurationManager.AppSettings("UserCompField") + "='" + SqlValue(StoreID) + "'"
            End If
            ' Uses the caller's connection string, not the default one.
            db_Login = DbSelector.GetDbClass(_ConnectString)
            Dim rdr As IDataReader = db_Login.GetDataReader(tmpsql)
            If rdr.Read Then
                If Not IsDBNull(rdr("compid")) Then tmp_Compid = rdr("compid") Else tmp_Compid = ""
                If Not IsDBNull(rdr("groupid")) Then tmp_Groupid = rdr("groupid") Else tmp_Groupid = ""
                bln_Login = True
            Else
                bln_Login = False
            End If
            rdr.Close()
            db_Login.Disconnect()
            If bln_Login Then
                ' The database type passed on stays empty.
                AddUserOnline(_Userid, tmp_Compid, tmp_Groupid, _ConnectString, tmp_DBType, _LanguageType, StoreID, _SingleLogin)
            End If
        End If
        Return bln_Login
    End Function
    Public Overloads Shared Function Login(ByVal _Userid As String, ByVal _Password As String, ByVal _LanguageType As String, ByVal _SingleLogin As Boolean) As Boolean
        ' Uses the default connection, the built-in license key literal and an empty store id.
        Return Login(_Userid, _Password, _LanguageType, DefaultConnectString, "_LicenseKey_20090508", "", _SingleLogin)
    End Function
    ''' <summary>
    ''' Verifies the credentials, enforces the store's online cap and then registers the session.
    ''' Errors thrown by LogVerify pass straight through to the caller.
    ''' </summary>
    Public Overloads Shared Function Login(ByVal _Userid As String, ByVal _Password As String, ByVal _LanguageType As String, ByVal _ConnectString As String, ByVal _LicenseKey As String, ByVal StoreID As String, ByVal _SingleLogin As Boolean) As Boolean
        Dim tmp_Compid As String
        Dim tmp_Groupid As String
        Dim tmp_DBType As String
        Dim bln_Login As Boolean = False
        If Trim(_Userid) <> "" Then
            ' Login's own _Userid is passed to a ByRef parameter, so after this call it holds the
            ' stored form of the id, and that form goes to AddUserOnline.
            bln_Login = LogVerify(_Userid, _Password, _LanguageType, _ConnectString, _LicenseKey, StoreID, tmp_Compid, tmp_Groupid, tmp_DBType, _SingleLogin)
            ' The cap is skipped for the manager and for single login. In the single-login case
            ' AddUserOnline removes the user's existing sessions for the store first. And
            ' evaluates every operand.
            If bln_Login = True And LCase(_Userid) <> LCase(Business.ManagerUserID) And (Not _SingleLogin) Then
                bln_Login = LogVerifyMaxOnline(StoreID)
                If bln_Login = False Then
                    ' When the cap is reached the caller gets an exception, not a False return.
                    Throw New Exception(iMessage.GetStringLanguage("EIS_maxonline", _LanguageType))
                End If
            End If
            If bln_Login Then
                AddUserOnline(_Userid, tmp_Compid, tmp_Groupid, _ConnectString, tmp_DBType, _LanguageType, StoreID, _SingleLogin)
            End If
        Else
            bln_Login = False
        End If
        Return bln_Login
    End Function
    ''' <summary>
    ''' Checks the password against the default connection, but stores the caller's _Compid in the
    ''' session instead of the company id read from the table. The store id is empty and there is no
    ''' online-cap check.
    ''' </summary>
    Public Overloads Shared Function Login(ByVal _Userid As String, ByVal _Password As String, ByVal _LanguageType As String, ByVal _Compid As String, ByVal _SingleLogin As Boolean) As Boolean
        Dim tmp_Groupid As String
        Dim bln_Login As Boolean = False
        If Trim(_Userid) <> "" Then
            Dim tmp_Compid As String
            Dim tmp_DBType As String
            If LogVerify(_Userid, _Password, _LanguageType, DefaultConnectString, "_LicenseKey_20090508", "", tmp_Compid, tmp_Groupid, tmp_DBType, _SingleLogin) Then
                AddUserOnline(_Userid, _Compid, tmp_Groupid, DefaultConnectString, tmp_DBType, _LanguageType, "", _SingleLogin)
                bln_Login = True
            Else
                bln_Login = False
            End If
        Else
            bln_Login = False
        End If
        Return bln_Login
    End Function
    Private Overloads Shared Sub AddUserOnline(ByVal _Userid As String, ByVal _Compid As String, ByVal _Groupid As String, _
                                               ByVal _ConnectString As String, ByVal _DBType As String, ByVal _LanguageType As String, _
                                               ByVal StoreID As String)
        ' Same as the full overload with single login turned off.
        AddUserOnline(_Userid, _Compid, _Groupid, _ConnectString, _DBType, _LanguageType, StoreID, False)
    End Sub
    ''' <summary>
    ''' Registers a signed-in session. In order, it picks a session id, writes the
    ''' forms-authentication cookie, optionally removes the user's other sessions for the store,
    ''' then inserts or updates apuserstatus and the in-memory status row. After that it refreshes
    ''' the store cache and stores the user's language. When the isapusercache setting is "1", it
    ''' also caches the user's row in _Apuser.
    ''' </summary>
    Private Overloads Shared Sub AddUserOnline(ByVal _Userid As String, ByVal _Compid As String, ByVal _Groupid As String, _
                                               ByVal _ConnectString As String, ByVal _DBType As String, ByVal _LanguageType As String, _
                                               ByVal StoreID As String, ByVal _SingleLogin As Boolean)
        Dim tmpsql As String
        Dim tmp_sessionid As String = ""
        Dim tmp_id As String
        Dim tUS As DataTable = _ApuserStatus
        Dim apuser As DataTable = _Apuser
        Dim vdr As DataRow

        ' The current session id is reused only when the request is already authenticated under
        ' this same name. In every other case a new GUID is used, so a different identity never
        ' shares the current session's cache rows.
        If (Not HttpContext.Current.User Is Nothing) Then
            If HttpContext.Current.User.Identity.IsAuthenticated Then
                If HttpContext.Current.User.Identity.Name = _Userid Then
                    tmp_sessionid = iUserInfo.SessionID
                Else
                    tmp_sessionid = System.Guid.NewGuid.ToString()
                End If
            Else
                tmp_sessionid = System.Guid.NewGuid.ToString()
            End If
        Else
            tmp_sessionid = System.Guid.NewGuid.ToString()
        End If
        ' Example: session g and store S1 give the user data "g__@@__S1".
        Dim userdata As String = tmp_sessionid + "__@@__" + StoreID
        Dim ticket As FormsAuthenticationTicket
        ' Ticket properties are read-only, so the issued ticket is decrypted and rebuilt with the
        ' same fields plus the user data, then encrypted back into the cookie. The cookie is
        ' persistent.
        Dim Cookie As HttpCookie = FormsAuthentication.GetAuthCookie(_Userid, True)
        Dim oldTicket As FormsAuthenticationTicket = FormsAuthentication.Decrypt(Cookie.Value)

        ticket = New FormsAuthenticationTicket(oldTicket.Version, _
        oldTicket.Name, _
        oldTicket.IssueDate, _
        oldTicket.Expiration, _
        oldTicket.IsPersistent, _
        userdata)
        Cookie.Value = FormsAuthentication.Encrypt(ticket)
        HttpContext.Current.Response.Cookies.Add(Cookie)
        Dim tmp_storeId As String = StoreID
        ' Removal happens before the insert below, so the session just written survives. A reused
        ' session id is removed here too and then added back.
        If _SingleLogin Then RemoveUserOnline(tmp_storeId, _Userid)
        Dim db_Login As BaseDataProvider = DbSelector.GetDbClass(DefaultConnectString)
        Dim rowsum As Integer
        ' The row count for this session id decides between insert and update.
        tmpsql = "select count(*) from apuserstatus where SessionID='" + SqlValue(tmp_sessionid) + "'"
        rowsum = db_Login.ExecuteScalar(tmpsql)
        If rowsum = 0 Then
            tmpsql = "insert into apuserstatus(ApplicationId,Userid,sessionid,dbtype,connectstring,LoginIP,LoginDate,ActiveDate,groupid,compid,LanguageType)"
            tmpsql += " values('" + SqlValue(tmp_storeId) + "','" + SqlValue(_Userid) + "','" + SqlValue(tmp_sessionid) + "','" + SqlValue(_DBType) + "','" + SqlValue(_ConnectString) + "','"
            ' Times are the server's local clock written as text. LoginDate and ActiveDate start
            ' out equal.
            tmpsql += SqlValue(System.Web.HttpContext.Current.Request.UserHostAddress) + "','" + Now.ToString("yyyy-MM-dd HH:mm:ss") + "','" + Now.ToString("yyyy-MM-dd HH:mm:ss") + "','" + SqlValue(_Groupid) + "','" + SqlValue(_Compid) + "','" + SqlValue(_LanguageType) + "')"
        Else
            tmpsql = "Update apuserstatus set LoginIP='" + SqlValue(System.Web.HttpContext.Current.Request.UserHostAddress) + "',LoginDate='" + Now.ToString("yyyy-MM-dd HH:mm:ss") + "',ActiveDate='" + Now.ToString("yyyy-MM-dd HH:mm:ss") + "',"
            tmpsql += "groupid='" + SqlValue(_Groupid) + "',compid='" + SqlValue(_Compid) + "',connectstring='" + SqlValue(_ConnectString) + "',dbtype='" + SqlValue(_DBType) + "',LanguageType='" + SqlValue(_LanguageType) + "' "
            tmpsql += " where SessionID='" + SqlValue(tmp_sessionid) + "'"
        End If
        ' If the database write fails, the in-memory update below still runs.
        Try
            db_Login.ExecuteSQL(tmpsql)
        Catch ex As Exception
        End Try
        vdr = tUS.Rows.Find(tmp_sessionid)
        If vdr Is Nothing Then
            ' The lock is taken only after Find. An error from Rows.Add, such as a duplicate key,
            ' is logged and not rethrown.
            SyncLock tUS
                vdr = tUS.NewRow
                vdr("ApplicationId") = tmp_storeId
                vdr("userid") = _Userid
                vdr("sessionid") = tmp_sessionid
                vdr("dbtype") = _DBType
                vdr("connectstring") = _ConnectString
                vdr("LoginIP") = System.Web.HttpContext.Current.Request.UserHostAddress
                vdr("LoginDate") = Now.ToString("yyyy-MM-dd HH:mm:ss")
                vdr("ActiveDate") = Now.ToString("yyyy-MM-dd HH:mm:ss")
                vdr("groupid") = _Groupid
                vdr("compid") = _Compid
                vdr("LanguageType") = _LanguageType
                Try
                    tUS.Rows.Add(vdr)
                Catch ex As Exception
                    Utility.iMessage.ErrMsgLog("LoginUser.AddUserOnline:Add" + vbCrLf + ex.ToString)
                End Try
            End SyncLock
        Else
            SyncLock tUS
                Try
                    ' On update, ApplicationId and userid are left as they were.
                    vdr.BeginEdit()
                    vdr("dbtype") = _DBType
                    vdr("connectstring") = _ConnectString
                    vdr("LoginIP") = System.Web.HttpContext.Current.Request.UserHostAddress
                    vdr("LoginDate") = Now.ToString("yyyy-MM-dd HH:mm:ss")
                    vdr("ActiveDate") = Now.ToString("yyyy-MM-dd HH:mm:ss")
                    vdr("groupid") = _Groupid
                    vdr("compid") = _Compid
                    vdr("LanguageType") = _LanguageType
                    vdr.EndEdit()
                Catch ex As Exception
                    Utility.iMessage.ErrMsgLog("LoginUser.AddUserOnline:Edit" + vbCrLf + ex.ToString)
                End Try
            End SyncLock
        End If
        tmpsql = "select allowcustom from stores where storeid='" + SqlValue(tmp_storeId) + "'"
        Dim allowcustom As Object
        ' ExecuteScalar returns Nothing when the store has no row, which leaves "0". A DBNull
        ' value becomes an empty string through ToString.
        allowcustom = db_Login.ExecuteScalar(tmpsql)

        db_Login.Disconnect()
        db_Login.Dispose()
        Dim tmpallowcustom As String = "0"
        If Not allowcustom Is Nothing Then tmpallowcustom = allowcustom.ToString()
        ' The shared store cache is keyed by application id. New entries get store type "0".
        Dim stores As DataTable = iUserInfo.GetStores()
        vdr = stores.Rows.Find(tmp_storeId)
        If vdr Is Nothing Then
            SyncLock stores
                vdr = stores.NewRow
                vdr("ApplicationId") = tmp_storeId
                vdr("connectstring") = _ConnectString
                vdr("allowcustom") = tmpallowcustom
                vdr("storetype") = "0"
                Try
                    stores.Rows.Add(vdr)
                Catch ex As Exception

                End Try
            End SyncLock
        Else
            SyncLock stores
                Try
                    vdr.BeginEdit()
                    vdr("connectstring") = _ConnectString
                    vdr("allowcustom") = tmpallowcustom
                    vdr.EndEdit()
                Catch ex As Exception

                End Try
            End SyncLock
        End If

        ' A second provider on the user's own connection string, since the user table is reached
        ' through it.
        db_Login = DbSelector.GetDbClass(_ConnectString)
        Try
            ' The trailing semicolon lets a select be added to the same batch. With caching on,
            ' the batch both updates the language and returns the user's row. Otherwise only the
            ' update is run.
            tmpsql = "update " + Utility.SystemSettings.UserTableName + " set LanguageType='" + SqlValue(_LanguageType) + "' where " + Utility.SystemSettings.UserIDField + "='" + SqlValue(_Userid) + "';"
            If Utility.SystemSettings.GetSetting("isapusercache") = "1" Then
                tmpsql += "select * from " + Utility.SystemSettings.UserTableName + " where " + Utility.SystemSettings.UserIDField + "='" + SqlValue(_Userid) + "'"
                Dim dt As DataTable = db_Login.GetDataTable(tmpsql)
                If dt.Rows.Count > 0 Then
                    SyncLock apuser
                        ' Each column of the first returned row becomes one (session, column name)
                        ' entry. Example: the columns userid and LanguageType give two rows under
                        ' session g.
                        For Each col As DataColumn In dt.Columns
                            Dim _key(1) As Object
                            _key(0) = tmp_sessionid
                            _key(1) = col.ColumnName
                            vdr = apuser.Rows.Find(_key)
                            If vdr IsNot Nothing Then
                                vdr("svalue") = dt.Rows(0).Item(col.ColumnName)
                            Else
                                vdr = apuser.NewRow
                                vdr("sessionid") = tmp_sessionid
                                vdr("sname") = col.ColumnName
                                vdr("svalue") = dt.Rows(0).Item(col.ColumnName)
                                apuser.Rows.Add(vdr)
                            End If
                        Next
                        ' Commits every added or changed cache row at once.
                        apuser.AcceptChanges()
                    End SyncLock
                End If
                dt.Dispose()
            Else
                db_Login.ExecuteSQL(tmpsql)
            End If
        Catch ex As Exception
            ' Any failure in the language or cache step is logged and does not fail the login.
            Utility.iMessage.ErrMsgLog("LoginUser.AddUserOnline:Apuser" + vbCrLf + ex.ToString)
        End Try
        db_Login.Disconnect()
        db_Login.Dispose()

    End Sub
    ''' <summary>
    ''' Removes every session of one user in one store: first from the status table, then their
    ''' cache rows from _Apuser, then from the database. Select returns an empty array when nothing
    ''' matches, which leaves tmp_sql empty and skips the cache step.
    ''' </summary>
    Public Shared Sub RemoveUserOnline(ByVal _Apid As String, ByVal _Userid As String)
        Try
            Dim tmp_sql As String = ""
            Dim tmpRows2() As DataRow = _ApuserStatus.Select("applicationid='" + SqlValue(_Apid) + "' and userid='" + SqlValue(_Userid) + "'")
            If Not tmpRows2 Is Nothing Then
                Try
                    Dim arRDR2 As New ArrayList
                    For Each vdr As DataRow In tmpRows2
                        arRDR2.Add(vdr)
                        If tmp_sql <> "" Then
                            tmp_sql += " or "
                        End If
                        ' Example: sessions s1 and s2 give "sessionid='s1' or sessionid='s2'",
                        ' which is used to select their cache rows.
                        tmp_sql += "sessionid='" + vdr("sessionid") + "'"
                    Next
                    ' Matches are found outside the lock and removed inside it.
                    SyncLock (_ApuserStatus)
                        For Each vdr As DataRow In arRDR2
                            _ApuserStatus.Rows.Remove(vdr)
                        Next
                        _ApuserStatus.AcceptChanges()
                    End SyncLock
                    arRDR2 = Nothing
                Catch ex As Exception
                    Utility.iMessage.ErrMsgLog("apuserstatus:" + ex.ToString)
                End Try
                Try
                    If tmp_sql <> "" Then
                        Dim tmprows() As DataRow = _Apuser.Select(tmp_sql)
                        If Not tmprows Is Nothing Then
                            Dim arRDR As New ArrayList
                            For Each vdr As DataRow In tmprows
                                arRDR.Add(vdr)
                            Next
                            SyncLock (_Apuser)
                                For Each vdr As DataRow In arRDR
                                    _Apuser.Rows.Remove(vdr)
                                Next
                                _Apuser.AcceptChanges()
                            End SyncLock
                        End If
                    End If
                Catch ex As Exception
                    Utility.iMessage.ErrMsgLog("apuser:" + ex.ToString)
                End Try
            End If
            Dim tmpsql As String = ""
            Dim db_Login As BaseDataProvider = DbSelector.GetDbClass(DefaultConnectString)
            ' The database delete runs whatever happened in memory, and matches rows by the
            ' ApplicationId that AddUserOnline stored.
            tmpsql = "Delete from apuserstatus where ApplicationId='" + SqlValue(_Apid) + "' and Userid='" + SqlValue(_Userid) + "'"
            db_Login.ExecuteSQL(tmpsql)
            db_Login.Disconnect()
            db_Login.Dispose()
        Catch ex As Exception
            ' Any error in the whole removal is logged and not rethrown.
            Utility.iMessage.ErrMsgLog("LoginUser.RemoveUserOnLine:" + ex.ToString)
        End Try
    End Sub
    Public Shared Sub RemoveUserOnline(ByVal _SessionID As String)
        ' Removing by session id is left entirely to iUserInfo.
        iUserInfo.RemoveUserOnline(_SessionID)
    End Sub
    Public Shared Sub RemoveUserOnline()
        Try
            ' Removes the current request's session. Any exception is ignored.
            RemoveUserOnline(iUserInfo.SessionID)
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Logout()
        ' Logout is left entirely to iUserInfo.
        iUserInfo.Logout()
    End Sub
End Class
