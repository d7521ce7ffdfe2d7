' Provides shared helpers that turn the current clock into date strings and parse, validate, shift
' and measure date strings in two layouts: Gregorian "yyyy/MM/dd" and a three-digit year layout
' "yyy/MM/dd" whose year is the Gregorian year minus 1911. Each public method branches on
' RegionTime, and the TW branches first rebuild a Gregorian string before calling CDate, IsDate or
' DateTime. Several TW results come back without slashes, and FmtDate can add them back, while
' UnFmtDate strips them again.
Namespace Utility
 Public Class iDateFunctions
   
    ''' <summary>
    ''' Picks the layout: CN_Region uses a four-digit Gregorian year; TW_Region uses Gregorian year
    ''' minus 1911, zero-padded to three digits (2023 becomes 112).
    ''' </summary>
    Public Enum RegionTime
        CN_Region  '中國大陸區
        TW_Region '台灣區
    End Enum
    Public Shared Function Today(Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
        Dim rts As String
        Dim myears, mmonths, mdays As Integer

        ''取得當天的日期
        If datetype = RegionTime.CN_Region Then
            ' Year, month and day each read Now separately, and each part is zero-padded so the
            ' string is always ten characters.
            rts = Format(Year(Now), "0000") & "/"
            rts = rts & Format(Month(Now), "00") & "/"
            rts = rts & Format(Microsoft.VisualBasic.Day(Now), "00")
            Return rts
        ElseIf datetype = RegionTime.TW_Region Then
            ''取得當天的中華民國的日期
            myears = DatePart("yyyy", Now) - 1911
            mmonths = DatePart("m", Now)
            mdays = DatePart("d", Now)
            ' Padding gives the nine-character "yyy/MM/dd" layout that CheckDay_TW and the TW
            ' parsers expect.
            rts = Format(myears, "000") & "/"
            rts = rts & Format(mmonths, "00") & "/"
            rts = rts & Format(mdays, "00")
            Return rts
        End If
        ' Only reached for a RegionTime value outside the two members.
        Return ""
    End Function

    Public Shared Function thisMonth(Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
        Dim rts As String
        Dim myears, mmonths As Integer

        ''取得當天的日期

        If datetype = RegionTime.CN_Region Then
            rts = Format(Year(Now), "0000") & "/"
            rts = rts & Format(Month(Now), "00")

            Return rts
        ElseIf datetype = RegionTime.TW_Region Then

            '  中華民國的日期
            myears = DatePart("yyyy", Now) - 1911
            mmonths = DatePart("m", Now)
            ' Produces "yyy/MM", the six-character layout accepted by CheckDay_TW, MonthAdd and
            ' DateOfMonth.
            rts = Format(myears, "000") & "/"
            rts = rts & Format(mmonths, "00")
            Return rts
        End If
        Return ""
    End Function

    Public Shared Function thisYear(Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
        Dim rts As String = ""
        Dim myears, mmonths As Integer

        ''取得當天的日期


        If datetype = RegionTime.TW_Region Then

            '  中華民國的日期
            myears = DatePart("yyyy", Now) - 1911
            mmonths = DatePart("m", Now)
            rts = Format(myears, "000")

        ElseIf datetype = RegionTime.CN_Region Then
            rts = Format(Year(Now), "0000")

        End If

        ' An unrecognised RegionTime returns the empty string set at declaration.
        Return rts
    End Function

    Public Shared Function thisTime() As String

        Dim mhou, mmin, msec As String

        ''取得當時的時間

        mhou = Format(DatePart("h", Now), "00")
        mmin = Format(DatePart("n", Now), "00")
        msec = Format(DatePart("s", Now), "00")
        Return mhou & ":" & mmin & ":" & msec

    End Function

    Protected Shared Function CheckDay_CN(ByVal ddate As String) As Boolean
        Dim mdays As String

        ' Rejects anything with characters other than digits once slashes are removed, before the
        ' length checks.
        If IsNumeric(Replace(ddate, "/", "")) = False Then
            Return False
        End If

        ' Ten characters means a full "yyyy/MM/dd"; seven means "yyyy/MM", which is tested as the
        ' first of that month.
        If Len(ddate) = 10 Then
            If IsDate(ddate) = True Then
                Return True
            Else
                Return False
            End If

        ElseIf Len(ddate) = 7 Then
            mdays = "01"
            ddate = ddate & "/" & mdays
            If IsDate(ddate) = True Then
                Return True
            Else
                Return False
            End If
        Else

        End If

    End Function

    ''' <summary>
    ''' Lengths other than the two handled below run off the end of the function, which returns the
    ''' Boolean default False.
    ''' </summary>
    Protected Shared Function CheckDay_TW(ByVal ddate As String) As Boolean
        Dim mdays As String
        Dim myears As Integer
        Dim mmonths, myy As String

        If IsNumeric(Replace(ddate, "/", "")) = False Then
            Return False
        End If

        If Len(ddate) = 9 Then

            ' Fixed positions assume slashes at characters 4 and 7; "113/02/30" becomes
            ' "2024/02/30", which IsDate rejects.
            myy = Mid(ddate, 1, 3)
            mmonths = Mid(ddate, 5, 2)
            mdays = Mid(ddate, 8, 2)
            myears = CShort(myy) + 1911
            ddate = myears & "/" & mmonths & "/" & mdays
            If IsDate(ddate) = True Then
                Return True
            Else
                Return False
            End If
        ElseIf Len(ddate) = 6 Then

            myy = Mid(ddate, 1, 3)
            mmonths = Mid(ddate, 5, 2)
            mdays = "01"
            myears = CShort(myy) + 1911
            ddate = myears & "/" & mmonths & "/" & mdays
            If IsDate(ddate) = True Then
                Return True
            Else
                Return False
            End If
        Else

        End If

    End Function
    ''' <summary>
    ''' Dispatches to the region validator; an unknown RegionTime returns False by default.
    ''' </summary>
    Public Shared Function CheckDay(ByVal ddate As String, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As Boolean
        If datetype = RegionTime.CN_Region Then

            Return CheckDay_CN(ddate)

        ElseIf datetype = RegionTime.TW_Region Then

            Return CheckDay_TW(ddate)

        End If
    End Function

    ''' <summary>
    ''' Returns end minus start in whole days, negative when enddate is earlier; strings CDate
    ''' cannot parse raise an exception rather than returning a value.
    ''' </summary>
    Public Shared Function DaysBetween(ByVal begdate As String, ByVal enddate As String, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As Double
        Dim it_beg, it_end As Date
        Dim ld_beg, ld_end As String

        If datetype = RegionTime.TW_Region Then

            ' Rebuilds a Gregorian date from the "yyy/MM/dd" positions, so "112/01/31" becomes
            ' "2023/01/31".
            ld_beg = CStr(CShort(Mid(begdate, 1, 3)) + 1911) & "/" & Mid(begdate, 5, 2) & "/" & Mid(begdate, 8, 2)
            it_beg = CDate(ld_beg)

            ld_end = CStr(CShort(Mid(enddate, 1, 3)) + 1911) & "/" & Mid(enddate, 5, 2) & "/" & Mid(enddate, 8, 2)
            it_end = CDate(ld_end)

            Return DateDiff("d", it_beg, it_end)

        ElseIf datetype = RegionTime.CN_Region Then

            Return DateDiff("d", CDate(begdate), CDate(enddate))
        End If

    End Function

    ''' <summary>
    ''' Adds li_num days (negative moves back). The TW result has no slashes, such as "1120201",
    ''' while the CN result keeps "yyyy/MM/dd".
    ''' </summary>
    Public Shared Function DateAfter(ByVal begdate As String, ByVal li_num As Integer, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
        Dim it_beg, it_end As Date
        Dim ld_beg, ls_year, ls_mons, ls_days As String

        If datetype = RegionTime.TW_Region Then

            ld_beg = CStr(CShort(Mid(begdate, 1, 3)) + 1911) & "/" & Mid(begdate, 5, 2) & "/" & Mid(begdate, 8, 2)
            it_beg = CDate(ld_beg)
            it_end = DateAdd("d", li_num, it_beg)

            ls_year = Format(DatePart("yyyy", it_end) - 1911, "000")
            ls_mons = Format(DatePart("m", it_end), "00")
            ls_days = Format(DatePart("d", it_end), "00")

            ' Pass this through FmtDate to get "112/02/01".
            Return ls_year & ls_mons & ls_days

        ElseIf datetype = RegionTime.CN_Region Then

            it_beg = CDate(begdate)
            it_end = DateAdd("d", li_num, it_beg)

            ls_year = Format(Year(it_end), "0000")
            ls_mons = Format(Month(it_end), "00")
            ls_days = Format(Day(it_end), "00")

            Return ls_year & "/" & ls_mons & "/" & ls_days

        End If
        Return ""
    End Function

    Public Shared Function NextMonth(ByVal thisMonth As String, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
        Return MonthAdd(thisMonth, 1, datetype)
    End Function

    Public Shared Function MonthAdd(thisMonth As String, addMonthNum As Integer, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String

        If datetype = RegionTime.TW_Region Then
            Dim it_beg, it_end As Date
            Dim ld_beg, ls_year, ls_mons As String

            ' Anchors on day 01 so adding months never overflows a short month.
            ld_beg = CStr(CShort(Mid(thisMonth, 1, 3)) + 1911) & "/" & Mid(thisMonth, 5, 2) & "/01"

            it_beg = CDate(ld_beg)
            ' DateAdd clamps nothing here because the day is always 1; "112/12" plus 1 gives
            ' Gregorian 2024/01, returned as "11301".
            it_end = DateAdd("m", addMonthNum, it_beg)

            ls_year = Format(DatePart("yyyy", it_end) - 1911, "000")
            ls_mons = Format(DatePart("m", it_end), "00")

            Return ls_year & ls_mons
        ElseIf datetype = RegionTime.CN_Region Then
            ' CDate reads a "yyyy/MM" string as the first of that month.
            Dim v As Date = DateAdd("m", addMonthNum, CDate(thisMonth))
            ' In a .NET format string "/" is the culture date separator, which may be "-", so it
            ' is normalised back to "/".
            Return v.ToString("yyyy/MM").Replace("-", "/")
        End If

        ' Unknown RegionTime leaves the month unchanged.
        Return thisMonth
    End Function

    ''' <summary>
    ''' Returns the day count of a month as a string; "113/02" maps to Gregorian 2024 and yields
    ''' "29". A month outside 1 to 12 raises an exception.
    ''' </summary>
    Public Shared Function DateOfMonth(ByVal inyymm As String, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
        Dim mymm, myy As String
        Dim l_days As Integer

        If datetype = RegionTime.TW_Region Then
            myy = Mid(inyymm, 1, 3)
            mymm = Mid(inyymm, 5, 2)

            l_days = DateTime.DaysInMonth(CShort(myy) + 1911, CShort(mymm))
            Return l_days.ToString

        ElseIf datetype = RegionTime.CN_Region Then
            myy = Mid(inyymm, 1, 4)
            mymm = Mid(inyymm, 6, 2)

            l_days = DateTime.DaysInMonth(CShort(myy), CShort(mymm))
            Return l_days.ToString

        End If
        Return ""

    End Function

    ''' <summary>
    ''' Treats the last four characters as MMdd and everything before as the year, so "1120201"
    ''' becomes "112/02/01" and "20230201" becomes "2023/02/01". Input shorter than four characters
    ''' makes Left raise an exception.
    ''' </summary>
    Public Shared Function FmtDate(ByVal indate As String) As String
        Dim ld_date As String


        ld_date = Right(indate, 4)  '取出日期
        ld_date = "/" & Left(ld_date, 2) & "/" & Right(ld_date, 2) '變成日期的格式
        Return Left(indate, Len(indate) - 4) & ld_date  '加上日期，日量只有三個數字

    End Function

    ''' <summary>
    ''' Inverse of FmtDate: "112/02/01" becomes "1120201".
    ''' </summary>
    Public Shared Function UnFmtDate(ByVal indate As String) As String

        Return Replace(indate, "/", "")

    End Function
End Class
End Namespace
