Namespace Global.Belneren.Web.Access
    ''' <summary>
    ''' Base of the per-database right lookups (iSqlAccess, iOracleAccess, iMySqlAccess, iDb2Access,
    ''' iPgSqlAccess); AccessDbSelector.GetAccessDB picks one for the configured database type.
    ''' OnlyInRole True reads the role rights only, without the user's own right rows.
    ''' </summary>
    Public MustInherit Class iAccess
        Public MustOverride Function GetRightWork(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessWork
        Public MustOverride Function GetRightReport(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessReport
        Public MustOverride Function GetRightBatch(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessBatch
    End Class
End Namespace
