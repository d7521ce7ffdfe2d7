' Decodes a ten-character flag string into read-only permissions for query, add, edit, delete,
' clear, export, add-detail, save-detail, delete-detail and display, with one position for each in
' that order. A flag is true only when its character is exactly "1". RightString returns the
' string after padding and truncation.
Imports System.Web.HttpContext
Imports Belneren.Web.DataAccess
Namespace Access
Public Class AccessWork
    Private _RightString As String = "0000000000"
    Private _display As Boolean = False
    Private _Query As Boolean = False
    Private _AddNew As Boolean = False
    Private _Edit As Boolean = False
    Private _Delete As Boolean = False
    Private _Clear As Boolean = False
    Private _Export As Boolean = False
    Private _AddDetail As Boolean = False
    Private _SaveDetail As Boolean = False
    Private _DeleteDetail As Boolean = False

    Public Sub New(ByVal xRightString As String)
        ' Pads with zeros to at least ten characters and keeps the first ten. For example "1011"
        ' becomes "1011000000", which grants query, edit and delete and denies everything else.
        xRightString = Left(xRightString & "0000000000", 10)
        _Query = Mid(xRightString, 1, 1) = "1"
        _AddNew = Mid(xRightString, 2, 1) = "1"
        _Edit = Mid(xRightString, 3, 1) = "1"
        _Delete = Mid(xRightString, 4, 1) = "1"
        ' GetRightWork fills this position with a literal "1" rather than a database column.
        _Clear = Mid(xRightString, 5, 1) = "1"
        _Export = Mid(xRightString, 6, 1) = "1"
        _AddDetail = Mid(xRightString, 7, 1) = "1"
        _SaveDetail = Mid(xRightString, 8, 1) = "1"
        _DeleteDetail = Mid(xRightString, 9, 1) = "1"
        ' Display is the last position, so any input shorter than ten characters leaves display
        ' denied after padding.
        _display = Mid(xRightString, 10, 1) = "1"
        _RightString = xRightString
    End Sub

    Public ReadOnly Property RightString() As String
        Get
            Return _RightString
        End Get
    End Property

    Public ReadOnly Property Display() As Boolean
        Get
            Return _display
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

    Public ReadOnly Property IsClear() As Boolean
        Get
            Return _Clear
        End Get
    End Property

    Public ReadOnly Property IsExport() As Boolean
        Get
            Return _Export
        End Get
    End Property

    Public ReadOnly Property IsAddDetail() As Boolean
        Get
            Return _AddDetail
        End Get
    End Property

    Public ReadOnly Property IsSaveDetail() As Boolean
        Get
            Return _SaveDetail
        End Get
    End Property

    Public ReadOnly Property IsDeleteDetail() As Boolean
        Get
            Return _DeleteDetail
        End Get
    End Property

End Class
End Namespace
