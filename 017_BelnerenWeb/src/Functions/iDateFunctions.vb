' Produces and checks date strings in two layouts chosen by RegionTime. CN_Region uses Gregorian
' years as yyyy/MM/dd, while TW_Region subtracts 1911 from the year and writes it as three digits,
' yyy/MM/dd, read back by fixed character positions. Today, thisMonth, thisYear and thisTime
' format the current clock; CheckDay, DaysBetween, DateAfter, NextMonth and DateOfMonth parse
' caller strings, first rebuilding TW input as a Gregorian string for CDate or IsDate. CheckDay
' screens input with IsNumeric and IsDate, whereas the other parsers let CShort or CDate throw on
' bad text. TW results from DateAfter and NextMonth come back without slashes, which FmtDate
' re-inserts and UnFmtDate strips, and a datetype matching neither enum member makes a method fall
' through to its default result (Nothing, False or 0).
Namespace Functions
    Public Class iDateFunctions

        Public Enum RegionTime
            CN_Region = 0
            TW_Region = 1
        End Enum

        ''' <summary>
        ''' Builds today's date from separate Year, Month and Day reads of Now; for example 15 March
        ''' 2007 gives 2007/03/15 under CN_Region and 096/03/15 under TW_Region, since 2007 - 1911 =
        ''' 96, padded to three digits.
        ''' </summary>
        Public Overridable Function Today(Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
            Dim v_date As String

            If datetype = RegionTime.CN_Region Then
                v_date = Format(Year(Now), "0000") & "/"
                v_date = v_date & Format(Month(Now), "00") & "/"
                v_date = v_date & Format(Day(Now), "00")
                Today = v_date
                Exit Function
            End If

            If datetype = RegionTime.TW_Region Then
                Dim li_day As Integer
                Dim li_month As Integer
                Dim li_year As Integer

                ' The week arguments to DatePart have no effect on year, month or day parts; only
                ' the shift by 1911 changes the value here.
                li_year = DatePart(DateInterval.Year, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - 1911
                li_month = DatePart(DateInterval.Month, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                li_day = DatePart(DateInterval.Day, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                v_date = Format(li_year, "000") & "/"
                v_date = v_date & Format(li_month, "00") & "/"
                v_date = v_date & Format(li_day, "00")
                Today = v_date
                Exit Function
            End If
        End Function

        ''' <summary>
        ''' Same scheme as Today without the day: March 2007 becomes 2007/03 or 096/03, the yyy/MM
        ''' shape that CheckDay_TW, NextMonth and DateOfMonth read.
        ''' </summary>
        Public Overridable Function thisMonth(Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
            Dim v_date As String
            If datetype = RegionTime.CN_Region Then
                v_date = Format(Year(Now), "0000") & "/"
                v_date = v_date & Format(Month(Now), "00")
                thisMonth = v_date
                Exit Function
            End If

            If datetype = RegionTime.TW_Region Then
                Dim li_month As Integer
                Dim li_year As Integer

                li_year = DatePart(DateInterval.Year, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - 1911
                li_month = DatePart(DateInterval.Month, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                v_date = Format(li_year, "000") & "/"
                v_date = v_date & Format(li_month, "00")
                thisMonth = v_date
                Exit Function
            End If
        End Function

        ''' <summary>
        ''' Returns only the year, four digits for CN_Region or three for TW_Region, e.g. 2007 or
        ''' 096; the 000 format keeps the leading zero of a TW year below 100.
        ''' </summary>
        Public Overridable Function thisYear(Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
            Dim v_date As String
            If datetype = RegionTime.TW_Region Then
                Dim li_month As Integer
                Dim li_year As Integer

                li_year = DatePart(DateInterval.Year, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - 1911
                li_month = DatePart(DateInterval.Month, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                v_date = Format(li_year, "000")
                thisYear = v_date
                Exit Function
            End If

            If datetype = RegionTime.CN_Region Then
                v_date = Format(Year(Now), "0000")
                thisYear = v_date
                Exit Function
            End If

        End Function

        ''' <summary>
        ''' Gives the current clock as HH:mm:ss on a 24-hour scale, because the Hour part of
        ''' DatePart runs 0 to 23; 2:05:09 PM becomes 14:05:09.
        ''' </summary>
        Public Overridable Function thisTime() As String
            Dim v_time As String
            v_time = Format(DatePart(DateInterval.Hour, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), "00")
            v_time = v_time & ":" & Format(DatePart(DateInterval.Minute, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), "00")
            v_time = v_time & ":" & Format(DatePart(DateInterval.Second, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), "00")
            thisTime = v_time
        End Function

        ''' <summary>
        ''' Accepts yyyy/MM/dd (10 characters) or yyyy/MM (7 characters), the latter tested as the
        ''' first day of that month. Slashes are removed before IsNumeric, so letters or other
        ''' separators fail at once, and any other length falls through to False. Example:
        ''' 2003/02/30 passes the digit test but IsDate rejects it, while 2003/02 is tested as
        ''' 2003/02/01.
        ''' </summary>
        Protected Overridable Function CheckDay_CN(ByVal ddate As String) As Boolean
            '檢核日期
            If Not IsNumeric(Replace(ddate, "/", "")) Then
                CheckDay_CN = False
                Exit Function
            End If

            Dim day As String

            If Len(ddate) = 10 Then
                If IsDate(ddate) Then
                    CheckDay_CN = True
                Else
                    CheckDay_CN = False
                End If
                Exit Function
            End If
            If Len(ddate) = 7 Then
                day = "01"

                ddate = ddate & "/" & day

                If IsDate(ddate) Then
                    CheckDay_CN = True
                Else
                    CheckDay_CN = False
                End If
                Exit Function
            End If
        End Function

        Protected Overridable Function CheckDay_TW(ByVal ddate As String) As Boolean
            '檢核日期
            If Not IsNumeric(Replace(ddate, "/", "")) Then
                CheckDay_TW = False
                Exit Function
            End If

            Dim day As String
            Dim month As String
            Dim year As String
            Dim ryear As Integer

            ' Positions 1-3, 5-6 and 8-9 are taken as year, month and day, so slashes are assumed
            ' at 4 and 7 rather than checked.
            If Len(ddate) = 9 Then
                year = Mid(ddate, 1, 3)
                month = Mid(ddate, 5, 2)
                day = Mid(ddate, 8, 2)

                ' Shifts back to a Gregorian year so IsDate can judge it: 096/02/29 becomes
                ' 2007/02/29, which fails because 2007 is not a leap year, while 097/02/29 passes.
                ryear = CShort(year) + 1911
                ddate = CStr(ryear) & "/" & month & "/" & day

                If IsDate(ddate) Then
                    CheckDay_TW = True
                Else
                    CheckDay_TW = False
                End If
                Exit Function
            End If
            ' The yyy/MM shape is checked as day 01 of that month; any other length returns the
            ' default False.
            If Len(ddate) = 6 Then
                year = Mid(ddate, 1, 3)
                month = Mid(ddate, 5, 2)
                day = "01"

                ryear = CShort(year) + 1911
                ddate = CStr(ryear) & "/" & month & "/" & day

                If IsDate(ddate) Then
                    CheckDay_TW = True
                Else
                    CheckDay_TW = False
                End If

                Exit Function
            End If
        End Function

        ''' <summary>
        ''' Only forwards to CheckDay_CN or CheckDay_TW, so overriding either of those changes this
        ''' method's result for that layout.
        ''' </summary>
        Public Overridable Function CheckDay(ByVal ddate As String, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As Boolean
            If datetype = RegionTime.CN_Region Then
                Return CheckDay_CN(ddate)
            End If

            If datetype = RegionTime.TW_Region Then
                Return CheckDay_TW(ddate)
            End If
        End Function

        ''' <summary>
        ''' Returns enddate minus begdate in whole days, negative when enddate is earlier; e.g. TW
        ''' 096/03/01 to 096/03/15 converts to 2007/03/01 and 2007/03/15 and yields 14. Nothing is
        ''' validated here, so text that CShort or CDate cannot read throws; run CheckDay
        ''' beforehand.
        ''' </summary>
        Public Overridable Function DaysBetween(ByVal begdate As String, ByVal enddate As String, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As Double
            If datetype = RegionTime.TW_Region Then
                Dim date_1 As Date
                Dim date_2 As Date
                Dim ld_begDate As String
                Dim ld_endDate As String
                '計算兩個日期之間的天數
                ld_begDate = CStr(CShort(Mid(begdate, 1, 3)) + 1911) & "/" & Mid(begdate, 5, 2) & "/" & Mid(begdate, 8, 2)
                date_1 = CDate(ld_begDate)

                ld_endDate = CStr(CShort(Mid(enddate, 1, 3)) + 1911) & "/" & Mid(enddate, 5, 2) & "/" & Mid(enddate, 8, 2)
                date_2 = CDate(ld_endDate)

                DaysBetween = DateDiff(DateInterval.Day, date_1, date_2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                Exit Function
            End If

            If datetype = RegionTime.CN_Region Then
                ' CN strings go straight to CDate, so they are read in whatever layouts the
                ' current culture accepts.
                DaysBetween = DateDiff(DateInterval.Day, CDate(begdate), CDate(enddate), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                Exit Function
            End If
        End Function

        ''' <summary>
        ''' Adds li_num days, a negative count moving backwards, and returns the new date; the two
        ''' layouts return differently shaped strings.
        ''' </summary>
        Public Overridable Function DateAfter(ByVal begdate As String, ByVal li_num As Integer, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
            '求基於某日期的XX天後的日期,
            '列如:2003/06/08 (begdate),3(li_num)
            '結果為 2003/06/11
            Dim date_2 As System.DateTime
            Dim date_3 As System.DateTime
            Dim ldate1 As String


            If datetype = RegionTime.TW_Region Then
                Dim day As String
                Dim month As String
                Dim year As String
                Dim enddate As String

                ldate1 = CStr(CShort(Mid(begdate, 1, 3)) + 1911) & "/" & Mid(begdate, 5, 2) & "/" & Mid(begdate, 8, 2)
                date_2 = CDate(ldate1)


                ' DateAdd carries over month and year boundaries: 096/12/30 plus 3 days is
                ' 2008/01/02.
                date_3 = DateAdd(DateInterval.Day, li_num, date_2)

                year = Format(DatePart(DateInterval.Year, date_3, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - 1911, "000")
                month = Format(DatePart(DateInterval.Month, date_3, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), "00")
                day = Format(DatePart(DateInterval.Day, date_3, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), "00")
                ' Parts are joined without slashes, so that example yields 0970102; FmtDate turns
                ' it back into 097/01/02.
                enddate = year & month & day
                DateAfter = enddate
                Exit Function
            End If


            If datetype = RegionTime.CN_Region Then
                ' CStr of the resulting Date uses the current culture's short date layout, so the
                ' CN result follows that layout rather than the input's.
                DateAfter = CStr(DateAdd(DateInterval.Day, li_num, CDate(begdate)))
                Exit Function
            End If
        End Function

        ''' <summary>
        ''' Moves a year-month forward by one month. The TW branch reads yyy/MM, pins day 01 so a
        ''' month-end date cannot overflow, and returns yyyMM without a slash: 096/12 becomes
        ''' 2008/01/01 and so 09701.
        ''' </summary>
        Public Overridable Function NextMonth(ByVal thisMonth As String, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
            Dim date_1 As Date
            Dim date_2 As Date

            If datetype = RegionTime.TW_Region Then
                Dim ldate As String
                Dim month As String
                Dim year As String

                ldate = CStr(CShort(Mid(thisMonth, 1, 3)) + 1911) & "/" & Mid(thisMonth, 5, 2) & "/01"
                date_1 = CDate(ldate)

                date_2 = DateAdd(DateInterval.Month, 1, date_1)

                year = Format(DatePart(DateInterval.Year, date_2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - 1911, "000")
                month = Format(DatePart(DateInterval.Month, date_2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), "00")
                NextMonth = year & month
                Exit Function
            End If


            If datetype = RegionTime.CN_Region Then
                ' The CN branch returns CStr of a full Date, so its output carries a day and the
                ' culture's date layout.
                NextMonth = CStr(DateAdd(DateInterval.Month, 1, CDate(thisMonth)))
                Exit Function
            End If

        End Function

        ''' <summary>
        ''' Reads year and month at fixed positions, yyy/MM for TW or yyyy/MM for CN, and asks
        ''' DateTime.DaysInMonth, which accounts for leap years: 096/02 gives 28, 2008/02 gives 29.
        ''' A month outside 1 to 12 makes DaysInMonth throw ArgumentOutOfRangeException.
        ''' </summary>
        Public Overridable Function DateOfMonth(ByVal inyymm As String, Optional ByVal datetype As RegionTime = RegionTime.CN_Region) As String
            '取得該年該月份總天數
            '列如:比如傳入096/03 返回總共有幾天
            Dim li_days As Integer
            Dim year As String
            Dim month As String

            If datetype = RegionTime.TW_Region Then
                year = Mid(inyymm, 1, 3)
                month = Mid(inyymm, 5, 2)
                li_days = DateTime.DaysInMonth(CShort(year) + 1911, CShort(month))
                DateOfMonth = li_days.ToString
                Exit Function
            End If

            If datetype = RegionTime.CN_Region Then
                year = Mid(inyymm, 1, 4)
                month = Mid(inyymm, 6, 2)
                li_days = DateTime.DaysInMonth(CShort(year), CShort(month))
                DateOfMonth = li_days.ToString
                Exit Function
            End If


        End Function

        ''' <summary>
        ''' Treats the last four characters as MMdd and inserts slashes before and between them,
        ''' keeping whatever precedes as the year, so it serves both 20030608 to 2003/06/08 and
        ''' 0960315 to 096/03/15. Input shorter than four characters gives Left a negative length,
        ''' which throws.
        ''' </summary>
        Public Overridable Function FmtDate(ByVal indate As String) As String
            Dim ls_date As String
            ls_date = Right(indate, 4)
            ls_date = "/" & Left(ls_date, 2) & "/" & _
                      Right(ls_date, 2)

            FmtDate = Left(indate, Len(indate) - 4) & ls_date
        End Function

        ''' <summary>
        ''' Reverses FmtDate by dropping every slash, e.g. 096/03/15 becomes 0960315.
        ''' </summary>
        Public Overridable Function UnFmtDate(ByVal indate As String) As String
            UnFmtDate = Replace(indate, "/", "")
        End Function

    End Class

End Namespace
