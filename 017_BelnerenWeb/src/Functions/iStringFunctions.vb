' Offers shared helpers for strings of digit flags and for pulling visible text out of HTML
' markup. do_And and do_Or combine each digit of str1 with the digit at the same position in str2.
Namespace Functions
    Public Class iStringFunctions

        ''' <summary>
        ''' Example: 1100 And 1010 gives 1000, and digits above 1 combine bitwise, 3 And 6 giving 2.
        ''' str2 must be at least as long as str1, since CInt of an empty Mid result throws.
        ''' </summary>
        Public Shared Function do_And(ByVal str1 As String, ByVal str2 As String) As String
            Dim le_len1 As Integer
            Dim le_idx As Integer
            Dim ld_str As String

            le_len1 = Len(str1)
            ld_str = ""
            For le_idx = 1 To le_len1
                ld_str = ld_str & CStr(CInt(Mid(str1, le_idx, 1)) And CInt(Mid(str2, le_idx, 1)))
            Next
            Return ld_str
        End Function

        ''' <summary>
        ''' Same walk as do_And using Or: 1100 and 1010 give 1110.
        ''' </summary>
        Public Shared Function do_Or(ByVal str1 As String, ByVal str2 As String) As String
            Dim le_len1 As Integer
            Dim le_idx As Integer
            Dim ld_str As String

            le_len1 = Len(str1)
            ld_str = ""
            For le_idx = 1 To le_len1
                ld_str = ld_str + CStr(CInt(Mid(str1, le_idx, 1)) Or CInt(Mid(str2, le_idx, 1)))
            Next
            Return ld_str
        End Function

        ''' <summary>
        ''' Keeps only text found after each &gt; up to the next &lt;, dropping line feeds, carriage
        ''' returns and tabs: &lt;p&gt;a&lt;/p&gt; b yields a b, and text before the first tag is
        ''' lost.
        ''' </summary>
        Public Shared Function RemoveHtml(ByVal str As String) As String
            '刪除html標記
            Dim idx As Integer
            Dim outstr As String

            outstr = ""
            For idx = 1 To Len(str)
                If Mid(str, idx, 1) = ">" Then
                    While Mid(str, idx + 1, 1) <> "<" And idx <= Len(str)
                        If Not Mid(str, idx + 1, 1) = Chr(10) And _
                           Not Mid(str, idx + 1, 1) = Chr(13) And _
                           Not Mid(str, idx + 1, 1) = Chr(9) Then
                            outstr = outstr & Mid(str, idx + 1, 1)
                        End If
                        ' Advancing idx here also advances the For counter, so collected text is
                        ' not scanned again.
                        idx = idx + 1
                    End While
                End If
            Next
            RemoveHtml = Trim(outstr)
        End Function
    End Class
End Namespace
