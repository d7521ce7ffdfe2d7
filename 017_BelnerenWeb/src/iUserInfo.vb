' Keeps the logged-in sessions, their stores and, optionally, each user's record in shared
' in-memory DataTables. These are loaded once from the apuserstatus and stores tables when the
' class is first used. Request-time properties read the current forms ticket to find the session
' row, fall back to defaults or call Logout when there is none, and most of them refresh the row's
' ActiveDate. A five-minute timer writes activity, group and company back to apuserstatus, and it
' drops sessions idle longer than the cookie timeout from memory and from the database. Writers
' guard the shared tables with SyncLock on the table objects.
Imports System.ComponentModel

''' <summary>
''' Every member is Shared, so all requests and the timer thread work on the same three tables.
''' </summary>
Public Class iUserInfo
    'User Status
    Shared _ApuserStatus As DataTable = New DataTable()
    'Current User Settings
    Shared _Apuser As DataTable = New DataTable()
    'For clear UserStatus'
    Shared _Timer As New System.Timers.Timer()
    ''' <summary>
    ''' One row per store used by a loaded session, keyed by ApplicationId; allowcustom holds "1" or
    ''' "0", and storetype holds the StoreType application setting or "0".
    ''' </summary>
    Shared _ApStores As DataTable = New DataTable()
    Shared _ApplicationId As String = ""
    ''' <summary>
    ''' Runs once, before any member is first used. Any exception in the outer Try is only logged,
    ''' so the tables can stay empty and the cleanup timer may never be started.
    ''' </summary>
    Shared Sub New()

        Dim _Dbclass As DataAccess.BaseDataProvider

        With _ApuserStatus
            .Columns.Add("ApplicationId", GetType(String))

            Dim dc, _sessioncol As System.Data.DataColumn

            .Columns.Add("userid", GetType(String))
            _sessioncol = .Columns.Add("sessionid", GetType(String))
            .Columns.Add("dbtype", GetType(String))
            .Columns.Add("connectstring", GetType(String))
            .Columns.Add("LoginIP", GetType(String))
            .Columns.Add("LoginDate", GetType(String))
            .Columns.Add("ActiveDate", GetType(String))
            .Columns.Add("groupid", GetType(String))
            .Columns.Add("compid", GetType(String))
            .Columns.Add("LanguageType", GetType(String))
            ' onlyquery is not copied from the database, so every loaded row starts at the default
            ' "0", and only the OnlyQuery setter changes it.
            dc = New DataColumn("onlyquery", GetType(String))
            dc.AllowDBNull = False
            dc.DefaultValue = "0"
            .Columns.Add(dc)

            ' Keyed by session id: GetUserRow, RemoveUserOnline and OnlyQuery find rows with
            ' Rows.Find on it, and a second row with the same id fails Rows.Add.
            .PrimaryKey = New DataColumn() {_sessioncol}
        End With

        With _ApStores
            .Columns.Add("ApplicationId", GetType(String))
            .Columns.Add("connectstring", GetType(String))
            .Columns.Add("allowcustom", GetType(String))
            .Columns.Add("storetype", GetType(String))

            .PrimaryKey = New DataColumn() {.Columns("ApplicationId")}
        End With

        ' On PostgreSQL, key lookups become case-sensitive like the database's own comparisons;
        ' otherwise DataTable lookups ignore case.
        If DataAccess.DbSelector.DataBaseType = DataAccess.DbSelector.DBType.PgSql Then
            _ApStores.CaseSensitive = True
            _ApuserStatus.CaseSensitive = True
        End If

        Try
            _Dbclass = DataAccess.DbSelector.GetDbClass(DefaultConnectString)
            Dim _data As DataTable = _Dbclass.GetDataTable("select * from apuserstatus")


            SyncLock _ApuserStatus
                For Each _row As DataRow In _data.Rows
                    With _ApuserStatus
                        Dim _newrow As DataRow
                        _newrow = .NewRow
                        _newrow("ApplicationId") = _row("ApplicationId")
                        _newrow("userid") = _row("userid")
                        _newrow("sessionid") = _row("sessionid")
                        _newrow("dbtype") = _row("dbtype")
                        _newrow("connectstring") = _row("connectstring")
                        _newrow("LoginIP") = _row("LoginIP")
                        _newrow("LoginDate") = _row("LoginDate")
                        _newrow("ActiveDate") = _row("ActiveDate")
                        _newrow("groupid") = _row("groupid")
                        _newrow("compid") = _row("compid")
                        _newrow("LanguageType") = _row("LanguageType")

                        Try
                            ' A row with a duplicate or null session id breaks the primary key; it
                            ' is logged and skipped, so the remaining rows still load.
                            .Rows.Add(_newrow)
                        Catch ex As Exception
                            Utility.iMessage.ErrMsgLog("LoginUser New ApuserStatus:" & ex.ToString())
                        End Try

                    End With
                Next
            End SyncLock

            SyncLock _ApStores
                ' Only stores referenced by at least one stored session are cached, and the Find
                ' check skips store ids already present.
                _data = _Dbclass.GetDataTable("select storeid,connectstring,allowcustom from stores where storeid in(select ApplicationId from apuserstatus)")
                For Each _row As DataRow In _data.Rows
                    If _ApStores.Rows.Find(_row("storeid")) Is Nothing Then
                        Dim _newrow As DataRow
                        _newrow = _ApStores.NewRow()
                        _newrow("ApplicationId") = _row("storeid")
                        _newrow("connectstring") = _row("connectstring")
                        ' Any non-null database value, even an empty one, gives "1"; only NULL
                        ' gives "0".
                        _newrow("allowcustom") = IIf(IsDBNull(_row("allowcustom")), "0", "1")
                        ' Every store gets the same storetype from configuration. The StoreType
                        ' setter can later change one store's value, in memory only.
                        Dim _chk As String = System.Configuration.ConfigurationManager.AppSettings("StoreType")

                        If String.IsNullOrEmpty(_chk) Then _chk = "0"
                        _newrow("storetype") = _chk

                        Try
                            _ApStores.Rows.Add(_newrow)
                        Catch ex As Exception
                            Utility.iMessage.ErrMsgLog("LoginUser New ApStores:" & ex.ToString())
                        End Try
                    End If

                Next
            End SyncLock

            _data.Dispose()

            _Timer.Enabled = True
            ' 1000 * 60 * 5 = 300000 ms. The handler stops the timer on entry and restarts it on
            ' exit, so a slow run never overlaps the next tick.
            _Timer.Interval = 1000 * 60 * 5
            AddHandler _Timer.Elapsed, AddressOf Timer_Elapsed

            _Timer.Start()


            Dim _sessionid As DataColumn = _Apuser.Columns.Add("sessionid", GetType(String))
            Dim _settingname, _settingvalue As DataColumn

            _settingname = _Apuser.Columns.Add("sname", GetType(String))
            _settingvalue = _Apuser.Columns.Add("svalue", GetType(String))

            ' One row per column of the user's record, keyed by session id plus column name, so a
            ' session holds as many rows as the user table has columns.
            _Apuser.PrimaryKey = New DataColumn() {_sessionid, _settingname}
            _Apuser.CaseSensitive = DataAccess.DbSelector.DataBaseType = DataAccess.DbSelector.DBType.PgSql

            ' The user cache is filled only when the isapusercache setting is "1"; otherwise
            ' _Apuser stays empty.
            If Utility.SystemSettings.GetSetting("isapusercache") = "1" Then
                For Each _row As DataRow In _ApuserStatus.Rows
                    Dim _isql As String

                    ' A session without its own connect string reads its user from the default
                    ' database.
                    Dim _connectstring As String = IIf(IsDBNull(_row("connectstring")), DefaultConnectString, _row("connectstring"))
                    Dim _Dbclass2 As DataAccess.BaseDataProvider = Nothing
                    Try
                        _Dbclass2 = DataAccess.DbSelector.GetDbClass(_connectstring)
                        ' Single quotes in the user id are doubled to keep the SQL literal intact,
                        ' so ab'c is sent as ab''c.
                        _isql = "Select * from " & Belneren.Web.Utility.SystemSettings.UserTableName & " where " & Utility.SystemSettings.UserIDField & "='" & Replace(_row("userid").ToString(), "'", "''") & "'"
                        Dim _data2 As DataTable = _Dbclass2.GetDataTable(_isql)
                        ' Only the first matching user row is used; each column value is stored as
                        ' text, and a value that fails to convert is stored as an empty string.
                        If _data2.Rows.Count > 0 Then
                            For Each _col As DataColumn In _data2.Columns
                                Dim _row2 As DataRow
                                _row2 = _Apuser.NewRow()
                                _row2("sessionid") = _row("sessionid")
                                _row2("sname") = _col.ColumnName
                                Try
                                    _row2("svalue") = _data2.Rows(0).Item(_col.ColumnName).ToString()
                                Catch ex As Exception
                                    _row2("svalue") = ""
                                End Try
                                Try
                                    ' A session and name pair that is already present is skipped
                                    ' without logging.
                                    _Apuser.Rows.Add(_row2)
                                Catch ex As Exception
                                    'do nothing
                                End Try
                            Next
                        End If
                        _data2.Dispose()
                    Catch ex As Exception
                        ' A failure for one session is logged and the loop goes on to the next;
                        ' the Finally releases that session's provider either way.
                        Utility.iMessage.ErrMsgLog("Import Users total:" & vbCrLf & ex.Message)
                    Finally
                        If Not _Dbclass2 Is Nothing Then
                            _Dbclass2.Disconnect()
                            _Dbclass2.Dispose()
                        End If
                    End Try
                Next
            End If
            _data.Dispose()
            _Dbclass.Disconnect()
            _Dbclass.Dispose()
        Catch ex As Exception
            Utility.iMessage.ErrMsgLog("LoginUser New Total:" & vbCrLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the shared table itself, so callers see and can change the live store cache.
    ''' </summary>
    Public Shared ReadOnly Property [GetStores]() As DataTable
        Get
            Return _ApStores
        End Get
    End Property
    ''' <summary>
    ''' False for an empty id or an uncached store; True only when allowcustom is exactly "1".
    ''' </summary>
    Public Shared ReadOnly Property StoreAllowCustom(ByVal Storeid As String) As Boolean
        Get
            If String.IsNullOrEmpty(Storeid) Then Return False
            Dim _row As DataRow = [GetStores].Rows.Find(Storeid)
            If _row Is Nothing Then Return False
            Return _row("allowcustom") = "1"
        End Get
    End Property
    ''' <summary>
    ''' The key is matched against _ApuserStatus, whose primary key is sessionid, and the
    ''' parameterless overload passes the current SessionID.
    ''' </summary>
    Public Shared Property OnlyQuery(ByVal Storeid As String) As Boolean
        Get
            ' "0" converts to False for the Boolean result, so an empty key reads as not
            ' query-only.
            If String.IsNullOrEmpty(Storeid) Then Return "0"
            Dim _row As DataRow = GetUserStatus.Rows.Find(Storeid)
            If _row Is Nothing Then Return False
            Return _row("onlyquery") = "1"
        End Get
        Set(ByVal value As Boolean)
            ' Unknown keys are ignored. The new value lives only in memory, because the timer's
            ' update statement does not include onlyquery.
            Dim _row As DataRow = GetUserStatus.Rows.Find(Storeid)
            If Not _row Is Nothing Then
                SyncLock _row
                    _row.BeginEdit()
                    _row("onlyquery") = IIf(value, "1", "0")
                    _row.EndEdit()
                End SyncLock
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies to the session named in the current request's forms ticket.
    ''' </summary>
    Public Shared Property OnlyQuery() As Boolean
        Get
            Return OnlyQuery(SessionID)
        End Get
        Set(ByVal value As Boolean)
            OnlyQuery(SessionID) = value
        End Set
    End Property
    ''' <summary>
    ''' Returns "0" for an empty or uncached store id, the same value a store gets when StoreType is
    ''' not configured.
    ''' </summary>
    Public Shared Property StoreType(ByVal Storeid As String) As String
        Get
            If String.IsNullOrEmpty(Storeid) Then Return "0"
            Dim _row As DataRow = [GetStores].Rows.Find(Storeid)
            If _row Is Nothing Then Return "0"
            Return _row("storetype")
        End Get
        Set(ByVal value As String)
            Dim _row As DataRow = [GetStores].Rows.Find(Storeid)
            If Not _row Is Nothing Then
                SyncLock _row
                    _row.BeginEdit()
                    _row("storetype") = value
                    _row.EndEdit()
                End SyncLock
            End If
        End Set
    End Property
    ''' <summary>
    ''' Uses the store id carried in the current ticket; an empty ApplicationId reads as "0" and
    ''' makes the setter do nothing.
    ''' </summary>
    Public Shared Property StoreType() As String
        Get
            Return StoreType(ApplicationId)
        End Get
        Set(ByVal value As String)
            StoreType(ApplicationId) = value
        End Set
    End Property
    ''' <summary>
    ''' Stops the timer first so no tick starts while this run is still working. The final Start
    ''' sits outside the Try, so the cycle continues even after an error.
    ''' </summary>
    Private Shared Sub Timer_Elapsed(ByVal sender As Object, ByVal e As System.EventArgs)
        _Timer.Stop()
        Try
            Dim _Dbclass As DataAccess.BaseDataProvider
            Dim _ClearSession As New ArrayList()
            Dim _ChangeSql As New ArrayList()
            Dim _DevideMins As Integer
            Dim _nowtime As String
            Dim _olddate As DateTime

            SyncLock _ApuserStatus
            ' The scan runs under the table lock, so request threads that lock the table cannot
            ' add or remove rows during the loop.
            _ApuserStatus.AcceptChanges()

            For Each _row As DataRow In _ApuserStatus.Rows
                ' CookieTimeOut is treated as a number of minutes.
                _DevideMins = CType(Utility.SystemSettings.CookieTimeOut, Integer)

                _nowtime = _row("ActiveDate").ToString
                _olddate = Now().AddMinutes(-_DevideMins)

                ' Timestamps are compared as text, and the fixed-width yyyy-MM-dd HH:mm:ss form
                ' makes text order follow time order. With a 20-minute timeout at 10:30:00, the
                ' cutoff is 10:10:00: a session last active at 10:05:00 that day is cleared, and
                ' one active at 10:12:00 is kept.
                If _nowtime < _olddate.ToString("yyyy-MM-dd HH:mm:ss") Then
                    _ClearSession.Add(_row("sessionid"))
                Else
                    ' The database row is updated only when its stored ActiveDate is not newer
                    ' than the cached one, so newer activity already written is not rolled back.
                    ' Group changes made only in memory reach the database here.
                    _ChangeSql.Add("update apuserstatus set " &
                                   "ActiveDate='" & Replace(_row("ActiveDate").ToString(), "'", "''") &
                                   "',groupid='" & Replace(_row("groupid").ToString(), "'", "''") &
                                   "',compid='" & Replace(_row("compid").ToString(), "'", "''") &
                                   "' where sessionid='" & Replace(_row("sessionid").ToString(), "'", "''") & "'" &
                                   " and ActiveDate<='" & Replace(_row("ActiveDate").ToString(), "'", "''") & "'")
                End If
            Next
            End SyncLock

            Try
                _Dbclass = DataAccess.DbSelector.GetDbClass(DefaultConnectString)
                ' All updates run as one transaction. A failure is logged, and the expired
                ' sessions below are removed anyway.
                _Dbclass.RunSqlTransaction(_ChangeSql)
                _Dbclass.Disconnect()
                _Dbclass.Dispose()

            Catch ex As Exception
                Utility.iMessage.ErrMsgLog("Timer_Elapsed ActiveDate:" & vbCrLf & ex.Message)
            End Try

            ' Removal happens after the lock is released, so each session's database delete runs
            ' outside the table-wide lock.
            For Each _SessionID As String In _ClearSession
                RemoveUserOnline(_SessionID)
            Next

            _ClearSession = Nothing

        Catch ex As Exception
            Utility.iMessage.ErrMsgLog("Timer_Elapsed:" & vbCrLf & ex.Message)
        End Try
        _Timer.Start()
    End Sub
    ''' <summary>
    ''' Removes the session's status row, all of its cached user rows and its apuserstatus row. Each
    ''' step runs even when the session is not cached, and any failure is logged rather than thrown.
    ''' </summary>
    Public Shared Sub RemoveUserOnline(ByVal _SessionID As String)
        Try
            Dim _row As DataRow = _ApuserStatus.Rows.Find(_SessionID)
            If Not _row Is Nothing Then
                SyncLock _ApuserStatus
                    _ApuserStatus.Rows.Remove(_row)
                    _ApuserStatus.AcceptChanges()
                End SyncLock
            End If

            ' Select returns an empty array when the session has no cached rows, so the removal
            ' loop does nothing.
            Dim _foundrows As DataRow() = _Apuser.Select("sessionid='" & Replace(_SessionID, "'", "''") & "'")
            If Not _foundrows Is Nothing Then
                SyncLock _Apuser
                    For Each _row_u As DataRow In _foundrows
                        _Apuser.Rows.Remove(_row_u)
                    Next
                    _Apuser.AcceptChanges()
                End SyncLock
            End If

            Dim _sql As String

            _sql = "Delete from apuserstatus where sessionid='" & Replace(_SessionID, "'", "''") & "'"

            Dim _Dbclass As DataAccess.BaseDataProvider
            _Dbclass = DataAccess.DbSelector.GetDbClass(DefaultConnectString)
            Try
                ' The Finally closes the provider even when the delete fails; the failure itself
                ' goes to the outer Catch.
                _Dbclass.ExecuteSQL(_sql)
            Finally
                _Dbclass.Disconnect()
                _Dbclass.Dispose()
            End Try

        Catch ex As Exception
            Utility.iMessage.ErrMsgLog("LoginUser.RemoveUserOnLine:" & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the live shared session table that every request and the timer use.
    ''' </summary>
    Public Shared Function GetUserStatus() As DataTable
        Return _ApuserStatus
    End Function
    Public Shared Function GetUsers() As DataTable
        Return _Apuser
    End Function
    Private Shared Function TicketUserData() As String()
        Dim _userdata As String
        Dim _Identity As System.Web.Security.FormsIdentity
        Try
            _Identity = System.Web.HttpContext.Current.User.Identity
            _userdata = _Identity.Ticket.UserData

            Return Split(_userdata, "__@@__")
        Catch ex As Exception
            iUserInfo.Logout()
            Return Nothing
        End Try
    End Function
    Public Shared ReadOnly Property SessionID() As String
        Get
            Try
                ' When the ticket read returned Nothing, indexing it throws and lands here, which
                ' gives "".
                Return TicketUserData()(0)
            Catch ex As Exception
                Logout()
                Return ""
            End Try
        End Get
    End Property
    Public Shared ReadOnly Property ApplicationId() As String
        Get
            ' Without a ticket TicketUserData has sent the request to the login page and gives
            ' Nothing: there is no store.
            Dim _userdata() As String = TicketUserData()
            If _userdata Is Nothing Then Return ""
            Return _userdata(1)
        End Get
    End Property
    ''' <summary>
    ''' Each successful read counts as activity: it refreshes the session's ActiveDate, which delays
    ''' its expiry in Timer_Elapsed.
    ''' </summary>
    Public Shared ReadOnly Property Userid() As String
        Get
            Dim _userid As String = ""
            Try
                _userid = System.Web.HttpContext.Current.User.Identity.Name
                ' An empty name or an unauthenticated identity is treated as a missing login.
                If _userid = "" Or _userid Is Nothing Or _
                    System.Web.HttpContext.Current.User.Identity.IsAuthenticated = False Then
                    Throw New Exception("Logout")
                End If
            Catch ex As Exception
                iUserInfo.Logout()
                Return ""
            End Try


            iUserInfo.UpdateActiveDate()

            Return _userid

        End Get
    End Property
    Private Shared Function GetUserRow() As DataRow
        ' Nothing when the timer expired the session or it was never loaded; IsRedirecToLogin
        ' reports that case as True.
        Dim _row As DataRow = _ApuserStatus.Rows.Find(SessionID)
        Return _row
    End Function
    Public Shared ReadOnly Property IsRedirecToLogin() As Boolean
        Get
            Return GetUserRow() Is Nothing
        End Get
    End Property
    <Description("User Default ConnectString")> _
    Public Shared ReadOnly Property ConnectString() As String
        Get
            Dim _connectingstring As String = ""
            ' A missing session row triggers Logout first; if Logout returns, the property still
            ' yields the default connect string.
            If IsRedirecToLogin Then
                Logout()
            End If
            If System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                Dim _row As DataRow
                _row = GetUserRow()
                If Not _row Is Nothing Then
                    _connectingstring = _row("connectstring").ToString()
                End If
            Else
                Logout()
            End If
            ' An empty connect string, or no session row at all, falls back to the ConnectString
            ' application setting.
            If _connectingstring = "" Then _connectingstring = DefaultConnectString
            UpdateActiveDate()
            Return _connectingstring
        End Get
    End Property
    <Description("System Default ConnectString")> _
    Public Shared ReadOnly Property DefaultConnectString() As String
        Get
            Return System.Configuration.ConfigurationManager.AppSettings("ConnectString")
        End Get
    End Property
    <Description("System Default ConnectString")> _
    Public Shared ReadOnly Property RightConnectString() As String
        Get
            ' Gives the session's connect string through ConnectString, with its logout and
            ' activity side effects, not the system default.
            Return ConnectString
        End Get
    End Property
    Public Shared ReadOnly Property LanguageType(ByVal _Userid As String) As String
        Get

            ' Starts from the configured default culture, and uses the session row's LanguageType
            ' instead when a row exists and the value is not empty.
            Dim _LanguageType As String = Belneren.Web.Utility.Configuration.GetConfig.DefaultCultureName
            If System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                Dim _row As DataRow
                _row = GetUserRow()
                SyncLock _ApuserStatus
                    If Not _row Is Nothing Then
                        _LanguageType = _row("LanguageType").ToString()
                    End If
                End SyncLock
                _row = Nothing

            Else
                Logout()
            End If

            If _LanguageType = "" Or _LanguageType Is Nothing Then
                _LanguageType = Belneren.Web.Utility.Configuration.GetConfig.DefaultCultureName
            End If
            Return _LanguageType
        End Get
    End Property
    Public Shared ReadOnly Property LanguageType() As String
        Get
            ' Reading Userid first validates the login and refreshes ActiveDate; the language
            ' itself is then read from the current session row.
            Return LanguageType(Userid)
        End Get
    End Property

    Public Shared Property Groupid() As String
        Get

            ' A missing session row triggers Logout; if Logout returns, the getter yields "".
            If IsRedirecToLogin Then
                Logout()
            End If

            Dim _groupid As String = ""
            If System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                Dim _row As DataRow
                _row = GetUserRow()
                If Not _row Is Nothing Then
                    _groupid = _row("groupid")
                End If
            Else
                Logout()
            End If

            Return _groupid
        End Get
        Set(ByVal value As String)
            ' The setter changes only the cached row; Timer_Elapsed writes the new group to
            ' apuserstatus on its next run.
            If System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                Dim _row As DataRow
                _row = GetUserRow()
                SyncLock _ApuserStatus
                    If Not _row Is Nothing Then
                        _row("groupid") = value
                    End If
                End SyncLock
            End If
        End Set
    End Property
    Public Shared Property Compid() As String
        Get

            If IsRedirecToLogin Then
                Logout()
            End If

            Dim _compid As String = ""
            If System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                Dim _row As DataRow
                _row = GetUserRow()
                If Not _row Is Nothing Then
                    _compid = _row("compid")
                End If
            Else
                Logout()
            End If
            Return _compid
        End Get
        Set(ByVal value As String)
            ' Unlike Groupid, the new company id is written to apuserstatus at once as well as to
            ' the cache. A database failure is swallowed, leaving the timer's next write-back to
            ' store the cached value.
            If System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                Dim _row As DataRow
                _row = GetUserRow()
                If Not _row Is Nothing Then
                    Utility.iMessage.ErrMsgLog("iUserInfo.Compid:" & SessionID)
                    SyncLock _ApuserStatus
                        _row("compid") = value
                    End SyncLock
                    Try
                        Dim _Dbclass As DataAccess.BaseDataProvider
                        Dim _sql As String
                        _Dbclass = DataAccess.DbSelector.GetDbClass(DefaultConnectString)
                        _sql = "update apuserstatus set compid='" & Replace(value, "'", "''") & "' where sessionid='" & Replace(SessionID, "'", "''") & "'"
                        _Dbclass.ExecuteSQL(_sql)
                        _Dbclass.Disconnect()
                        _Dbclass.Dispose()

                    Catch ex As Exception
                    End Try
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stamps the current session row with local time in the yyyy-MM-dd HH:mm:ss text form that
    ''' Timer_Elapsed compares; without a row nothing happens.
    ''' </summary>
    Public Shared Sub UpdateActiveDate()
        Try
            Dim _row As DataRow
            _row = GetUserRow()
            If Not _row Is Nothing Then
                SyncLock _ApuserStatus
                    _row("ActiveDate") = Now().ToString("yyyy-MM-dd HH:mm:ss")
                End SyncLock
            End If
        Catch ex As Exception
            Utility.iMessage.ErrMsgLog("Belneren.Web.iUserInfo.UpdateActiveDate:" & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Signs out an authenticated user and redirects to the login URL, adding StoreID when the
    ''' ticket carries a store id.
    ''' </summary>
    Public Shared Sub Logout()


        Try
            If System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                System.Web.Security.FormsAuthentication.SignOut()
                If ApplicationId = "" Then
                    System.Web.HttpContext.Current.Response.Redirect(System.Web.Security.FormsAuthentication.LoginUrl)
                Else
                    System.Web.HttpContext.Current.Response.Redirect(System.Web.Security.FormsAuthentication.LoginUrl & "?StoreID=" & ApplicationId)
                End If
            Else
                ' An unauthenticated request goes to the login page configured for forms
                ' authentication.
                System.Web.Security.FormsAuthentication.RedirectToLoginPage()
            End If
        Catch ex As System.Threading.ThreadAbortException
            ' The redirect ends the request by aborting its thread: that is no failure to redirect,
            ' and a second redirect here would abort it again while the first abort is handled.
            Throw
        Catch ex As Exception
            ' Any other failure is logged and a plain redirect to the login page is tried once
            ' more; a failure there is only logged.
            Utility.iMessage.ErrMsgLog("Belneren.Web.iUserInfo.LogOut:" & ex.ToString)
            Try
                System.Web.Security.FormsAuthentication.RedirectToLoginPage()
            Catch ex2 As Exception
                Utility.iMessage.ErrMsgLog("Belneren.Web.iUserInfo.LogOut2:" & ex2.ToString)
            End Try

        End Try


    End Sub

    ''' <summary>
    ''' True unless the EIP setting equals EIPFREE, ignoring letter case.
    ''' </summary>
    Public Shared ReadOnly Property isDisplaySession() As Boolean
        Get
            Return (Utility.SystemSettings.GetSetting("EIP").ToUpper() <> "EIPFREE")
        End Get
    End Property
End Class
