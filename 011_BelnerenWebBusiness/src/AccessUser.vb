' Forwards each rights request as is to the iAccess chosen by AccessDbSelector.GetAccessDB, with
' no merge against program rights; OnlyInRole defaults to False.
Imports Belneren.Web.Access
Public Class AccessUser
#Region " "
    Public Shared Function GetRightWork(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessWork
        ' A new provider instance is created on every call.
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        Return cur.GetRightWork(ProgramID, Userid, OnlyInRole)
    End Function

    Public Shared Function GetRightBatch(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessBatch
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        Return cur.GetRightBatch(ProgramID, Userid, OnlyInRole)
    End Function

    Public Shared Function GetRightReport(ByVal ProgramID As String, ByVal Userid As String, Optional ByVal OnlyInRole As Boolean = False) As AccessReport
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        Return cur.GetRightReport(ProgramID, Userid, OnlyInRole)
    End Function

#End Region
End Class
