' Offers string helpers: digit-by-digit And/Or of two strings, and extraction of the text between
' HTML tags.
Option Strict Off
Imports System.Web

Namespace Utility
Public Class iStringFunctions
    'And运算
    Public Shared Function do_And(ByVal str1 As String, ByVal str2 As String) As String
        ' Each character of str1 is converted with CInt and combined with the character at the
        ' same place in str2, e.g. "1101" and "1011" give "1001". str2 must be at least as long as
        ' str1, since CInt of the empty text Mid returns past its end throws.
        Dim strlen As Integer = Len(str1)
        Dim i As Integer
        Dim strout As String

        strout = ""
        For i = 1 To strlen
            strout = strout & (CInt(Mid(str1, i, 1)) And CInt(Mid(str2, i, 1)))
        Next i
        do_And = strout
    End Function

    'Or运算
    Public Shared Function do_Or(ByVal str1 As String, ByVal str2 As String) As String
        ' Same walk as do_And but with Or, e.g. "1100" and "1010" give "1110".
        Dim strlen As Integer = Len(str1)
        Dim i As Integer
        Dim strout As String

        strout = ""
        For i = 1 To strlen
            strout = strout & (CInt(Mid(str1, i, 1)) Or CInt(Mid(str2, i, 1)))
        Next i
        do_Or = strout
    End Function

    ''' <summary>
    ''' 移除字符串中的HTML标签
    ''' </summary>
    Public Shared Function RemoveHtml(ByVal str As String) As String
        Dim out As String
        out = ""
        Dim i As Integer
        ' Only text after a > and before the next < is kept, minus tabs, CR and LF, so "<b>Hi</b>
        ' there" gives "Hi there" and text with no > at all gives "".
        For i = 1 To Len(str)
            If Mid(str, i, 1) = ">" Then
                Do While Mid(str, i + 1, 1) <> "<" And i <= Len(str)
                    If Mid(str, i + 1, 1) <> Chr(10) And Mid(str, i + 1, 1) <> Chr(13) And Mid(str, i + 1, 1) <> Chr(9) Then out = out & Mid(str, i + 1, 1)
                    i = i + 1
                Loop
            End If
        Next i
        RemoveHtml = Trim(out)
    End Function

End Class
End Namespace
