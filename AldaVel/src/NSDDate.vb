Namespace Global.NSDCtrl
    ''' <summary>日付処理クラス</summary>
    ''' <remarks>
    ''' 日付文字列は検索キー・ログに保存されるため、書式の"/"・":"は地域設定に関係なくそのまま出力します
    ''' （InvariantCulture）。読込も"yyyy/MM/dd"形式をどの地域設定でも受け付けます。
    ''' </remarks>
    Public Class NSDDate

        ''' <summary>日付の書式化（"yyyy/MM/dd"の"/"は常に"/"）</summary>
        Public Function DateFormat(ByVal DtmVal_Date As Date, ByVal StrVal_Format As String) As String
            ' The invariant culture also fixes named standard formats. For example, "d" gives
            ' "05/01/2024" for 2024-05-01 on any machine, because the invariant short-date pattern
            ' is MM/dd/yyyy.
            Return DtmVal_Date.ToString(StrVal_Format, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>日付として読める文字列の場合True（"2024/05/01"、"2024/05/01 10:30"など）</summary>
        Public Function IsDateData(ByVal StrVal_Date As String) As Boolean
            Dim DtmTmp As Date
            ' Only the success flag matters here; the parsed value in DtmTmp is thrown away.
            Return TryParseDate(StrVal_Date, DtmTmp)
        End Function

        ''' <summary>日付文字列を日付にします。読めない場合はNothing(Date.MinValue)</summary>
        Public Function GetDateTime(ByVal StrVal_Date As String) As Date
            ' Date.TryParse resets its output to Date.MinValue on failure. An unreadable string
            ' therefore returns MinValue, which IsDateNothing recognises.
            Dim DtmTmp As Date = Nothing
            TryParseDate(StrVal_Date, DtmTmp)
            Return DtmTmp
        End Function

        ''' <summary>年月日から日付を作成します</summary>
        ''' <param name="IntVal_Style">Style_LastDay:月にない日(4月31日など)はその月の末日</param>
        Public Function GetDateTime(ByVal IntVal_Year As Integer, ByVal IntVal_Month As Integer, ByVal IntVal_Day As Integer, ByVal IntVal_Style As NSD_DayStyle) As Date
            If IntVal_Style = NSD_DayStyle.Style_LastDay Then
                ' The day is clamped into the month's range. For example, 2024, 4, 31 becomes
                ' min(31, 30) = 30, giving 2024/04/30, and a day of 0 or below becomes 1. A month
                ' outside 1 to 12 still throws from DaysInMonth.
                IntVal_Day = Math.Max(1, Math.Min(IntVal_Day, GetLastDay(IntVal_Year, IntVal_Month)))
            End If
            ' Any style other than Style_LastDay skips the clamp, so a day that the month lacks
            ' throws ArgumentOutOfRangeException here.
            Return New Date(IntVal_Year, IntVal_Month, IntVal_Day)
        End Function

        ''' <summary>その月の末日の日付</summary>
        Public Function GetLastDate(ByVal DtmVal_Date As Date) As Date
            ' Keeps the year and month, replaces the day with the month's last one, and drops the
            ' time of day.
            Return New Date(DtmVal_Date.Year, DtmVal_Date.Month, GetLastDay(DtmVal_Date.Year, DtmVal_Date.Month))
        End Function

        ''' <summary>その月の日数</summary>
        Public Function GetLastDay(ByVal IntVal_Year As Integer, ByVal IntVal_Month As Integer) As Integer
            ' Leap years are handled by the framework: (2024, 2) gives 29 and (2023, 2) gives 28.
            Return Date.DaysInMonth(IntVal_Year, IntVal_Month)
        End Function

        ''' <summary>西暦年</summary>
        Public Function GetYear(ByVal DtmVal_Date As Date) As Integer
            Return DtmVal_Date.Year
        End Function

        ''' <summary>日付が未設定(Nothing = Date.MinValue)の場合True</summary>
        Public Function IsDateNothing(ByVal DtmVal_Date As Date) As Boolean
            ' The whole value is compared, so MinValue with any time part added does not count as
            ' unset.
            Return DtmVal_Date = Date.MinValue
        End Function

        Private Function TryParseDate(ByVal StrVal_Date As String, ByRef DtmRef_Date As Date) As Boolean
            ' Null or empty input fails at once. Whitespace-only input trims to empty and then
            ' fails both parses below.
            If String.IsNullOrEmpty(StrVal_Date) Then Return False
            ' The invariant parse comes first so that "2024/05/01" reads the same under any
            ' regional setting. The current-culture parse is only a fallback for local forms, and
            ' OrElse stops at the first success.
            Return Date.TryParse(StrVal_Date.Trim, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, DtmRef_Date) _
                OrElse Date.TryParse(StrVal_Date.Trim, DtmRef_Date)
        End Function

        ''' <summary>日付の差（Microsoft.VisualBasic.DateDiffと同じ結果）</summary>
        Public Class NSDDateDiff
            ''' <returns>Date2 - Date1（Dayの場合は日数）</returns>
            Public Function DateDiff(ByVal Interval As Microsoft.VisualBasic.DateInterval, ByVal Date1 As Date, ByVal Date2 As Date, Optional ByVal DayOfWeek As Microsoft.VisualBasic.FirstDayOfWeek = Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Optional ByVal WeekOfYear As Microsoft.VisualBasic.FirstWeekOfYear = Microsoft.VisualBasic.FirstWeekOfYear.Jan1) As Long
                ' Delegates to the Visual Basic runtime, so the result is Date2 minus Date1 in
                ' whole intervals and is negative when Date2 is earlier. For example, Day with
                ' 2024/05/01 and 2024/05/03 gives 2.
                Return Microsoft.VisualBasic.DateAndTime.DateDiff(Interval, Date1, Date2, DayOfWeek, WeekOfYear)
            End Function
        End Class

        ''' <summary>日付作成時の日の扱い</summary>
        Public Enum NSD_DayStyle
            ''' <summary>月にない日は末日にする</summary>
            Style_LastDay = 1
        End Enum
    End Class
End Namespace
