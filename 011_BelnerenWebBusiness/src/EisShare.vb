Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility
Imports Belneren.Web.Business

Namespace Global
    ''' <summary>
    ''' Helpers shared by the portal pages (EIPFREE Login, EIS default/logout/MainMenu/UserInfo). It
    ''' sits in the global namespace, where the pages of both portals call it without an import.
    ''' </summary>
    Public NotInheritable Class EisShare
        Private Sub New()
        End Sub

        Private Shared Function SqlValue(ByVal value As String) As String
            Return Replace(value, "'", "''")
        End Function

        ''' <summary>
        ''' Writes one row to aploginlog: the user, the kind of entry (A SSO login, B login without
        ''' password, C login, D single login, E logout), whether it is a login (True) or a logout
        ''' (False), the time and the client address. A failure is logged and never stops the caller.
        ''' </summary>
        Public Shared Sub WriteLoginLog(ByVal _Userid As String, ByVal _LogType As String, ByVal _IsLogin As Boolean)
            WriteLoginLog(_Userid, _LogType, _IsLogin, LoginUser.ConnectString)
        End Sub

        Public Shared Sub WriteLoginLog(ByVal _Userid As String, ByVal _LogType As String, ByVal _IsLogin As Boolean, ByVal _ConnectString As String)
            Try
                Dim ip As String = ""
                If System.Web.HttpContext.Current IsNot Nothing Then ip = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim sql As String = "insert into aploginlog(userid,logtype,islogin,logdate,loginip) values('" & SqlValue(_Userid) & "','" & SqlValue(_LogType) & "','" & IIf(_IsLogin, "1", "0") & "','" & Now.ToString("yyyy-MM-dd HH:mm:ss") & "','" & SqlValue(ip) & "')"
                Dim db As BaseDataProvider = DbSelector.GetDbClass(_ConnectString)
                db.ExecuteSQL(sql)
                db.Disconnect()
                db.Dispose()
            Catch ex As Exception
                iMessage.ErrMsgLog("EisShare.WriteLoginLog:" & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' SQL giving the name of the logged-in user from the user table named in SystemSettings.
        ''' </summary>
        Public Shared Function UserNameSQL() As String
            Return "select " & SystemSettings.UserNameField & " from " & SystemSettings.UserTableName & " where " & SystemSettings.UserIDField & "='" & SqlValue(Business.Userid) & "'"
        End Function

        ''' <summary>
        ''' SQL giving the short name of the logged-in user's company from the company table named
        ''' in SystemSettings.
        ''' </summary>
        Public Shared Function CompNameSQL() As String
            Return "select " & SystemSettings.CompShortNameField & " from " & SystemSettings.CompTableName & " where " & SystemSettings.CompIDField & "='" & SqlValue(Business.Compid) & "'"
        End Function

        ''' <summary>
        ''' SQL giving the documents of the logged-in user's company that wait in the approval flow
        ''' (apapproveh, opened by WorkFlow/CheckHandle.aspx): programid, hid, compid, name, uname.
        ''' </summary>
        Public Shared Function HIDSQL() As String
            Return "select h.prg_name as programid,h.hid,h.compid,h.prg_name as name,coalesce(u.uname,'') as uname from apapproveh h left join apuser u on u.userid=h.adduser where h.compid='" & SqlValue(Business.Compid) & "' order by h.prg_name,h.hid"
        End Function

        ''' <summary>
        ''' The logged-in user's name, or "" when the user table has none.
        ''' </summary>
        Public Shared Function UserName() As String
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Dim obj As Object = db.ExecuteScalar(UserNameSQL())
            db.Disconnect()
            db.Dispose()
            If obj Is Nothing OrElse IsDBNull(obj) Then Return ""
            Return CStr(obj)
        End Function
    End Class
End Namespace
