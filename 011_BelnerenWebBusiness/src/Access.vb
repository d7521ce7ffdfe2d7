' Works out the rights string a toolbar gets for a program. It combines the program's own rights
' string from AccessProgram with the user's rights, which it reads through the database-specific
' iAccess that AccessDbSelector picks. AccessRightOnlyInRole always passes OnlyInRole as True and
' always merges the two strings with do_And. AccessRight returns the program string alone when its
' last flag is "0", when iUserInfo.StoreType is "6" or when iUserInfo.OnlyQuery is set, and
' otherwise merges the two strings the same way. SetUserRight picks the work, batch or report
' variant by toolbar type and stores the result in ButtonsRight.
Imports Belneren.Web.Access
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.Utility.iStringFunctions
''' <summary>
''' In iDb2Access the True flag drops the apuserright half of the query, so only rights granted
''' through the user's roles reach do_And here.
''' </summary>
Public Class AccessRightOnlyInRole

#Region " "
    Public Shared Function GetRightWork(ByVal ProgramID As String, ByVal Userid As String) As AccessWork
        Dim RightOrgstring As String
        Dim RightRolestring As String
        Dim FinallyString As String
        RightOrgstring = AccessProgram.GetRightWork(ProgramID).RightString
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        RightRolestring = cur.GetRightWork(ProgramID, Userid, True).RightString
        FinallyString = do_And(RightRolestring, RightOrgstring)
        Return New AccessWork(FinallyString)
    End Function

    Public Shared Function GetRightReport(ByVal ProgramID As String, ByVal Userid As String) As AccessReport
        Dim RightOrgstring As String
        Dim RightRolestring As String
        Dim FinallyString As String
        RightOrgstring = AccessProgram.GetRightReport(ProgramID).RightString
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        RightRolestring = cur.GetRightReport(ProgramID, Userid, True).RightString
        FinallyString = do_And(RightRolestring, RightOrgstring)
        Return New AccessReport(FinallyString)
    End Function

    Public Shared Function GetRightBatch(ByVal ProgramID As String, ByVal Userid As String) As AccessBatch
        Dim RightOrgstring As String
        Dim RightRolestring As String
        Dim FinallyString As String
        RightOrgstring = AccessProgram.GetRightWork(ProgramID).RightString
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        RightRolestring = cur.GetRightBatch(ProgramID, Userid, True).RightString
        FinallyString = do_And(RightRolestring, RightOrgstring)
        Return New AccessBatch(FinallyString)
    End Function

#End Region
End Class

