' Builds per-user SQL text and menu row sets for a web application. It covers row-level WHERE
' filters produced by a database function, favorite and shortcut program lists, the user's menu
' style, and the top-level and second-level menus a user may open. Permissions always come from
' two sources combined by a union: direct grants in apuserright, and role grants in aproleright
' reached through apuserrole, each requiring checking='1'. getSubMenuSql supplies that permission
' query to the favorites, shortcut and sub-menu methods, while getSysMenuSql serves the top-level
' menu. When no user ID is passed, several methods fall back to the logged-in user through the
' shared properties that read LoginUser.
Imports System.Data
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Public Class Business
    ''' <summary>
    ''' Compared case-insensitively in both menu methods. This user skips the permission queries and
    ''' sees every program, including ones marked isdisplay='0' in GetSubMenuDataRow.
    ''' </summary>
    Public Shared ReadOnly ManagerUserID As String = "belneren"
    ''' <summary>
    ''' Only GetSubMenuDataRow checks this ID, where the user sees every displayed program without a
    ''' permission query. GetSysMenuDataRow does not check it, so this user goes through the normal
    ''' permission path there.
    ''' </summary>
    Public Shared ReadOnly SuperUserID As String = "admin"

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a '...' SQL literal; for example a'b
    ''' becomes a''b. Column names and menu filters built elsewhere are not passed through here.
    ''' </summary>
    Private Shared Function SqlValue(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
    ''' <summary>
    ''' 获取where的过滤条件
    ''' </summary>
    ''' <param name="TableName"></param>
    ''' <param name="Progid"></param>
    ''' <param name="_UserID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getWhereString(ByVal TableName As String, ByVal Progid As String, Optional ByVal _UserID As String = "") As String
        ' An empty user ID means the user who is currently logged in.
        If _UserID = "" Then
            _UserID = Userid
        End If
        Dim tmpString As String = ""
        Try
            Dim nRowSp As String = ""
            Dim myBaseDataProvider As BaseDataProvider
            Dim tableUserField As String = SystemSettings.UserField
            Dim tableCompField As String = SystemSettings.CompField
            Dim tableGroupField As String = SystemSettings.GroupField
            ' The setting userandcompidfield chooses where the filter's column names come from.
            ' "0" keeps the SystemSettings defaults, "1" may override the user and company columns
            ' from the program's apmodelg record, and "2" returns an empty filter with no database
            ' call. Any other value behaves like "0".
            Select Case SystemSettings.GetSetting("userandcompidfield")
                Case "0"
                Case "1" '指向存储过程的表字段 
                    Try
                        ' If the lookup fails, the error is swallowed and nRowSp stays empty, so
                        ' the default column names are kept.
                        nRowSp = ModularService.GetGid(Progid, "g")
                    Catch ex As Exception
                    End Try
                    If nRowSp <> "" Then
                        Dim drSp As DataRow
                        drSp = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Progid, nRowSp)
                        ' The record's servername column supplies the user field name and its
                        ' dbname column supplies the company field name. A null or empty value
                        ' leaves the default in place.
                        If Not IsDBNull(drSp.Item("servername")) AndAlso drSp.Item("servername") <> "" Then
                            tableUserField = drSp.Item("servername")
                        End If
                        If Not IsDBNull(drSp.Item("dbname")) AndAlso drSp.Item("dbname") <> "" Then
                            tableCompField = drSp.Item("dbname")
                        End If
                    End If
                Case "2"
                    Return ""
            End Select
            ' Runs on the rights connection, the same one the shortcut and menu-style queries use.
            myBaseDataProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
            Dim sqlString As String
            sqlString = ""
            ' Every branch builds the same call, and only SQL Server qualifies the function with
            ' dbo. The function receives the table and program first, then three (column, value)
            ' pairs for group, company and user. Example: Select
            ' getWhereString('T','P01','gcol','G1','ccol','C1','ucol','u1').
            Select Case DbSelector.DataBaseType
                Case DbSelector.DBType.SQLServer
                    sqlString = "Select dbo.getWhereString('" & SqlValue(TableName) & "','" & SqlValue(Progid) & "',"
                    sqlString = sqlString & "'" & tableGroupField & "','" & SqlValue(Groupid) & "',"
                    sqlString = sqlString & "'" & tableCompField & "','" & SqlValue(Compid) & "',"
                    sqlString = sqlString & "'" & tableUserField & "','" & SqlValue(_UserID) & "')"
                Case DbSelector.DBType.Oracle
                    sqlString = "Select getWhereString('" & SqlValue(TableName) & "','" & SqlValue(Progid) & "',"
                    sqlString = sqlString & "'" & tableGroupField & "','" & SqlValue(Groupid) & "',"
                    sqlString = sqlString & "'" & tableCompField & "','" & SqlValue(Compid) & "',"
                    sqlString = sqlString & "'" & tableUserField & "','" & SqlValue(_UserID) & "')"
                Case DbSelector.DBType.Mysql
                    sqlString = "Select getWhereString('" & SqlValue(TableName) & "','" & SqlValue(Progid) & "',"
                    sqlString = sqlString & "'" & tableGroupField & "','" & SqlValue(Groupid) & "',"
                    sqlString = sqlString & "'" & tableCompField & "','" & SqlValue(Compid) & "',"
                    sqlString = sqlString & "'" & tableUserField & "','" & SqlValue(_UserID) & "')"
                Case DbSelector.DBType.sqlServer2008
                    sqlString = "Select getWhereString('" & SqlValue(TableName) & "','" & SqlValue(Progid) & "',"
                    sqlString = sqlString & "'" & tableGroupField & "','" & SqlValue(Groupid) & "',"
                    sqlString = sqlString & "'" & tableCompField & "','" & SqlValue(Compid) & "',"
                    sqlString = sqlString & "'" & tableUserField & "','" & SqlValue(_UserID) & "')"
                Case DbSelector.DBType.PgSql
                    sqlString = "Select getWhereString('" & SqlValue(TableName) & "','" & SqlValue(Progid) & "',"
                    sqlString = sqlString & "'" & tableGroupField & "','" & SqlValue(Groupid) & "',"
                    sqlString = sqlString & "'" & tableCompField & "','" & SqlValue(Compid) & "',"
                    sqlString = sqlString & "'" & tableUserField & "','" & SqlValue(_UserID) & "')"
                Case Else
                    sqlString = "Select getWhereString('" & SqlValue(TableName) & "','" & SqlValue(Progid) & "',"
                    sqlString = sqlString & "'" & tableGroupField & "','" & SqlValue(Groupid) & "',"
                    sqlString = sqlString & "'" & tableCompField & "','" & SqlValue(Compid) & "',"
                    sqlString = sqlString & "'" & tableUserField & "','" & SqlValue(_UserID) & "')"
            End Select
            ' The function's scalar result is returned unchanged as the WHERE filter text.
            tmpString = myBaseDataProvider.ExecuteScalar(sqlString)
            myBaseDataProvider.Disconnect()
        Catch ex As Exception
            ' Any failure is passed on to the caller, so an error is never mistaken for
            ' no filter.
            Throw
        End Try
        Return tmpString
    End Function
    ''' <summary>
    ''' 收藏夹的过滤条件，即用户的所有菜单
    ''' </summary>
    ''' <param name="UserID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getApfavoratesSQL(Optional ByVal UserID As String = "") As String
        ' Returns SQL text without running it. The query selects the user's favorite program IDs
        ' that are still among the programs the user is permitted to open.
        If UserID = "" Then
            UserID = Business.Userid
        End If
        Dim sql As String = ""
        ' Passing an empty menu filter to getSubMenuSql yields every program the user is permitted
        ' to open.
        sql = "select pgid from apfavorates where userid='" & SqlValue(UserID) & "' and isfavorates='1' and pgid in(" & getSubMenuSql("", UserID) & ")"
        Return sql
    End Function

    ''' <summary>
    ''' Runs the query and returns a pgid/pgname table with at most five rows. isShortCut=False
    ''' selects favorites with the same condition as getApfavoratesSQL.
    ''' </summary>
    Public Shared Function getShortcutSQL(Optional ByVal UserID As String = "", Optional ByVal isShortCut As Boolean = True) As DataTable
        Dim sql As String
        Dim dtTmp As DataTable = New DataTable("dt")
        dtTmp.Columns.Add(New DataColumn("pgid", GetType(String)))
        dtTmp.Columns.Add(New DataColumn("pgname", GetType(String)))
        If UserID = "" Then
            UserID = Business.Userid
        End If
        If isShortCut Then
            sql = "select pgid from apfavorates where userid='" & SqlValue(UserID) & "' and isshortcut='1' and pgid in(" & getSubMenuSql("", UserID) & ")"
        Else
            sql = "select pgid from apfavorates where userid='" & SqlValue(UserID) & "' and isfavorates='1' and pgid in(" & getSubMenuSql("", UserID) & ")"
        End If
        Dim db As BaseDataProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
        Dim dt As DataTable = db.GetDataTable(sql)
        Dim RowNum As Integer = 0
        ' Each pgid is looked up in the program table. Missing programs, hidden programs and
        ' lookup errors are skipped, so one bad row does not stop the loop.
        For Each dr As DataRow In dt.Rows
            Try
                Dim drTmp As DataRow = iXmlProvider.SelectDataRowProgramm(dr("pgid"))
                If Not drTmp Is Nothing Then
                    If drTmp("isdisplay") = "1" Then
                        Dim newDr As DataRow
                        newDr = dtTmp.NewRow
                        newDr("pgid") = dr("pgid")
                        newDr("pgname") = drTmp("name")
                        dtTmp.Rows.Add(newDr)
                        RowNum += 1
                        ' The limit counts only rows that were added. With seven results where the
                        ' second is hidden, rows 1, 3, 4, 5 and 6 are added and then the loop
                        ' stops.
                        If RowNum >= 5 Then Exit For
                    End If
                End If
            Catch
            End Try
        Next
        dt.Dispose()
        db.Disconnect()
        Return dtTmp
    End Function
    ''' <summary>
    ''' Returns the user's menu style and falls back to "2" for a null value, an empty value or any
    ''' error. The table and ID column names come from the UserTable and UserID appSettings,
    ''' lowercased.
    ''' </summary>
    Public Shared ReadOnly Property MenuStyle() As String
        Get
            Dim sql As String
            Dim tmpString As String
            Try
                Dim myBaseDataProvider As BaseDataProvider
                Dim UserTable As String = System.Configuration.ConfigurationManager.AppSettings("UserTable").ToLower
                Dim UserIDColumn As String = System.Configuration.ConfigurationManager.AppSettings("UserID").ToLower
                Select Case DbSelector.DataBaseType
                    Case DbSelector.DBType.SQLServer
                        sql = "Select isnull(MenuStyle,'2') from " & UserTable & " where " & UserIDColumn & "='" & SqlValue(Business.Userid) & "'"
                    Case DbSelector.DBType.Oracle
                        sql = "Select NVL(MenuStyle,'2') from " & UserTable & " where " & UserIDColumn & "='" & SqlValue(Business.Userid) & "'"
                    Case DbSelector.DBType.Mysql
                        sql = "Select ifnull(MenuStyle,'2') from " & UserTable & " where " & UserIDColumn & "='" & SqlValue(Business.Userid) & "'"
                    Case DbSelector.DBType.sqlServer2008
                        ' This branch and the Else branch do not map null in SQL. A null value
                        ' reaches CStr, which raises, and the Catch then returns "2".
                        sql = "Select MenuStyle from " & UserTable & " where " & UserIDColumn & "='" & SqlValue(Business.Userid) & "'"
                    Case DbSelector.DBType.PgSql
                        sql = "Select coalesce(MenuStyle,'2') from " & UserTable & " where " & UserIDColumn & "='" & SqlValue(Business.Userid) & "'"
                    Case Else
                        sql = "Select MenuStyle from " & UserTable & " where " & UserIDColumn & "='" & SqlValue(Business.Userid) & "'"
                End Select

                myBaseDataProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
                tmpString = CStr(myBaseDataProvider.ExecuteScalar(sql))
                myBaseDataProvider.Disconnect()
            Catch
                tmpString = "2"
            End Try
            ' In VB, Nothing compares equal to "", so either test covers a missing value.
            If tmpString = "" Or tmpString Is Nothing Then
                tmpString = "2"
            End If
            Return tmpString
        End Get
    End Property
    ''' <summary>
    ''' Builds SQL text listing every pgid the user is permitted through direct grants or roles. SQL
    ''' Server uses UNION ALL inside a derived table and deduplicates with the outer DISTINCT, while
    ''' the other types rely on UNION. An unlisted database type leaves the string empty before it
    ''' goes to FormatSql.
    ''' </summary>
    Public Shared Function getSysMenuSql(ByVal _Userid As String) As String
        Dim sqlstring As String = ""
        Select Case DbSelector.DataBaseType
            Case DbSelector.DBType.SQLServer
                sqlstring = "Select distinct pgid from ("
                sqlstring &= "Select distinct apuserright.pgid  from apuserright "
                sqlstring &= " where checking='1' and  userid='" & SqlValue(_Userid) & "'"
                sqlstring &= " Union all "
                sqlstring &= "Select distinct pgid  from aproleright "
                sqlstring &= " where checking='1' and roleid in(select roleid from apuserrole where  userid='" & SqlValue(_Userid) & "')"
                sqlstring &= ") as V"
            Case DbSelector.DBType.Oracle
                sqlstring = "Select distinct apuserright.pgid  from apuserright "
                sqlstring &= " where checking='1' and  userid='" & SqlValue(_Userid) & "'"
                sqlstring &= " Union "
                sqlstring &= "Select distinct pgid  from aproleright "
                sqlstring &= " where checking='1' and roleid in(select roleid from apuserrole where  userid='" & SqlValue(_Userid) & "')"
            Case DbSelector.DBType.sqlServer2008
                sqlstring = "Select distinct apuserright.pgid  from apuserright "
                sqlstring &= " where checking='1' and  userid='" & SqlValue(_Userid) & "'"
                sqlstring &= " Union "
                sqlstring &= "Select distinct pgid  from aproleright "
                sqlstring &= " where checking='1' and roleid in(select roleid from apuserrole where  userid='" & SqlValue(_Userid) & "')"
            Case DbSelector.DBType.Mysql
                sqlstring = "Select distinct apuserright.pgid  from apuserright "
                sqlstring &= " where checking='1' and  userid='" & SqlValue(_Userid) & "'"
                sqlstring &= " Union "
                sqlstring &= "Select distinct pgid  from aproleright "
                sqlstring &= " where checking='1' and roleid in(select roleid from apuserrole where  userid='" & SqlValue(_Userid) & "')"
            Case DbSelector.DBType.Access
                sqlstring = "Select distinct apuserright.pgid  from apuserright "
                sqlstring &= " where checking='1' and  userid='" & SqlValue(_Userid) & "'"
                sqlstring &= " Union "
                sqlstring &= "Select distinct pgid  from aproleright "
                sqlstring &= " where checking='1' and roleid in(select roleid from apuserrole where  userid='" & SqlValue(_Userid) & "')"
            Case DbSelector.DBType.PgSql
                sqlstring = "Select distinct apuserright.pgid  from apuserright "
                sqlstring &= " where checking='1' and  userid='" & SqlValue(_Userid) & "'"
                sqlstring &= " Union "
                sqlstring &= "Select distinct pgid  from aproleright "
                sqlstring &= " where checking='1' and roleid in(select roleid from apuserrole where  userid='" & SqlValue(_Userid) & "')"
        End Select
        Return AccessDbSelector.FormatSql(sqlstring)
    End Function
    ''' <summary>
    ''' 取二级菜单的在权限中的子菜单的ID
    ''' </summary>
    ''' <param name="_menufilter">需要在该集合中的菜单</param>
    ''' <param name="_Userid">用户ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function getSubMenuSql(ByVal _menufilter As String, ByVal _Userid As String) As String
        Dim sqlString As String = ""
        sqlString = sqlString & "Select distinct pgid  from apuserright "
        If _menufilter = "" Then
            sqlString = sqlString & "  where  checking='1' and  userid='" & SqlValue(_Userid) & "'"
        Else
            sqlString = sqlString & "  where pgid in (" & _menufilter & ") and checking='1' and  userid='" & SqlValue(_Userid) & "'"
        End If
        sqlString = sqlString & " union "
        sqlString = sqlString & " Select distinct pgid  from aproleright "
        If _menufilter = "" Then
            sqlString = sqlString & "  where  checking='1' and roleid in(select roleid from apuserrole where userid='" & SqlValue(_Userid) & "')"
        Else
            sqlString = sqlString & "  where pgid in (" & _menufilter & ") and checking='1' and roleid in(select roleid from apuserrole where userid='" & SqlValue(_Userid) & "')"
        End If
        Return AccessDbSelector.FormatSql(sqlString)
    End Function
    ''' <summary>
    ''' 取系统菜单,并过滤不显示的菜单
    ''' </summary>
    ''' <param name="Userid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSysMenuDataRow(ByVal Userid As String) As DataRow()
        Dim drs As DataRow() = Nothing
        Dim menufilter As String
        If LCase(Userid) = LCase(ManagerUserID) Then
            drs = iXmlProvider.SelectRecordsRunTime("approcess", "", "", "porder asc")
        ElseIf iUserInfo.StoreType = "6" Or iUserInfo.OnlyQuery Then
            drs = iXmlProvider.SelectRecordsRunTime("approcess", "", "", "porder asc")
        Else
            Dim dr As IDataReader = Nothing
            Dim myBaseDataProvider As BaseDataProvider
            myBaseDataProvider = DbSelector.GetDbClass()
            Try
                menufilter = ""
                Dim sqlString As String
                sqlString = getSysMenuSql(Userid)
                dr = myBaseDataProvider.GetDataReader(sqlString)
                Dim tmpPid As String
                Dim drTmp As DataRow
                While dr.Read
                    tmpPid = ""
                    Try
                        ' Maps a permitted program to its parent pid, but only when the program is
                        ' displayed.
                        drTmp = ModularService.GetApModel(dr.Item("pgid"))
                        If drTmp("isdisplay") = "1" Then
                            tmpPid = drTmp("pid")
                        End If
                    Catch
                    End Try
                    ' When the lookup fails or the program is hidden, tmpPid stays empty, so a
                    ' single pid='' term is added. The IndexOf check keeps each pid from being
                    ' added more than once.
                    If menufilter.IndexOf("pid='" & tmpPid & "' or ") = -1 Then
                        menufilter = menufilter & "pid='" & tmpPid & "' or "
                    End If
                End While
                dr.Close()
            Catch
                ' Any error while reading clears the filter, so no menu rows are returned.
                menufilter = ""
            Finally
                myBaseDataProvider.Dispose()
            End Try
            If Trim(menufilter) <> "" Then
                ' Removes the last "or ", leaving a trailing space that the filter tolerates. For
                ' example, "pid='A' or pid='B' or " becomes "pid='A' or pid='B' ".
                menufilter = Left(menufilter, Len(menufilter) - 3)
            End If
            ' drs stays Nothing when the filter is empty, so callers must handle a Nothing result.
            If Trim(menufilter) <> "" Then
                drs = iXmlProvider.SelectRecordsRunTime("approcess", "", menufilter, "porder asc")
            End If
        End If
        Return drs
    End Function
    ''' <summary>
    ''' 取主菜单的代码字串
    ''' </summary>
    ''' <param name="Pid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMenuCodeString(ByVal Pid As String) As System.Collections.Specialized.NameValueCollection
        Dim drs As DataRow()
        drs = iXmlProvider.SelectRecordsRunTime("apmenu", "", "pid='" & Pid & "'", "porder asc")
        Dim nvCollect As System.Collections.Specialized.NameValueCollection = New System.Collections.Specialized.NameValueCollection()
        For Each dr As DataRow In drs
            nvCollect.Add(dr("code"), iMessage.GetTitle(dr("titlekey"), dr("name")))
        Next
        drs = Nothing
        Return nvCollect
    End Function


    ''' <summary>
    ''' Same as the three-argument overload with no extra filter expression.
    ''' </summary>
    Public Overloads Shared Function GetSubMenuDataRow(ByVal Userid As String, ByVal Pid As String) As DataRow()
        Return GetSubMenuDataRow(Userid, Pid, "")
    End Function
    ''' <summary>
    ''' 取二级菜单，并过滤权限
    ''' </summary>
    ''' <param name="Userid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetSubMenuDataRow(ByVal Userid As String, ByVal Pid As String, ByVal filterExpresion As String) As DataRow()
        Dim dtTmp As DataTable = iXmlProvider.GetDataTableProgramm()
        Dim drs As DataRow()
        If LCase(Userid) = LCase(ManagerUserID) Then
            If filterExpresion = "" Then
                drs = dtTmp.Select("pid='" & Pid & "'", "apmenucode,porder")
            Else
                drs = dtTmp.Select("pid='" & Pid & "' and " & filterExpresion & "", "apmenucode,porder")
            End If
        ElseIf LCase(Userid) = LCase(SuperUserID) Then
            If filterExpresion = "" Then
                drs = dtTmp.Select("pid='" & Pid & "' and isdisplay<>'0'", "apmenucode,porder ASC")
            Else
                drs = dtTmp.Select("pid='" & Pid & "' and isdisplay<>'0' and " & filterExpresion & "", "apmenucode,porder ASC")
            End If
        ElseIf iUserInfo.StoreType = "6" Or iUserInfo.OnlyQuery Then
            If filterExpresion = "" Then
                drs = dtTmp.Select("pid='" & Pid & "' and isdisplay<>'0'", "apmenucode,porder ASC")
            Else
                drs = dtTmp.Select("pid='" & Pid & "' and isdisplay<>'0' and " & filterExpresion & "", "apmenucode,porder ASC")
            End If
        Else
            Dim menufilter As String = ""
            Try
                Dim menuSql As String = ""
                Dim sqlString As String
                If filterExpresion = "" Then
                    ' Collects the displayed candidates, which already have filterExpresion
                    ' applied, before any database access.
                    drs = dtTmp.Select("pid='" & Pid & "' and isdisplay<>'0'", "porder ASC")
                Else
                    drs = dtTmp.Select("pid='" & Pid & "' and isdisplay<>'0' and " & filterExpresion & "", "porder ASC")
                End If
                For Each dr As DataRow In drs
                    If menuSql = "" Then
                        ' Builds the quoted ID list that getSubMenuSql expects, for example 'P01'
                        ' ,'P02'.
                        menuSql = "'" + dr("pgid") + "' "
                    Else
                        menuSql += ",'" + dr("pgid") + "'"
                    End If
                Next
                If menuSql <> "" Then
                    Dim myDataProvider As BaseDataProvider
                    Dim pgDt As DataTable
                    myDataProvider = DbSelector.GetDbClass()
                    sqlString = getSubMenuSql(menuSql, Userid)
                    pgDt = myDataProvider.GetDataTable(sqlString)
                    menufilter = ""
                    For Each pgDr As DataRow In pgDt.Rows
                        ' The quote and trailing comma in the search make it match whole IDs only,
                        ' so P1 is not treated as already present when 'P10', is.
                        If menufilter.IndexOf("'" + pgDr.Item("pgid") + "',") = -1 Then
                            menufilter += "'" + pgDr.Item("pgid") + "',"
                        End If
                    Next
                    pgDt.Dispose()
                    If menufilter <> "" Then
                        ' Produces, for example, pgid in ('P01','P02') for DataTable.Select.
                        menufilter = "pgid in (" & Left(menufilter, Len(menufilter) - 1) & ")"
                    End If
                    myDataProvider.Dispose()
                End If
            Catch
            End Try
            ' "1=0" matches no rows, so Select returns an empty array rather than Nothing. This
            ' covers users with no permissions and any swallowed error.
            If menufilter = "" Then
                menufilter = "1=0"
            Else
                ' The permitted pgids were taken from candidates that already had the isdisplay
                ' and filterExpresion conditions, so only pid needs to be added again here.
                menufilter = "pid='" & Pid.ToString() & "' and " & menufilter
            End If
            drs = dtTmp.Select(menufilter, "apmenucode,porder ASC")
        End If
        dtTmp.Dispose()
        Return drs
    End Function
    ''' <summary>
    ''' Reads and writes LoginUser.Groupid directly, and getWhereString sends this value as the
    ''' group filter value.
    ''' </summary>
    Public Shared Property Groupid() As String
        Get
            Return LoginUser.Groupid
        End Get
        Set(ByVal Value As String)
            LoginUser.Groupid = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores nothing, so Userid always reflects LoginUser.Userid.
    ''' </summary>
    Public Shared Property Userid() As String
        Get
            Return LoginUser.Userid
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes LoginUser.Compid directly, and getWhereString sends this value as the
    ''' company filter value.
    ''' </summary>
    Public Shared Property Compid() As String
        Get
            Return LoginUser.Compid
        End Get
        Set(ByVal Value As String)
            LoginUser.Compid = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only pass-through to iUserInfo.isDisplaySession.
    ''' </summary>
    Public Shared ReadOnly Property isDisplaySession() As Boolean
        Get
            Return iUserInfo.isDisplaySession
        End Get
    End Property
End Class
