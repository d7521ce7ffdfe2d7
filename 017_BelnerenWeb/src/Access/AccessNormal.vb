' Decodes a five-character flag string into read-only permissions for query, add, edit, delete and
' export, with one position for each in that order. Any character other than "1" means denied.
Imports System.Web.HttpContext
Imports Belneren.Web.DataAccess
Namespace Access
Public Class AccessNormal
    Private _RightString As String = "00000"

    Private _Query As Boolean = False
    Private _AddNew As Boolean = False
    Private _Edit As Boolean = False
    Private _Delete As Boolean = False
    Private _Export As Boolean = False

    Public Sub New(ByVal xRightString As String)
        ' Pads with zeros to at least five characters and keeps only the first five. For the
        ' nine-character string from GetRightNormal, "110011111" keeps "11001", which grants
        ' query, add and export only. In that string, position 5 comes from rptcheck.
        xRightString = Left(xRightString & "00000", 5)
        _Query = Mid(xRightString, 1, 1) = "1"
        _AddNew = Mid(xRightString, 2, 1) = "1"
        _Edit = Mid(xRightString, 3, 1) = "1"
        _Delete = Mid(xRightString, 4, 1) = "1"
        _Export = Mid(xRightString, 5, 1) = "1"
        _RightString = xRightString
    End Sub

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

    Public ReadOnly Property IsAddNew() As Boolean
        Get
            Return _AddNew
        End Get
    End Property

    Public ReadOnly Property IsEdit() As Boolean
        Get
            Return _Edit
        End Get
    End Property

    Public ReadOnly Property IsDelete() As Boolean
        Get
            Return _Delete
        End Get
    End Property

    Public ReadOnly Property IsExport() As Boolean
        Get
            Return _Export
        End Get
    End Property

End Class
End Namespace
