' Builds permission flag strings for a program and user in three shapes (batch, report and work),
' each wrapped in its matching access object. All three methods take the same path. The manager
' and super user IDs get every flag set. Anyone else has rows read from apuserright (unless
' OnlyInRole) and from aproleright for every role the user holds in apuserrole. Each row's flags
' are folded into a default string with iStringFunctions.do_Or. Lookup errors are swallowed, so
' the default string comes back, and the provider is disposed in the Finally block.
Imports Belneren.Web.Access
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Utility

Public Class iSqlAccess
    Inherits iAccess


#Region "GetRight GetRightBatch、GetRightReport、GetRightWork"

    Public Overrides Function GetRightBatch(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As Belneren.Web.Access.AccessBatch
        ' Flags are positional (updcheck, qrycheck, checking), matching the select order below.
        ' '000' is what a user with no matching rows, or a failed lookup, receives.
        Dim strResult As String = "000"
        Dim Sql As String
        Dim DB As Belneren.Web.DataAccess.BaseDataProvider
        Dim Roleright As DataTable
        Dim strRight, UpdRight As String
        Dim drow As System.Data.DataRow
        Dim ex As Exception
        ' The manager ID is matched case-sensitively and the super user ID case-insensitively
        ' through LCase. Userid must not be Nothing, because Equals is called on it.
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            strResult = "111"
        Else
            Sql = ""
            Try
                DB = DbSelector.GetDbClass(LoginUser.RightConnectString)
                UpdRight = ""
                ' With OnlyInRole the user's own grants are left out and only role grants count.
                ' Otherwise both selects are joined by union all, so one query and one loop cover
                ' them.
                If Not OnlyInRole Then
                    Sql = "select isnull(updcheck,'0'),isnull(qrycheck,'0'),isnull(checking,'0')"
                    Sql = Sql & " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgramID, "'", "''") & "'"
                    Sql = Sql & " union all "
                End If
                Sql = Sql & "select isnull(updcheck,'0'),isnull(qrycheck,'0'),isnull(checking,'0')"
                Sql = Sql & " from aproleright "
                Sql = Sql & " where  roleid in(select roleid from apuserrole where userid = '" & Replace(Userid, "'", "''") & "') and pgid = '" & Replace(ProgramID, "'", "''") & "'"
                Sql = AccessDbSelector.FormatSql(Sql)
                Roleright = DB.GetDataTable(Sql)
                strRight = ""
                For Each drow In Roleright.Rows
                    ' isnull turns missing flags into '0', so each row yields exactly three
                    ' characters. For example, updcheck '1', qrycheck '0' and checking '0' give
                    ' '100'.
                    strRight = drow.Item(0) + drow.Item(1) + drow.Item(2)
                    ' Rows are folded into strResult one at a time, so the final string reflects
                    ' every matching user and role row, not just the last one.
                    strResult = iStringFunctions.do_Or(strResult, strRight)
                Next
            Catch ex
            Finally
                If Not DB Is Nothing Then DB.Dispose()
            End Try
        End If
        Return New Belneren.Web.Access.AccessBatch(strResult)
    End Function

    Public Overrides Function GetRightReport(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As Belneren.Web.Access.AccessReport
        ' Positions are qrycheck, rptcheck, updcheck, a fixed fourth flag, then checking. The
        ' default already has that fixed position set to '1'.
        Dim strResult As String = "00010"
        Dim Sql As String
        Dim DB As Belneren.Web.DataAccess.BaseDataProvider
        Dim Roleright As DataTable
        Dim strRight As String
        Dim drow As System.Data.DataRow
        Dim ex As Exception
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            strResult = "11111"
        Else
            Sql = ""
            Try
                DB = DbSelector.GetDbClass(LoginUser.RightConnectString)
                If Not OnlyInRole Then
                    Sql = "select isnull(qrycheck,'0'),isnull(rptcheck,'0'),isnull(updcheck,'0'),isnull(checking,'0')"
                    Sql = Sql & " from apuserright where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgramID, "'", "''") & "'"
                    Sql = Sql & " union all "
                End If
                Sql = Sql & "select isnull(qrycheck,'0'),isnull(rptcheck,'0'),isnull(updcheck,'0'),isnull(checking,'0')"
                Sql = Sql & " from aproleright "
                Sql = Sql & " where  roleid in(select roleid from apuserrole where userid = '" & Replace(Userid, "'", "''") & "') and pgid = '" & Replace(ProgramID, "'", "''") & "'"
                Sql = AccessDbSelector.FormatSql(Sql)
                Roleright = DB.GetDataTable(Sql)
                strRight = ""
                For Each drow In Roleright.Rows
                    ' The literal '1' fills the fourth position so each row string lines up with
                    ' strResult. For example, '0','1','0','0' becomes '01010'.
                    strRight = drow.Item(0) + drow.Item(1) + drow.Item(2) + "1" + drow.Item(3)
                    strResult = iStringFunctions.do_Or(strResult, strRight)
                Next
                Roleright.Dispose()
            Catch ex
            Finally
                If Not DB Is Nothing Then DB.Dispose()
            End Try
        End If
        Return New Belneren.Web.Access.AccessReport(strResult)
    End Function

    Public Overrides Function GetRightWork(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As Belneren.Web.Access.AccessWork
        ' Ten positions: qrycheck, inscheck, updcheck, delcheck, a fixed '1', rptcheck, dinscheck,
        ' dupdcheck, ddelcheck, checking.
        Dim strResult As String = "0000100000"
        Dim Sql As String
        Dim DB As Belneren.Web.DataAccess.BaseDataProvider
        Dim Roleright As DataTable
        Dim strRight As String
        Dim drow As System.Data.DataRow
        Dim ex As Exception
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            strResult = "1111111111"
        Else
            Sql = ""
            Try
                DB = DbSelector.GetDbClass(LoginUser.RightConnectString)
                If Not OnlyInRole Then
                    Sql = "Select isnull(qrycheck,'0'),isnull(inscheck,'0'),"
                    Sql = Sql & "isnull(updcheck,'0'),isnull(delcheck,'0'),isnull(rptcheck,'0'),"
                    Sql = Sql & "isnull(dinscheck,'0'),isnull(dupdcheck,'0'),isnull(ddelcheck,'0'),isnull(checking,'0')"
                    Sql = Sql & " from apuserright"
                    Sql = Sql & " where userid = '" & Replace(Userid, "'", "''") & "' and pgid = '" & Replace(ProgramID, "'", "''") & "'"
                    Sql = Sql & " union all "
                End If
                Sql = Sql & "Select isnull(qrycheck,'0'),isnull(inscheck,'0'),"
                Sql = Sql & "isnull(updcheck,'0'),isnull(delcheck,'0'),isnull(rptcheck,'0'),"
                Sql = Sql & "isnull(dinscheck,'0'),isnull(dupdcheck,'0'),isnull(ddelcheck,'0'),isnull(checking,'0')"
                Sql = Sql & " from aproleright"
                Sql = Sql & " where roleid in(select roleid from apuserrole where userid = '" & Replace(Userid, "'", "''") & "') and pgid = '" & Replace(ProgramID, "'", "''") & "'"
                Sql = AccessDbSelector.FormatSql(Sql)
                Roleright = DB.GetDataTable(Sql)
                strRight = ""
                For Each drow In Roleright.Rows
                    ' Nine columns plus the literal '1' in the fifth slot give a ten-character
                    ' string aligned with strResult. If all columns are '0', the row yields
                    ' '0000100000'.
                    strRight = drow.Item(0) + drow.Item(1) + drow.Item(2) + drow.Item(3) + "1" + drow.Item(4) + drow.Item(5) + drow.Item(6) + drow.Item(7) + drow.Item(8)
                    strResult = iStringFunctions.do_Or(strResult, strRight)
                Next
                Roleright.Dispose()
            Catch ex
            Finally
                ' DB stays Nothing when GetDbClass throws, which is why it is checked before
                ' Dispose.
                If Not DB Is Nothing Then DB.Dispose()
            End Try
        End If
        Return New Belneren.Web.Access.AccessWork(strResult)
    End Function

#End Region 'GetRight GetRightBatch、GetRightReport、GetRightWork

End Class
