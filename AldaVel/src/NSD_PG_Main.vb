' Computes the next send date for a message from its deadline settings and up to four send-offset
' slots, then writes the result back into the message record passed in. SetNextSenderDay first
' turns the deadline style into a target year, month and day, using 9999/99/99 to mean not
' resolved, and then clamps the day to the month's last day. For each enabled slot it subtracts
' that slot's day offset from the target. While the result is not after today, it moves the target
' forward by a year or a month, depending on the style. The earliest future date among the slots
' becomes the next send date, and the formatted deadline parts are stored with it.
Imports NSDCtrl
Imports NSDCtrl.NSDDate

Public Class NSD_PG_Main
    Implements IDisposable

    Public Sub New()
        Try
        Catch ex As Exception

        End Try
    End Sub

    Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the calculation finishes, including when a select-day deadline has no date
    ''' and nothing is written. It returns False only when an exception is caught.
    ''' </summary>
    Public Function SetNextSenderDay(ByRef ClsRef_Message As NSDSystemTable.NSDTbl_MessageInfo) As Boolean
        SetNextSenderDay = False
        Dim ClsLoc_NSDDate As NSDDate = Nothing
        Dim ClsLoc_NSDDateDiff As NSDDateDiff = Nothing
        Try
            If ClsLoc_NSDDate Is Nothing Then ClsLoc_NSDDate = New NSDDate
            If ClsLoc_NSDDateDiff Is Nothing Then ClsLoc_NSDDateDiff = New NSDDateDiff

            Dim StrLoc_NextD As String = Nothing
            ' The 99 and 9999 values mark parts that are not yet resolved. The later check on the
            ' integer copies relies on these markers to skip the calculation.
            Dim StrLoc_NextD_Month As String = "99"
            Dim StrLoc_NextD_Day As String = "99"
            Dim StrLoc_D_Year As String = "9999"
            Dim StrLoc_D_Month As String = "99"
            Dim StrLoc_D_Day As String = "99"

            Dim DtmLoc_NowDate As Date = Now.Date
            Dim IntLoc_Year As Integer = 9999
            Dim IntLoc_Month As Integer = 99
            Dim IntLoc_Day As Integer = 99
            ' A style other than the three listed leaves all integers at their markers, so the
            ' calculation block is skipped and the message is left unchanged.
            Select Case ClsRef_Message.Int_DeadlineStyle
                Case NSDSystemTable.NSDTbl_MessageInfo.NSD_Deadline_Style.Style_SelectDay
                    '指定日
                    If ClsLoc_NSDDate.IsDateNothing(ClsRef_Message.Date_Day01) Then GoTo L01
                    IntLoc_Year = ClsLoc_NSDDate.GetYear(ClsRef_Message.Date_Day01) : IntLoc_Month = ClsRef_Message.Date_Day01.Month : IntLoc_Day = ClsRef_Message.Date_Day01.Day
                    StrLoc_D_Year = IntLoc_Year.ToString
                    StrLoc_D_Month = IntLoc_Month.ToString.PadLeft(2, "0")
                    StrLoc_D_Day = IntLoc_Day.ToString.PadLeft(2, "0")
                Case NSDSystemTable.NSDTbl_MessageInfo.NSD_Deadline_Style.Style_MonthDay
                    '下１桁指定月
                    '日
                    If ClsRef_Message.Int_Day02_Day >= 1 AndAlso ClsRef_Message.Int_Day02_Day <= 31 Then
                        IntLoc_Day = ClsRef_Message.Int_Day02_Day
                        StrLoc_D_Day = IntLoc_Day.ToString.PadLeft(2, "0")
                    Else
                        ' An out-of-range day keeps IntLoc_Day at 99, so no next date is computed
                        ' for this message.
                        StrLoc_D_Day = "00"
                    End If
                    '月
                    StrLoc_D_Year = "0000"
                    ' D_Year is held as 0000 because this target recurs each year. An out-of-range
                    ' month leaves IntLoc_Month at 99, which skips the calculation.
                    If ClsRef_Message.Int_Day02_Month >= 1 AndAlso ClsRef_Message.Int_Day02_Month <= 12 Then
                        IntLoc_Month = ClsRef_Message.Int_Day02_Month
                        StrLoc_D_Month = IntLoc_Month.ToString.PadLeft(2, "0")
                        ' Worked example, with today being the 20th of month 6: month 8 gives this
                        ' year; month 6 with day 25 gives this year; month 6 with day 20 or
                        ' earlier gives next year; month 3 gives next year.
                        If IntLoc_Month > DtmLoc_NowDate.Month Then
                            '当月より未来の月なら　当年
                            IntLoc_Year = ClsLoc_NSDDate.GetYear(DtmLoc_NowDate)
                        ElseIf IntLoc_Month = DtmLoc_NowDate.Month Then
                            '当月なら　当年
                            IntLoc_Year = ClsLoc_NSDDate.GetYear(DtmLoc_NowDate)
                            If IntLoc_Day <= DtmLoc_NowDate.Day Then
                                '当日と同一または過ぎていれば翌年
                                IntLoc_Year = ClsLoc_NSDDate.GetYear(DtmLoc_NowDate) + 1
                            End If
                        Else
                            '当月より過去の月なら　翌年
                            IntLoc_Year = ClsLoc_NSDDate.GetYear(DtmLoc_NowDate) + 1
                        End If
                    Else
                        StrLoc_D_Month = "00"
                    End If
                Case NSDSystemTable.NSDTbl_MessageInfo.NSD_Deadline_Style.Style_Day
                    '日のみ指定月
                    '日
                    StrLoc_D_Year = "0000" : StrLoc_D_Month = "00"
                    If ClsRef_Message.Int_Day02_Day >= 1 AndAlso ClsRef_Message.Int_Day02_Day <= 31 Then
                        IntLoc_Day = ClsRef_Message.Int_Day02_Day
                        StrLoc_D_Day = IntLoc_Day.ToString.PadLeft(2, "0")
                        '年月のセット
                        IntLoc_Year = ClsLoc_NSDDate.GetYear(DtmLoc_NowDate) : IntLoc_Month = DtmLoc_NowDate.Month
                        ' Worked example, with today being the 20th: day 15 moves to next month,
                        ' and from month 12 that makes 13, which rolls over to month 1 of the next
                        ' year. A day equal to today also moves forward.
                        If IntLoc_Day <= DtmLoc_NowDate.Day Then
                            '当日と同一または過ぎていれば翌月
                            IntLoc_Month += 1
                            If IntLoc_Month = 13 Then
                                IntLoc_Year += 1 : IntLoc_Month = 1
                            End If
                        End If
                    Else
                        StrLoc_D_Day = "00"
                    End If
            End Select

            ' All three integers must have left their markers. The D_ strings and the next-send
            ' strings are stored on the message only inside this block.
            If IntLoc_Year <> 9999 AndAlso IntLoc_Month <> 99 AndAlso IntLoc_Day <> 99 Then
                '次回発信日
                Dim IntLoc_LastDay As Integer = ClsLoc_NSDDate.GetLastDay(IntLoc_Year, IntLoc_Month)
                Dim BlnLoc_LastDaySet As Boolean = False
                ' If the month is shorter than the requested day, for example day 31 where
                ' GetLastDay yields 30, the day is clamped to that value. BlnLoc_LastDaySet
                ' records this so later months are handled the same way.
                If IntLoc_LastDay < IntLoc_Day Then
                    IntLoc_Day = IntLoc_LastDay : BlnLoc_LastDaySet = True
                End If
                Dim DtmLoc_BaseDate As Date = ClsLoc_NSDDate.GetDateTime(IntLoc_Year, IntLoc_Month, IntLoc_Day, NSDDate.NSD_DayStyle.Style_LastDay)
                ' MaxValue means no slot has produced a future date yet; any real candidate
                ' compares earlier than it.
                Dim DtmLoc_WorkNextD As Date = DateTime.MaxValue
                Dim IntLoc_Cnt As Integer
                ' Counter values 0 to 3 map to sender slots 01 to 04. Each slot has an enable flag
                ' and a day offset.
                For IntLoc_Cnt = 0 To 4
                    Dim BlnLoc_ExecuteSender As Boolean = False : Dim IntLoc_DispSender As Integer = 0
                    Select Case IntLoc_Cnt
                        Case 0
                            BlnLoc_ExecuteSender = ClsRef_Message.Bln_SenderDay01 : IntLoc_DispSender = ClsRef_Message.Int_SenderDay01
                        Case 1
                            BlnLoc_ExecuteSender = ClsRef_Message.Bln_SenderDay02 : IntLoc_DispSender = ClsRef_Message.Int_SenderDay02
                        Case 2
                            BlnLoc_ExecuteSender = ClsRef_Message.Bln_SenderDay03 : IntLoc_DispSender = ClsRef_Message.Int_SenderDay03
                        Case 3
                            BlnLoc_ExecuteSender = ClsRef_Message.Bln_SenderDay04 : IntLoc_DispSender = ClsRef_Message.Int_SenderDay04
                    End Select
                    If BlnLoc_ExecuteSender Then
                        Dim BlnLoc_LoopExec As Boolean = False
                        ' The slot's number is a day offset subtracted from the target. For
                        ' example, a target of the 10th with offset 3 gives the 7th.
                        Dim DtmLoc_WorkDate As Date = DtmLoc_BaseDate.AddDays(IntLoc_DispSender * -1)
                        Dim IntLoc_Year_Cnt As Integer = 0 : Dim IntLoc_Month_Cnt As Integer = 0
                        Do
                            BlnLoc_LoopExec = False
                            ' Only dates that come after today are candidates. The earliest one
                            ' across all slots is kept by comparing each against DtmLoc_WorkNextD.
                            If ClsLoc_NSDDateDiff.DateDiff(DateInterval.Day, DtmLoc_NowDate, DtmLoc_WorkDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 0 Then
                                If ClsLoc_NSDDateDiff.DateDiff(DateInterval.Day, DtmLoc_WorkNextD, DtmLoc_WorkDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                                    DtmLoc_WorkNextD = DtmLoc_WorkDate
                                End If
                            Else
                                ' A select-day deadline is not advanced, so a past date from that
                                ' slot is dropped. The other two styles bump a year or a month
                                ' counter and recompute the date.
                                Select Case ClsRef_Message.Int_DeadlineStyle
                                    Case NSDSystemTable.NSDTbl_MessageInfo.NSD_Deadline_Style.Style_SelectDay
                                    Case NSDSystemTable.NSDTbl_MessageInfo.NSD_Deadline_Style.Style_MonthDay
                                        IntLoc_Year_Cnt += 1 : BlnLoc_LoopExec = True 'ループ処理の必要性識別）
                                    Case NSDSystemTable.NSDTbl_MessageInfo.NSD_Deadline_Style.Style_Day
                                        IntLoc_Month_Cnt += 1 : BlnLoc_LoopExec = True 'ループ処理の必要性識別）
                                End Select
                                If BlnLoc_LoopExec Then 'ループ処理が必要なら
                                    If BlnLoc_LastDaySet Then 'ラストデーをセットする必要性があれば
                                        '日付作成（BaseDate+差分年、月を加味）
                                        Dim DtmLoc_DateWork As Date = DtmLoc_BaseDate.AddYears(IntLoc_Year_Cnt).AddMonths(IntLoc_Month_Cnt)
                                        Dim IntLoc_WorkYear As Integer = DtmLoc_DateWork.Year
                                        Dim DtmLoc_CellWork As Date = New Date(IntLoc_WorkYear, DtmLoc_DateWork.Month, 1)
                                        DtmLoc_CellWork = ClsLoc_NSDDate.GetLastDate(DtmLoc_CellWork)
                                        DtmLoc_WorkDate = DtmLoc_CellWork.AddDays(IntLoc_DispSender * -1)
                                    Else
                                        ' The counters are applied to the base date on every pass,
                                        ' so pass n yields the base plus n years or n months,
                                        ' minus the offset.
                                        DtmLoc_WorkDate = DtmLoc_BaseDate.AddYears(IntLoc_Year_Cnt).AddMonths(IntLoc_Month_Cnt).AddDays(IntLoc_DispSender * -1)
                                    End If
                                End If
                            End If
                        Loop While BlnLoc_LoopExec
                    End If
                Next IntLoc_Cnt
                If DtmLoc_WorkNextD <> DateTime.MaxValue Then
                    ' Only a message whose use kind is USE_OK gets a next send date; any other
                    ' message keeps Nothing and the 99 markers.
                    If ClsRef_Message.Int_UseKind = NSDDataFile.NSD_DATA_USE_KIND.USE_OK Then
                        '次回発信日
                        StrLoc_NextD = ClsLoc_NSDDate.DateFormat(DtmLoc_WorkNextD, "yyyy/MM/dd") : StrLoc_NextD_Month = DtmLoc_WorkNextD.Month.ToString.PadLeft(2, "0") : StrLoc_NextD_Day = DtmLoc_WorkNextD.Day.ToString.PadLeft(2, "0")
                    End If
                End If
                If StrLoc_NextD = "9999" AndAlso StrLoc_NextD_Month = "99" AndAlso StrLoc_NextD_Day = "99" Then StrLoc_NextD = Nothing
                With ClsRef_Message
                    ' The results are written through the ByRef message, so the caller's object
                    ' sees them.
                    .Str_Next_SenderYMD = StrLoc_NextD : .Str_Next_SenderMonth = StrLoc_NextD_Month : .Str_Next_SenderDay = StrLoc_NextD_Day
                    .Str_D_Year = StrLoc_D_Year : .Str_D_Month = StrLoc_D_Month : .Str_D_Day = StrLoc_D_Day
                End With
            End If
            '終了処理
L01:
            SetNextSenderDay = True
        Catch ex As Exception
        Finally
            If ClsLoc_NSDDate IsNot Nothing Then ClsLoc_NSDDate = Nothing
            If ClsLoc_NSDDateDiff IsNot Nothing Then ClsLoc_NSDDateDiff = Nothing
        End Try
    End Function
End Class