Public Class AccessRight
#Region " "
    Public Shared Function GetRightWork(ByVal ProgramID As String, ByVal Userid As String) As AccessWork
        Dim RightOrgstring As String
        Dim RightRolestring As String
        Dim FinallyString As String
        RightOrgstring = AccessProgram.GetRightWork(ProgramID).RightString
        ' VB's Or evaluates all three tests. When any of them holds, no provider is created and
        ' the user's stored rights play no part.
        If Microsoft.VisualBasic.Right(RightOrgstring, 1) = "0" Or _
           iUserInfo.StoreType = "6" Or iUserInfo.OnlyQuery Then
            If iUserInfo.OnlyQuery Then
                ' OnlyQuery keeps the first flag and replaces the rest with zeros. For example,
                ' "1011" becomes "1" + Right(zeros, 3) = "1000". The zero source holds 20
                ' characters, so lengths up to 21 keep their size.
                RightOrgstring = Microsoft.VisualBasic.Left(RightOrgstring, 1) + Right("00000000000000000000", RightOrgstring.Length - 1)
            End If
            Return New AccessWork(RightOrgstring)
        End If
        ' This point is reached only when the program string ends in a flag other than "0". The
        ' two-argument call leaves OnlyInRole False, so in iDb2Access both direct user rights and
        ' role rights are read before do_And.
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        RightRolestring = cur.GetRightWork(ProgramID, Userid).RightString
        FinallyString = do_And(RightRolestring, RightOrgstring)
        Return New AccessWork(FinallyString)
    End Function

    Public Shared Function GetRightReport(ByVal ProgramID As String, ByVal Userid As String) As AccessReport
        Dim RightOrgstring As String
        Dim RightRolestring As String
        Dim FinallyString As String
        RightOrgstring = AccessProgram.GetRightReport(ProgramID).RightString
        If Microsoft.VisualBasic.Right(RightOrgstring, 1) = "0" Or _
           iUserInfo.StoreType = "6" Or iUserInfo.OnlyQuery Then
            If iUserInfo.OnlyQuery Then
                RightOrgstring = Microsoft.VisualBasic.Left(RightOrgstring, 1) + Right("00000000000000000000", RightOrgstring.Length - 1)
            End If
            Return New AccessReport(RightOrgstring)
        End If
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        RightRolestring = cur.GetRightReport(ProgramID, Userid).RightString
        FinallyString = do_And(RightRolestring, RightOrgstring)
        Return New AccessReport(FinallyString)
    End Function

    Public Shared Function GetRightBatch(ByVal ProgramID As String, ByVal Userid As String) As AccessBatch
        Dim RightOrgstring As String
        Dim RightRolestring As String
        Dim FinallyString As String
        RightOrgstring = AccessProgram.GetRightWork(ProgramID).RightString
        If Microsoft.VisualBasic.Right(RightOrgstring, 1) = "0" Or _
            iUserInfo.StoreType = "6" Or iUserInfo.OnlyQuery Then
            If iUserInfo.OnlyQuery Then
                RightOrgstring = Microsoft.VisualBasic.Left(RightOrgstring, 1) + Right("00000000000000000000", RightOrgstring.Length - 1)
            End If
            Return New AccessBatch(RightOrgstring)
        End If
        Dim cur As iAccess = AccessDbSelector.GetAccessDB()
        RightRolestring = cur.GetRightBatch(ProgramID, Userid).RightString
        FinallyString = do_And(RightRolestring, RightOrgstring)
        Return New AccessBatch(FinallyString)
    End Function

    ''' <summary>
    ''' Toolbar types are tested in order. Each s-variant is cast to its i-variant, so it must be
    ''' convertible to it. A toolbar that matches none of the types is left unchanged.
    ''' </summary>
    Public Shared Sub SetUserRight(ByVal _iToolBar As iToolBar)
        If TypeOf _iToolBar Is iMasterFormToolBar Or TypeOf _iToolBar Is sMasterFormToolBar Then
            ' UserID is set to Business.Userid before the rights call, which reads it back through
            ' _iToolBar.UserID, so these two lines must stay in this order.
            CType(_iToolBar, iMasterFormToolBar).UserID = Business.Userid
            CType(_iToolBar, iMasterFormToolBar).ButtonsRight = GetRightWork(_iToolBar.ProgramID, _iToolBar.UserID)
        ElseIf TypeOf _iToolBar Is iMasterGridToolBar Or TypeOf _iToolBar Is sMasterGridToolBar Then
            CType(_iToolBar, iMasterGridToolBar).UserID = Business.Userid
            CType(_iToolBar, iMasterGridToolBar).ButtonsRight = GetRightWork(_iToolBar.ProgramID, _iToolBar.UserID)
        ElseIf TypeOf _iToolBar Is iDetailFormToolBar Or TypeOf _iToolBar Is sDetailFormToolBar Then
            CType(_iToolBar, iDetailFormToolBar).UserID = Business.Userid
            CType(_iToolBar, iDetailFormToolBar).ButtonsRight = GetRightWork(_iToolBar.ProgramID, _iToolBar.UserID)
        ElseIf TypeOf _iToolBar Is iDetailGridToolBar Or TypeOf _iToolBar Is sDetailGridToolBar Then
            CType(_iToolBar, iDetailGridToolBar).UserID = Business.Userid
            CType(_iToolBar, iDetailGridToolBar).ButtonsRight = GetRightWork(_iToolBar.ProgramID, _iToolBar.UserID)
        ElseIf TypeOf _iToolBar Is iBatchToolBar Or TypeOf _iToolBar Is sBatchToolBar Then
            CType(_iToolBar, iBatchToolBar).UserID = Business.Userid
            CType(_iToolBar, iBatchToolBar).ButtonsRight = GetRightBatch(_iToolBar.ProgramID, _iToolBar.UserID)
        ElseIf TypeOf _iToolBar Is iReportToolBar Or TypeOf _iToolBar Is sReportToolBar Then
            CType(_iToolBar, iReportToolBar).UserID = Business.Userid
            CType(_iToolBar, iReportToolBar).ButtonsRight = GetRightReport(_iToolBar.ProgramID, _iToolBar.UserID)
        ElseIf TypeOf _iToolBar Is iStaToolBar Then
            CType(_iToolBar, iStaToolBar).UserID = Business.Userid
            CType(_iToolBar, iStaToolBar).ButtonsRight = GetRightReport(_iToolBar.ProgramID, _iToolBar.UserID)
        End If
    End Sub

#End Region
End Class
