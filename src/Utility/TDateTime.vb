Namespace Utility
Public Class TDateTime

    ''' <summary>
    ''' Uses the Weekday numbering with Sunday first, 1 = Sun to 7 = Sat; any other number leaves
    ''' the result as Nothing.
    ''' </summary>
    Public Shared Function GetEnglishWeekdayName(ByVal WeekdaySN As Integer) As String
        On Error Resume Next
        Select Case WeekdaySN
            Case 1
                GetEnglishWeekdayName = "Sun"
            Case 2
                GetEnglishWeekdayName = "Mon"
            Case 3
                GetEnglishWeekdayName = "Tue"
            Case 4
                GetEnglishWeekdayName = "Wed"
            Case 5
                GetEnglishWeekdayName = "Thu"
            Case 6
                GetEnglishWeekdayName = "Fri"
            Case 7
                GetEnglishWeekdayName = "Sat"
        End Select
    End Function

    ''' <summary>
    ''' Maps 1 to 12 onto three-letter month names; any other number returns Nothing.
    ''' </summary>
    Public Shared Function GetEnglishMonthName(ByVal MonthSN As Integer) As String
        On Error Resume Next
        Select Case MonthSN
            Case 1
                GetEnglishMonthName = "Jan"
            Case 2
                GetEnglishMonthName = "Feb"
            Case 3
                GetEnglishMonthName = "Mar"
            Case 4
                GetEnglishMonthName = "Apr"
            Case 5
                GetEnglishMonthName = "May"
            Case 6
                GetEnglishMonthName = "Jun"
            Case 7
                GetEnglishMonthName = "Jul"
            Case 8
                GetEnglishMonthName = "Aug"
            Case 9
                GetEnglishMonthName = "Sep"
            Case 10
                GetEnglishMonthName = "Oct"
            Case 11
                GetEnglishMonthName = "Nov"
            Case 12
                GetEnglishMonthName = "Dec"
        End Select
    End Function

    ''' <summary>
    ''' Returns "MM|n|w", where n says which occurrence of its weekday the date is within its month
    ''' and w is the weekday from 0 for Sunday to 6 for Saturday; when the date is also the month's
    ''' last such weekday, "!!MM|L|w" is appended, so the fourth and last Sunday of December gives
    ''' "12|4|0!!12|L|0".
    ''' </summary>
    Public Shared Function GetWeekdayOrdinal(ByVal dat As Date) As String
        '我们的Styles (p_Styles): {月}|{第几个周}|{周几}!!{月}|{L}|{周几} / {月}|{第几个周}|{周几}/12|3|0 每月第3个周日，每年12月最后一个周日
        On Error Resume Next
        Dim intMonthCountOfWeekday As Integer
        Dim intDaysInMonth As Integer
        Dim intWeekdayOrdinal As Integer
        Dim intWeekday As Integer = Weekday(dat, FirstDayOfWeek.Sunday)
        intDaysInMonth = Date.DaysInMonth(Year(dat), Month(dat))
        ' Walks every day of the month and counts the days that share the date's weekday; the
        ' running count is captured when the loop reaches the date itself, and the final count is
        ' the month's total for that weekday.
        For i As Integer = 1 To intDaysInMonth
            If intWeekday = Weekday(DateSerial(Year(dat), Month(dat), i), FirstDayOfWeek.Sunday) Then
                intMonthCountOfWeekday += 1
                '如果相等，就加1
                If i = Day(dat) Then '若循环到的那一天等于输入的那一天，返回Count值，就是它所在的这周在月中是第几个了。
                    intWeekdayOrdinal = intMonthCountOfWeekday
                End If
            End If
        Next
        ' Equal counts mean no later day of that weekday exists in the month, so the date is the
        ' last one.
        If intMonthCountOfWeekday = intWeekdayOrdinal Then
            Return Format(dat, "MM") & "|" & intWeekdayOrdinal.ToString & "|" & (intWeekday - 1).ToString & "!!" & _
            Format(dat, "MM") & "|L|" & (intWeekday - 1).ToString
        Else
            Return Format(dat, "MM") & "|" & intWeekdayOrdinal.ToString & "|" & (intWeekday - 1).ToString
        End If
    End Function
End Class
End Namespace
