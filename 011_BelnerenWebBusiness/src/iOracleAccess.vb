' Works out a user's permission flags for one program from an Oracle rights database, for batch,
' report and work programs. Each method begins with a default flag string. The manager and super
' user are given all flags with no query. Any other user's own row and role rows are fetched in a
' single statement and merged row by row. The final string is wrapped in AccessBatch, AccessReport
' or AccessWork. SqlValue prepares every value that goes between quotes in these statements.
Imports Belneren.Web.Access
Imports Belneren.Web.Utility
Imports Belneren.Web.DataAccess

Public Class iOracleAccess
    Inherits iAccess

    ''' <summary>
    ''' Only single quotes are doubled, since an Oracle string literal gives a backslash no special
    ''' meaning; "D'Arcy" becomes "D''Arcy".
    ''' </summary>
    Private Shared Function SqlValue(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' The three batch flags are update, query and checking, and the default "000" grants none of
    ''' them.
    ''' </summary>
    Public Overrides Function GetRightBatch(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessBatch
        Dim RightStr As String = "000"
        Dim strCmd As String
        ' The super user ID is compared ignoring case, but the manager ID must match exactly.
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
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
                    ' NVL turns a null flag into '0', so every row yields exactly three characters
                    ' to line up with RightStr.
                    strCmd = "select NVL(updcheck,'0'),NVL(qrycheck,'0'),NVL(checking,'0')"
                    strCmd = strCmd & " from apuserright where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    ' The union all only joins the user's own row to the role query when
                    ' OnlyInRole is False.
                    strCmd = strCmd & " union all "
                End If
                '由角色帶來的作用權限
                strCmd = strCmd & "select NVL(updcheck,'0'),NVL(qrycheck,'0'),NVL(checking,'0')"
                strCmd = strCmd & " from aproleright "
                ' The subquery gathers every role assigned to the user, so one role row per
                ' matching role can come back.
                strCmd = strCmd & " where  roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"
                strCmd = AccessDbSelector.FormatSql(strCmd)
                rtab = dbProvider.GetDataTable(strCmd)
                Dim onerow As String = ""
                For Each r As DataRow In rtab.Rows
                    onerow = r(0) + r(1) + r(2)
                    ' Rows are merged into RightStr one at a time; if the table is empty the
                    ' default stands.
                    RightStr = iStringFunctions.do_Or(RightStr, onerow)
                Next
            Catch ex As Exception
            Finally
                ' The provider is released even when the query throws; nothing is logged, and the
                ' caller gets the defaults or the rows merged before the failure.
                If dbProvider IsNot Nothing Then dbProvider.Dispose()
            End Try

        End If
        Return New AccessBatch(RightStr)

    End Function

    Public Overrides Function GetRightReport(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessReport
        ' Report flags are query, report, update, a position with no column that is always "1",
        ' then checking.
        Dim RightStr As String = "00010"
        Dim strCmd As String
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            RightStr = "11111"
        Else
            strCmd = ""
            Dim dbProvider As BaseDataProvider = Nothing
            Try
                dbProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
                Dim rtab As DataTable
                '個別使用者有作用權限
                If Not OnlyInRole Then
                    strCmd = "select NVL(qrycheck,'0'),NVL(rptcheck,'0'),NVL(updcheck,'0'),NVL(checking,'0')"
                    strCmd = strCmd & " from apuserright where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    strCmd = strCmd & " union all "
                End If
                '由角色帶來的作用權限
                strCmd = strCmd & "select NVL(qrycheck,'0'),NVL(rptcheck,'0'),NVL(updcheck,'0'),NVL(checking,'0')"
                strCmd = strCmd & " from aproleright "
                strCmd = strCmd & " where  roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"
                strCmd = AccessDbSelector.FormatSql(strCmd)
                rtab = dbProvider.GetDataTable(strCmd)
                Dim onerow As String = ""
                For Each r As DataRow In rtab.Rows
                    ' A row of query '0', report '1', update '0', checking '1' joins to "01011",
                    ' matching the five places of RightStr.
                    onerow = r(0) + r(1) + r(2) + "1" + r(3)
                    RightStr = iStringFunctions.do_Or(RightStr, onerow)
                Next
                rtab.Dispose()
            Catch ex As Exception
            Finally
                If dbProvider IsNot Nothing Then dbProvider.Dispose()
            End Try

        End If
        Return New AccessReport(RightStr)
    End Function

    Public Overrides Function GetRightWork(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessWork
        ' The default sets only position five, which has no column and is filled with "1" in every
        ' row below.
        Dim RightStr As String = "0000100000"
        Dim strCmd As String
        '系統經理及超級使用者有所有權限
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            ' Ten "1"s cover query, insert, update, delete, the fixed slot, report, the three
            ' d-prefixed flags and checking.
            RightStr = "1111111111"
        Else
            strCmd = ""
            Dim dbProvider As BaseDataProvider = Nothing
            Try
                dbProvider = DbSelector.GetDbClass(LoginUser.RightConnectString)
                Dim rtab As DataTable
                '個別使用者有作用權限
                If Not OnlyInRole Then
                    strCmd = "Select NVL(qrycheck,'0'),NVL(inscheck,'0'),"
                    strCmd = strCmd & "NVL(updcheck,'0'),NVL(delcheck,'0'),NVL(rptcheck,'0'),"
                    strCmd = strCmd & "NVL(dinscheck,'0'),NVL(dupdcheck,'0'),NVL(ddelcheck,'0'),NVL(checking,'0')"
                    strCmd = strCmd & " from apuserright"
                    strCmd = strCmd & " where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    strCmd = strCmd & " union all "
                End If
                '由角色帶來的作用權限
                strCmd = strCmd & "Select NVL(qrycheck,'0'),NVL(inscheck,'0'),"
                strCmd = strCmd & "NVL(updcheck,'0'),NVL(delcheck,'0'),NVL(rptcheck,'0'),"
                strCmd = strCmd & "NVL(dinscheck,'0'),NVL(dupdcheck,'0'),NVL(ddelcheck,'0'),NVL(checking,'0')"
                strCmd = strCmd & " from aproleright"
                strCmd = strCmd & " where roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"
                strCmd = AccessDbSelector.FormatSql(strCmd)
                rtab = dbProvider.GetDataTable(strCmd)
                Dim onerow As String = ""
                For Each r As DataRow In rtab.Rows
                    ' Nine columns plus the literal make ten characters; update alone set gives
                    ' "0010100000".
                    onerow = r(0) + r(1) + r(2) + r(3) + "1" + r(4) + r(5) + r(6) + r(7) + r(8)
                    RightStr = iStringFunctions.do_Or(RightStr, onerow)
                Next
                rtab.Dispose()
            Catch ex As Exception
            Finally
                If dbProvider IsNot Nothing Then dbProvider.Dispose()
            End Try

        End If
        Return New AccessWork(RightStr)
    End Function

End Class
