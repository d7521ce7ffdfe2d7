' Builds the DB2 rights strings for one user and program as flag strings. Each method starts from
' a fixed default and returns all ones for the manager or super user. Otherwise it unions the
' user's apuserright row (skipped when OnlyInRole is True) with the aproleright rows of the user's
' roles, scopes the query through AccessDbSelector.FormatSql, and folds each row into the default
' with do_Or. Exceptions inside the query block are swallowed, so a failed query returns the
' default or a partly folded string, and the provider is disposed in Finally.
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Access
Imports Belneren.Web.Utility.iStringFunctions

Public Class iDb2Access
    Inherits iAccess

    ''' <summary>
    ''' Doubles single quotes so user and program ids stay inside their SQL literals; Nothing
    ''' becomes an empty string.
    ''' </summary>
    Private Shared Function SqlValue(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    Public Overrides Function GetRightBatch(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessBatch
        Dim RightTemp As String = "000"
        '判断是管理员若是则返回所有权限
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            RightTemp = "111"
        Else
            Dim sqlstr As String = ""
            Dim DBAccess As BaseDataProvider = Nothing
            Try
                'check user Group 
                DBAccess = DbSelector.GetDbClass(LoginUser.RightConnectString)
                Dim dt As DataTable
                Dim str2 As String
                Dim strtemp As String
                strtemp = ""
                ' The role half is always queried. The union all joins the per-user half to it, so
                ' both selects must return the same columns in the same order.
                If Not OnlyInRole Then
                    sqlstr = "select updcheck,qrycheck,isnull(checking,'0')"

                    sqlstr = sqlstr & " from apuserright where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    sqlstr = sqlstr & " union all "
                End If

                sqlstr = sqlstr & "select updcheck,qrycheck,isnull(checking,'0')"
                sqlstr = sqlstr & " from aproleright "
                sqlstr = sqlstr & " where  roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"

                ' FormatSql adds the application filter after each lowercase where, including the
                ' one inside the apuserrole subquery.
                sqlstr = AccessDbSelector.FormatSql(sqlstr)
                dt = DBAccess.GetDataTable(sqlstr)
                str2 = ""
                For Each row As DataRow In dt.Rows
                    ' Batch flags come in this order: updcheck, qrycheck, then checking (a null
                    ' checking is read as "0"). When no rows come back, the result stays "000".
                    str2 = row.Item(0) + row.Item(1) + row.Item(2)
                    RightTemp = do_Or(RightTemp, str2)
                Next
            Catch ex As Exception

            Finally
                If DBAccess IsNot Nothing Then DBAccess.Dispose()
            End Try
        End If

        Return New AccessBatch(RightTemp)
    End Function

    Public Overrides Function GetRightReport(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessReport
        ' Position four is a constant "1" both in this default and in every row built below, so no
        ' row contributes a different value there.
        Dim RightTemp As String = "00010"
        'QUERYCHECK,RPTCHECK,UPDATECHECK,DELCHECK,CHECKING
        '判断是管理员若是则返回所有权限
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            RightTemp = "11111"
        Else
            Dim sqlstr As String = ""
            Dim DBAccess As BaseDataProvider = Nothing
            Try
                'check user Group 
                DBAccess = DbSelector.GetDbClass(LoginUser.RightConnectString)
                Dim dt As DataTable
                Dim str2 As String
                If Not OnlyInRole Then
                    sqlstr = "select qrycheck,rptcheck,updcheck,isnull(checking,'0')"
                    sqlstr = sqlstr & " from apuserright where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    sqlstr = sqlstr & " union all "
                End If

                sqlstr = sqlstr & "select qrycheck,rptcheck,updcheck,isnull(checking,'0')"
                sqlstr = sqlstr & " from aproleright "
                sqlstr = sqlstr & " where  roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"

                sqlstr = AccessDbSelector.FormatSql(sqlstr)
                dt = DBAccess.GetDataTable(sqlstr)
                str2 = ""
                For Each row As DataRow In dt.Rows
                    ' Example: qrycheck "1", rptcheck "0", updcheck "1" and checking "0" give
                    ' "101" + "1" + "0" = "10110".
                    str2 = row.Item(0) + row.Item(1) + row.Item(2) + "1" + row.Item(3)
                    RightTemp = do_Or(RightTemp, str2)
                Next
                ' If GetDataTable throws, the catch skips this Dispose.
                dt.Dispose()
            Catch ex As Exception

            Finally
                If DBAccess IsNot Nothing Then DBAccess.Dispose()
            End Try
        End If

        Return New AccessReport(RightTemp)
    End Function

    Public Overrides Function GetRightWork(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessWork
        ' The ten flags are qrycheck, inscheck, updcheck, delcheck, a constant "1", rptcheck,
        ' dinscheck, dupdcheck, ddelcheck and checking. The default already carries that constant
        ' at position five.
        Dim RightTemp As String = "0000100000"
        '判断是管理员若是则返回所有权限
        If Userid.Equals(Business.ManagerUserID) Or LCase(Userid) = LCase(Business.SuperUserID) Then
            RightTemp = "1111111111"
        Else
            Dim sqlstr As String = ""
            Dim DBAccess As BaseDataProvider = Nothing
            '检查用户权限
            Try
                DBAccess = DbSelector.GetDbClass(LoginUser.RightConnectString)
                Dim dt As DataTable
                Dim str2 As String
                If Not OnlyInRole Then
                    sqlstr = "Select qrycheck,inscheck,"
                    sqlstr = sqlstr & "updcheck,delcheck,rptcheck,"
                    sqlstr = sqlstr & "dinscheck,dupdcheck,ddelcheck,isnull(checking,'0')"
                    sqlstr = sqlstr & " from apuserright"
                    sqlstr = sqlstr & " where userid = '" & SqlValue(Userid) & "' and pgid = '" & SqlValue(ProgramID) & "'"
                    sqlstr = sqlstr & " union all "
                End If

                sqlstr = sqlstr & "Select qrycheck,inscheck,"
                sqlstr = sqlstr & "updcheck,delcheck,rptcheck,"
                sqlstr = sqlstr & "dinscheck,dupdcheck,ddelcheck,isnull(checking,'0')"
                sqlstr = sqlstr & " from aproleright"
                sqlstr = sqlstr & " where roleid in(select roleid from apuserrole where userid = '" & SqlValue(Userid) & "') and pgid = '" & SqlValue(ProgramID) & "'"

                sqlstr = AccessDbSelector.FormatSql(sqlstr)
                dt = DBAccess.GetDataTable(sqlstr)
                str2 = ""
                For Each row As DataRow In dt.Rows
                    ' The literal "1" sits between delcheck and rptcheck, so from the fifth flag
                    ' onwards the column index is one less than the flag position.
                    str2 = row.Item(0) + row.Item(1) + row.Item(2) + row.Item(3) + _
                        "1" + row.Item(4) + row.Item(5) + row.Item(6) + row.Item(7) + row.Item(8)
                    RightTemp = do_Or(RightTemp, str2)
                Next
                dt.Dispose()
            Catch ex As Exception

            Finally
                If DBAccess IsNot Nothing Then DBAccess.Dispose()
            End Try
        End If

        Return New AccessWork(RightTemp)
    End Function

End Class
