' Works out a user's permission flags for one program from a PostgreSQL rights database, for
' batch, report and work programs. Each method starts from a default flag string. The manager and
' super user get every flag at once. For any other user, one statement unions their own rights row
' with the rows of their roles, and each row is merged into the running string. Report and work
' failures are written to the error log, while the defaults or partial merge are still returned.
Imports Belneren.Web.Access
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess

Public Class iPgSqlAccess
    Inherits iAccess

    ''' <summary>
    ''' Only single quotes are doubled; with PostgreSQL's default settings a backslash inside an
    ''' ordinary quoted literal is a plain character.
    ''' </summary>
    Private Shared Function SqlValue(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Batch flags sit in the order update, query, checking, taken straight from the select list.
    ''' </summary>
    Public Overrides Function GetRightBatch(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessBatch
        Dim RightStr As String = "000"
        Dim strCmd As String
        ' Both special user IDs are matched ignoring case here.
        If LCase(Userid) = LCase(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            RightStr = "111"
        Else
            strCmd = ""
            Dim dbProvider As BaseDataProvider = Nothing
            Try
                dbProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
                Dim rtab As DataTable
                Dim Rights As String = ""
                '個別使用者有作用權限
                If Not OnlyInRole Then
                    ' coalesce replaces a null flag with '0', so each row fills all three
                    ' positions.
                    strCmd = "select coalesce(updcheck,'0'),coalesce(qrycheck,'0'),coalesce(checking,'0')"
                    strCmd = strCmd & " from apuserright where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    ' union all keeps duplicate rows, which is harmless because merging the same
                    ' flags twice changes nothing.
                    strCmd = strCmd & " union all "
                End If
                '由角色帶來的作用權限
                strCmd = strCmd & "select coalesce(updcheck,'0'),coalesce(qrycheck,'0'),coalesce(checking,'0')"
                strCmd = strCmd & " from aproleright "
                ' Role rows come from every role the user holds in apuserrole; with OnlyInRole
                ' True these are the only rows read.
                strCmd = strCmd & " where  roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"
                strCmd = AccessDbSelector.FormatSql(strCmd)
                rtab = dbProvider.GetDataTable(strCmd)
                Dim onerow As String = ""
                For Each r As DataRow In rtab.Rows
                    ' A row of update '0', query '1', checking '0' joins to "010".
                    onerow = r(0) + r(1) + r(2)
                    RightStr = iStringFunctions.do_Or(RightStr, onerow)
                Next
            Catch ex As Exception
            Finally
                ' Any exception here is caught without logging, so the caller sees the default
                ' "000" or a partial merge.
                If dbProvider IsNot Nothing Then dbProvider.Dispose()
            End Try
        End If
        Return New AccessBatch(RightStr)
    End Function

    Public Overrides Function GetRightReport(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessReport
        ' "00010" grants only the fourth place, the one with no column behind it.
        Dim RightStr As String = "00010"
        Dim strCmd As String
        If LCase(Userid) = LCase(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            RightStr = "11111"
        Else
            strCmd = ""
            Dim dbProvider As BaseDataProvider = Nothing
            Try
                dbProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
                Dim rtab As DataTable
                '個別使用者有作用權限
                If Not OnlyInRole Then
                    strCmd = "select coalesce(qrycheck,'0'),coalesce(rptcheck,'0'),coalesce(updcheck,'0'),coalesce(checking,'0')"
                    strCmd = strCmd & " from apuserright where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    strCmd = strCmd & " union all "
                End If
                '由角色帶來的作用權限
                strCmd = strCmd & "select coalesce(qrycheck,'0'),coalesce(rptcheck,'0'),coalesce(updcheck,'0'),coalesce(checking,'0')"
                strCmd = strCmd & " from aproleright "
                strCmd = strCmd & " where  roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"
                strCmd = AccessDbSelector.FormatSql(strCmd)
                rtab = dbProvider.GetDataTable(strCmd)
                Dim onerow As String = ""
                For Each r As DataRow In rtab.Rows
                    ' With query '1', report '1', update '0', checking '0' the row joins to
                    ' "11010", aligned to the five places of RightStr.
                    onerow = r(0) + r(1) + r(2) + "1" + r(3)
                    RightStr = iStringFunctions.do_Or(RightStr, onerow)
                Next

                rtab.Dispose()
            Catch ex As Exception
                ' The error is logged here, and the method still returns the defaults or the rows
                ' merged before the failure.
                iMessage.ErrMsgLog(ex.Message)
            Finally
                If dbProvider IsNot Nothing Then dbProvider.Dispose()
            End Try
        End If
        Return New AccessReport(RightStr)
    End Function

    Public Overrides Function GetRightWork(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessWork
        ' Position five has no column and is granted by default; the rest follow the select order,
        ' with the literal placed after delete.
        Dim RightStr As String = "0000100000"
        Dim strCmd As String
        '系統經理及超級使用者有所有權限
        If LCase(Userid) = LCase(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            RightStr = "1111111111"
        Else
            strCmd = ""
            Dim dbProvider As BaseDataProvider = Nothing
            Try
                dbProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
                Dim rtab As DataTable
                '個別使用者有作用權限
                If Not OnlyInRole Then
                    strCmd = "Select coalesce(qrycheck,'0'),coalesce(inscheck,'0'),"
                    strCmd = strCmd & "coalesce(updcheck,'0'),coalesce(delcheck,'0'),coalesce(rptcheck,'0'),"
                    strCmd = strCmd & "coalesce(dinscheck,'0'),coalesce(dupdcheck,'0'),coalesce(ddelcheck,'0'),coalesce(checking,'0')"
                    strCmd = strCmd & " from apuserright"
                    strCmd = strCmd & " where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    strCmd = strCmd & " union all "
                End If
                '由角色帶來的作用權限
                strCmd = strCmd & "Select coalesce(qrycheck,'0'),coalesce(inscheck,'0'),"
                strCmd = strCmd & "coalesce(updcheck,'0'),coalesce(delcheck,'0'),coalesce(rptcheck,'0'),"
                strCmd = strCmd & "coalesce(dinscheck,'0'),coalesce(dupdcheck,'0'),coalesce(ddelcheck,'0'),coalesce(checking,'0')"
                strCmd = strCmd & " from aproleright"
                strCmd = strCmd & " where roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"
                strCmd = AccessDbSelector.FormatSql(strCmd)
                rtab = dbProvider.GetDataTable(strCmd)
                Dim onerow As String = ""
                For Each r As DataRow In rtab.Rows
                    ' A row with only checking set joins to "0000" + "1" + "00001" = "0000100001".
                    onerow = r(0) + r(1) + r(2) + r(3) + "1" + r(4) + r(5) + r(6) + r(7) + r(8)
                    RightStr = iStringFunctions.do_Or(RightStr, onerow)
                Next
                rtab.Dispose()
            Catch ex As Exception
                ' This method logs the failure. The caller still receives the defaults, or
                ' the rows merged before the error.
                iMessage.ErrMsgLog(ex.Message)
            Finally
                If dbProvider IsNot Nothing Then dbProvider.Dispose()
            End Try
        End If
        Return New AccessWork(RightStr)
    End Function

End Class
