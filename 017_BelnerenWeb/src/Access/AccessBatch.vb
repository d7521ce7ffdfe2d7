' Decodes a three-character flag string into read-only batch permissions: position 1 grants
' execute, position 2 query and position 3 display. A flag is true only when its character is
' exactly "1", and RightString returns the normalized three-character string.
Imports System.Web.HttpContext
Imports Belneren.Web.DataAccess
Namespace Access
Public Class AccessBatch
    Private _RightString As String = "000"
    Private _display As Boolean = False
    Private _Query As Boolean = False
    Private _Execute As Boolean = False

    Public Sub New(ByVal xRightString As String)
        ' Appending "000" and keeping three characters pads short input with denials and drops any
        ' extra characters; for example "1" becomes "100", which grants execute only.
        xRightString = Left(xRightString & "000", 3)
        _Query = Mid(xRightString, 2, 1) = "1"
        _Execute = Mid(xRightString, 1, 1) = "1"
        _display = Mid(xRightString, 3, 1) = "1"
        _RightString = xRightString
    End Sub

    Public ReadOnly Property Display() As Boolean
        Get
            Return _display
        End Get
    End Property

    Public ReadOnly Property RightString() As String
        Get
            Return _RightString
        End Get
    End Property

    Public ReadOnly Property IsQuery() As Boolean
        Get
            Return _Query
        End Get
    End Property

    Public ReadOnly Property IsExecute() As Boolean
        Get
            Return _Execute
        End Get
    End Property

End Class
End Namespace
