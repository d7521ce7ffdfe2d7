Imports System.Configuration
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

''' <summary>
''' Users and roles of the rights administration (POP0101 users and their roles, POP0102 roles
''' and their members) and the login check of oisengine. The user table and its fields are the
''' ones the login of LoginUser reads: web.config UserTable, UserID, UserName, UserPwd. Roles are
''' in aprole(roleid, rolename), the roles of a user in apuserrole(userid, roleid). A list of ids
''' handed to UpdateRolesToUser / UpdateUsersInRole is comma separated. BelnerenRightDBSeletor
''' makes the class of the configured database; the SQL below is common to all of them.
''' </summary>
Public MustInherit Class BelnerenRight
    Implements IDisposable

    Protected db As BaseDataProvider = DbSelector.GetDbClass()
    Protected UserTable As String = ConfigurationManager.AppSettings("UserTable")
    Protected UserIDField As String = ConfigurationManager.AppSettings("UserID")
    Protected UserNameField As String = ConfigurationManager.AppSettings("UserName")
    Protected UserPwdField As String = ConfigurationManager.AppSettings("UserPwd")

    ''' <summary>
    ''' True when the user exists, may log in (loginuser not null and not '0') and the stored
    ''' password equals the DES code of Password, as LoginUser.LogVerify checks it.
    ''' </summary>
    Public Overridable Function LogInUser(ByVal Userid As String, ByVal Password As String) As Boolean
        If Trim(Userid) = "" OrElse Userid.IndexOf("'") > -1 Then Return False
        Dim dt As DataTable = db.GetDataTable("select " & UserPwdField & " as pwd,loginuser from " & UserTable & " where " & UserIDField & "='" & Userid & "'")
        If dt.Rows.Count = 0 Then Return False
        Dim r As DataRow = dt.Rows(0)
        If IsDBNull(r("loginuser")) OrElse r("loginuser") = "0" Then Return False
        Dim pwd As String = IIf(IsDBNull(r("pwd")), "", r("pwd"))
        Return pwd = EnOrDecCode.StringEnCode(Password)
    End Function

    Public Overridable Function GetUsers() As DataView
        Return db.GetDataView("select " & UserIDField & " as userid," & UserNameField & " as username from " & UserTable & " order by " & UserIDField)
    End Function

    Public Overridable Function GetRoles() As DataView
        Return db.GetDataView("select roleid,rolename from aprole order by roleid")
    End Function

    ''' <summary>
    ''' A new user, who logs in with Password (kept as LoginUser.LogVerify compares it); with no
    ''' password the user can't log in until one is given.
    ''' </summary>
    Public Overridable Sub InsertUser(ByVal Userid As String, ByVal UserName As String, Optional ByVal Password As String = "")
        ExecuteUserSQL("insert into " & UserTable & "(" & UserIDField & "," & UserNameField & "," & UserPwdField & ") values(@userid,@username,@userpwd)", Userid, UserName, Password)
    End Sub

    ''' <summary>
    ''' The user's name, and the password when one is given (an empty one keeps the old).
    ''' </summary>
    Public Overridable Sub UpdateUser(ByVal Userid As String, ByVal UserName As String, Optional ByVal Password As String = "")
        ExecuteUserSQL("update " & UserTable & " set " & UserNameField & "=@username," & UserPwdField & "=coalesce(@userpwd," & UserPwdField & ") where " & UserIDField & "=@userid", Userid, UserName, Password)
    End Sub

    ''' <summary>
    ''' Runs Sql with the parameters @userid, @username and @userpwd (the code of Password, null
    ''' when it is empty).
    ''' </summary>
    Private Sub ExecuteUserSQL(ByVal Sql As String, ByVal Userid As String, ByVal UserName As String, ByVal Password As String)
        Dim values() As Object = {Userid, UserName, IIf(Password = "", DBNull.Value, EnOrDecCode.StringEnCode(Password))}
        Dim cmd As IDbCommand = db.GetCommand()
        cmd.Parameters.Clear()
        For i As Integer = 0 To 2
            Dim p As IDataParameter = db.GetParameter()
            p.ParameterName = Split("@userid,@username,@userpwd", ",")(i)
            p.DbType = DbType.String
            p.Value = values(i)
            cmd.Parameters.Add(p)
        Next
        Try
            db.ExecuteSQL(Sql)
        Finally
            cmd.Parameters.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the user with its role memberships in one transaction.
    ''' </summary>
    Public Overridable Sub DelUser(ByVal Userid As String)
        Dim sqls As New ArrayList
        sqls.Add("delete from apuserrole where userid='" & Quote(Userid) & "'")
        sqls.Add("delete from " & UserTable & " where " & UserIDField & "='" & Quote(Userid) & "'")
        db.RunSqlTransaction(sqls)
    End Sub

    Public Overridable Function RolesToUser(ByVal Userid As String) As DataView
        Return db.GetDataView("select roleid,rolename from aprole where roleid in (select roleid from apuserrole where userid='" & Quote(Userid) & "') order by roleid")
    End Function

    Public Overridable Function RolesNotToUser(ByVal Userid As String) As DataView
        Return db.GetDataView("select roleid,rolename from aprole where roleid not in (select roleid from apuserrole where userid='" & Quote(Userid) & "') order by roleid")
    End Function

    ''' <summary>
    ''' The user's roles become exactly the ones in RoleList.
    ''' </summary>
    Public Overridable Sub UpdateRolesToUser(ByVal Userid As String, ByVal RoleList As String)
        Dim sqls As New ArrayList
        sqls.Add("delete from apuserrole where userid='" & Quote(Userid) & "'")
        For Each Roleid As String In Split(RoleList, ",")
            If Trim(Roleid) <> "" Then sqls.Add("insert into apuserrole(userid,roleid) values('" & Quote(Userid) & "','" & Quote(Trim(Roleid)) & "')")
        Next
        db.RunSqlTransaction(sqls)
    End Sub

    Public Overridable Function UsersInRole(ByVal Roleid As String) As DataView
        Return db.GetDataView("select " & UserIDField & " as userid," & UserNameField & " as username from " & UserTable & " where " & UserIDField & " in (select userid from apuserrole where roleid='" & Quote(Roleid) & "') order by " & UserIDField)
    End Function

    Public Overridable Function UsersNotInRole(ByVal Roleid As String) As DataView
        Return db.GetDataView("select " & UserIDField & " as userid," & UserNameField & " as username from " & UserTable & " where " & UserIDField & " not in (select userid from apuserrole where roleid='" & Quote(Roleid) & "') order by " & UserIDField)
    End Function

    ''' <summary>
    ''' The role's members become exactly the users in UserList.
    ''' </summary>
    Public Overridable Sub UpdateUsersInRole(ByVal Roleid As String, ByVal UserList As String)
        Dim sqls As New ArrayList
        sqls.Add("delete from apuserrole where roleid='" & Quote(Roleid) & "'")
        For Each Userid As String In Split(UserList, ",")
            If Trim(Userid) <> "" Then sqls.Add("insert into apuserrole(userid,roleid) values('" & Quote(Trim(Userid)) & "','" & Quote(Roleid) & "')")
        Next
        db.RunSqlTransaction(sqls)
    End Sub

    Protected Shared Function Quote(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Disconnect()
        db.Dispose()
    End Sub
End Class

''' <summary>PostgreSQL: the common SQL of BelnerenRight.</summary>
Public Class PgSqlRight
    Inherits BelnerenRight
End Class

''' <summary>SQL Server: the common SQL of BelnerenRight.</summary>
Public Class SqlRight
    Inherits BelnerenRight
End Class

''' <summary>Oracle: the common SQL of BelnerenRight.</summary>
Public Class OracleRight
    Inherits BelnerenRight
End Class

''' <summary>MySql: the common SQL of BelnerenRight.</summary>
Public Class MySqlRight
    Inherits BelnerenRight
End Class

''' <summary>AS400: the common SQL of BelnerenRight.</summary>
Public Class AS400Right
    Inherits BelnerenRight
End Class
