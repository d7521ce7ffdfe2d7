' Builds T-SQL select-list fragments that turn stored date strings, amounts and coded values into
' display text. Each function splices a column expression and an output alias into an `alias =
' CASE …` or `CONVERT … as alias` expression and returns it for the caller to place in a larger
' query. Nothing is executed here, and calls share no state. Labels come from iMessage.GetString
' and are fixed into the SQL text when it is built.
Imports Microsoft.VisualBasic
Imports System
Imports Belneren.Web.Utility
Public Class SqlFmt
    Public Function FmtSqlDate(ByVal field As String, ByVal asfield As String) As String
        Dim q As String
        ' A length of 8 means a four-digit year: '20240315' becomes '2024/03/15'. A length of 7
        ' means a three-digit year: '1130315' becomes '113/03/15'. There is no ELSE, so any other
        ' length yields NULL. The vbCr breaks act as whitespace in the SQL.
        q = asfield & "= case when  len (" & field & ")=8  then " & vbCr
        q += "SUBSTRING(" & field & ", 1, 4) + '/' + SUBSTRING(" & field & ", 5, 2) + '/' + SUBSTRING(" & field & ", 7, 2) " & vbCr
        q += "when len (" & field & ")=7 then " & vbCr
        q += " SUBSTRING(" & field & ", 1, 3) + '/' + SUBSTRING(" & field & ", 4, 2) + '/' + SUBSTRING(" & field & ", 6, 2) " & vbCr
        q += "end "
        Return q
    End Function

    Public Function FmtSqlDateYm(ByVal field As String, ByVal asfield As String) As String
        Dim q As String
        ' This is the year-month variant. '202403' becomes '2024/03' and '11303' becomes '113/03'.
        ' Other lengths give NULL.
        q = asfield & "= case when  len (" & field & ")=6  then " & vbCr
        q += "SUBSTRING(" & field & ", 1, 4) + '/' + SUBSTRING(" & field & ", 5, 2) " & vbCr
        q += "when len (" & field & ")=5 then " & vbCr
        q += " SUBSTRING(" & field & ", 1, 3) + '/' + SUBSTRING(" & field & ", 4, 2)  " & vbCr
        q += "end "
        Return q
    End Function
    Public Function FmtSqlyymm(ByVal field As String, ByVal asfield As String) As String
        Dim q As String
        ' This takes a full 8- or 7-character date and drops the day, so '20240315' becomes
        ' '2024/03'.
        q = asfield & "= case when  len (" & field & ")=8 then " & vbCr
        q += "SUBSTRING(" & field & ", 1, 4) + '/' + SUBSTRING(" & field & ", 5, 2)" & vbCr
        q += "when len (" & field & ")=7 then " & vbCr
        q += " SUBSTRING(" & field & ", 1, 3) + '/' + SUBSTRING(" & field & ", 4, 2) " & vbCr
        q += "end "
        Return q
    End Function
    Public Function FmtSqlcurrency(ByVal field As String, ByVal asfield As String, Optional ByVal tail As Integer = 2) As String
        Dim q As String = ""
        ' CONVERT style 1 on money adds thousands separators and always prints two decimals. For
        ' tail 0, 1234 prints as '1,234.00' and trimming three characters leaves '1,234'. For tail
        ' 1, 12.34 rounds to 12.3, prints as '12.30' and loses its last character to give '12.3'.
        ' Any tail other than 0, 1 or 2 returns an empty string.
        Select Case tail
            Case 0
                q = " convert(varchar,cast(cast(" & field & " as decimal(15," & tail & ")) as money),1) "
                q = "left(" & q & ",len(" & q & ")-3) as " & asfield
            Case 1
                q = " convert(varchar,cast(cast(" & field & " as decimal(15," & tail & ")) as money),1) "
                q = "left(" & q & ",len(" & q & ")-1) as " & asfield
            Case 2
                q = " convert(varchar,cast(" & field & " as money),1) as " & asfield
        End Select
        Return q
    End Function
    Public Function FmtSqlinvtype(ByVal field As String, ByVal asfield As String) As String
        Dim str As String
        ' This uses a searched CASE with no ELSE, so codes outside '1' to '4' give NULL rather
        ' than ''. Code '3' reads the key Invoice_31.
        str = asfield & "=case" & vbCr
        str += "when " & field & "='1' then '" & iMessage.GetString("Invoice_1") & "'" & vbCr
        str += "when " & field & "='2' then '" & iMessage.GetString("Invoice_2") & "'" & vbCr
        str += "when " & field & "='3' then '" & iMessage.GetString("Invoice_31") & "'" & vbCr
        str += "when " & field & "='4' then '" & iMessage.GetString("Invoice_4") & "' end "
        Return str
    End Function
    Public Function FmtSqlstatus(ByVal field As String, ByVal asfield As String) As String
        Dim str As String
        ' This uses a simple CASE on codes '1' to '6'. Unmatched codes become an empty string.
        str = asfield & "= case " & field & " when '1' then '" & iMessage.GetString("Invoice_Status1") & "' when '2' then '" & iMessage.GetString("Invoice_Status2") & "' "
        str += "when '3' then '" & iMessage.GetString("Invoice_Status3") & "' when '4' then '" & iMessage.GetString("Invoice_Status4") & "' "
        str += "when '5' then '" & iMessage.GetString("Invoice_Status5") & "' when '6' then '" & iMessage.GetString("Invoice_Status6") & "' "
        str += "else '' end"
        Return str
    End Function
    Public Function FmtSqlChkType(ByVal field As String, ByVal asfield As String) As String
        Dim str As String
        ' Check types '1' to '4' map to labels, and anything else becomes ''.
        str = asfield & "=case " & field & " when '1' then '" & iMessage.GetString("Check_Type1") & "' when '2' then '" & iMessage.GetString("Check_Type2") & "' "
        str += "when '3' then '" & iMessage.GetString("Check_Type3") & "' when '4' then '" & iMessage.GetString("Check_Type4") & "' "
        str += "else '' end "
        Return str
    End Function
    Public Function FmtSqlpaystatus(ByVal field As String, ByVal asfield As String) As String
        Dim str As String
        str = asfield & "= case " & field & " when '1' then '" & iMessage.GetString("PayStatus1") & "' when '2' then '" & iMessage.GetString("PayStatus2") & "' else '' end"
        Return str
    End Function
    Public Function FmtSqlYN(ByVal field As String, ByVal asfield As String) As String
        Dim str As String
        ' Code '1' means yes and '2' means no. Any other value, including NULL, gives ''.
        str = asfield & "=case " & field & " when '1' then '" & iMessage.GetString("Yes") & "' when '2' then '" & iMessage.GetString("No") & "'  "
        str += "else '' end "
        Return str
    End Function

End Class
