Namespace UI.Utility
    ''' <summary>
    ''' Resource keys of the captions pages put on their grid buttons, for iMessage.GetString.
    ''' </summary>
    Public Class iString
        Public Const btn_Del As String = "btn_Del"
        Public Const btn_New As String = "btn_New"
    End Class
End Namespace
