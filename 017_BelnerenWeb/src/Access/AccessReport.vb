' Decodes a five-character flag string into read-only report permissions: query, print and export
' come from positions 1 to 3, and display from position 5. Position 4 is kept in RightString but
' is never decoded.
Imports System.Web.HttpContext
Imports Belneren.Web.DataAccess
Namespace Access
Public Class AccessReport
    Private _RightString As String = "00000"
    Private _display As Boolean = False
    Private _Query As Boolean = False
    Private _Print As Boolean = False
    Private _Export As Boolean = False

    Public Sub New(ByVal xRightString As String)
        ' Short input is padded with denials; for example "11" becomes "11000", which grants query
        ' and print but leaves export and display denied.
        xRightString = Left(xRightString & "00000", 5)
        _Query = Mid(xRightString, 1, 1) = "1"
        _Print = Mid(xRightString, 2, 1) = "1"
        _Export = Mid(xRightString, 3, 1) = "1"
        _display = Mid(xRightString, 5, 1) = "1"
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

    Public ReadOnly Property IsPrint() As Boolean
        Get
            Return _Print
        End Get
    End Property

    Public ReadOnly Property IsExport() As Boolean
        Get
            Return _Export
        End Get
    End Property

End Class
End Namespace
