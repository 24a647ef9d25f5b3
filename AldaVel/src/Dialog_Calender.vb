' A date-picker dialog wraps the MonthCalendar MC_1. SelectionStart, SelectionEnd and
' DispMonthCount are read by Load, so they must be set before the form loads. Load fills the
' month-count combo box and copies the dates into the calendar. Choosing a combo entry sets the
' calendar's grid of months and then resizes the calendar and the form around it. A left-button
' double click on the calendar is detected by hand from MouseDown times and cursor positions and
' closes the dialog through the OK button, which sets DialogResult.OK. Exceptions in the handlers
' are caught and dropped, so a failed step leaves the form as it was.
Imports System.Globalization
Imports System.Threading


Public Class Dialog_Calender

#Region "定数"

#End Region

#Region "列挙体"
    '日付選択の列挙体
    Public Enum NSD_CALENDER_MONTH_COUNT As Integer
        ''' <summary>
        ''' Each value equals an index in Cmb_DispMonth, because SelectedIndex is compared directly
        ''' against these members. The Items.Add calls in Load must therefore keep this order.
        ''' </summary>
        COUNT_1 = 0
        COUNT_3 = 1
        COUNT_6 = 2
        COUNT_12 = 3
    End Enum
#End Region

#Region "クラスモジュール"

#End Region

#Region "クラス内宣言"

#End Region

#Region "構造体宣言"

#End Region

#Region "メンバ変数宣言"
    ''' <summary>
    ''' Screen coordinates of the cursor at the previous left press, compared with the current press
    ''' in IsInDoubleClickArea.
    ''' </summary>
    Private Cls_LastClickPosition As Point
    ''' <summary>
    ''' Ticks of the previous left press. A value of 0 means no press is recorded, so the next press
    ''' is far outside the double-click time.
    ''' </summary>
    Private IntCls64_LastClickTime As Int64
    ''' <summary>
    ''' Set once a press completes a double click, so that the press after it starts a new pair
    ''' instead of counting as another double click.
    ''' </summary>
    Private BlnCls_LastClickRaisedDoubleClick As Boolean
    Private DateCls_SelectionStart As DateTime
    Private DateCls_SelectionEnd As DateTime
    Private IntCls_DispMonthCount As Integer
    ''' <summary>
    ''' False until MyFormSizeRefresh first completes. Location and Anchor are assigned only while
    ''' it is False.
    ''' </summary>
    Private BlnCls_SizeInit As Boolean
#End Region

#Region "イベント"
    'カレンダコントロールのダブルクリックイベントのデリゲート
    Public Delegate Sub E_DoubleClick(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs)
    'カレンダコントロールのダブルクリックイベント
    Public Event Event_DoubleClick As E_DoubleClick
    Private Sub OK_Button_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs _
    ) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "プロパティ"
    'カレンダコントロール
    Public Property Month_Calender() As MonthCalendar
        Get
            Return MC_1
        End Get
        Set(ByVal Value As MonthCalendar)
            ' MC_1 carries Handles clauses, so assigning a new control moves the DateChanged and
            ' MouseDown handlers to that control.
            MC_1 = Value
        End Set
    End Property
    '選択開始日
    Public Property SelectionStart() As DateTime
        Get
            Return DateCls_SelectionStart
        End Get
        Set(ByVal Value As DateTime)
            DateCls_SelectionStart = Value
        End Set
    End Property
    '選択終了日
    Public Property SelectionEnd() As DateTime
        Get
            Return DateCls_SelectionEnd
        End Get
        Set(ByVal Value As DateTime)
            DateCls_SelectionEnd = Value
        End Set
    End Property
    '呼び出し元フォーム
    Public Property MyParentForm As Form
    '表示月数
    Public Property DispMonthCount() As NSD_CALENDER_MONTH_COUNT
        Get
            ' The value is read back from the combo box, which is filled only in Load, and it
            ' replaces the stored field; before Load the stored field is returned as it is.
            If Cmb_DispMonth.SelectedIndex >= 0 Then IntCls_DispMonthCount = Cmb_DispMonth.SelectedIndex
            Return IntCls_DispMonthCount
        End Get
        Set(ByVal Value As NSD_CALENDER_MONTH_COUNT)
            ' Only the field is stored. Once the combo has an index, the getter overwrites this
            ' value with the combo's index on the next read.
            IntCls_DispMonthCount = Value
        End Set
    End Property

#End Region

#Region "メソッド、関数"
    Public Sub New()

        ' 継承先で、 InitializeComponent() 呼び出しの前にコードを追加するときは注意してください。
        IntCls64_LastClickTime = 0
        BlnCls_LastClickRaisedDoubleClick = False
        ' Nothing on a DateTime gives DateTime.MinValue, which Load treats as "not set".
        DateCls_SelectionStart = Nothing
        DateCls_SelectionEnd = Nothing
        IntCls_DispMonthCount = 0
        '説明：フォーム内のサイズを調整したかどうかのフラグを初期化します。
        BlnCls_SizeInit = False
        Call InitializeComponent()

    End Sub
#End Region

#Region "デストラクタ"
    Private Sub Dialog_Calender_Disposed(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs _
                                            ) Handles Me.Disposed
        Try
        Catch ex As Exception
        Finally
        End Try
    End Sub
#End Region


#Region "フォームロードイベント"
    Private Sub Dialog_Calender_Load(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs _
    ) Handles MyBase.Load
        'カルチャ情報を一旦保存します。
        Dim Tmp_Culture As CultureInfo = CultureInfo.CurrentCulture
        Try
            ' The culture is switched to invariant only while Load runs, and the Finally block
            ' restores it even when a step throws.
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            '説明：表示範囲のコンボボックスにオプション項目を追加します
            With Cmb_DispMonth
                .Items.Add("1ヶ月")
                .Items.Add("3ヶ月")
                .Items.Add("6ヶ月")
                .Items.Add("1年")
                '説明：表示範囲のINDEXを設定します
                .SelectedIndex = IntCls_DispMonthCount
            End With
            ' Nothing is DateTime.MinValue, so a date the caller never set is skipped. For
            ' example, with only SelectionStart set, only MC_1.SelectionStart is assigned.
            Dim TmpDate As DateTime = Nothing
            '説明：カレンダーコンポーネント内の選択開始日を再設定します
            If TmpDate = SelectionStart Then
            Else
                MC_1.SelectionStart = SelectionStart
            End If
            If TmpDate = SelectionEnd Then
            Else
                MC_1.SelectionEnd = SelectionEnd
            End If
        Catch ex As Exception
            '説明：例外の発生の場合は処理を飛ばします
        Finally
            '説明：カルチャ情報を元に戻します。
            Thread.CurrentThread.CurrentCulture = Tmp_Culture
        End Try
    End Sub
#End Region


#Region "フォームクローズ"
    Private Sub Dialog_Calender_FormClosed(ByVal sender As System.Object, _
                                           ByVal e As System.Windows.Forms.FormClosedEventArgs _
                                           ) Handles MyBase.FormClosed
        Try
        Catch ex As Exception
        Finally
            '呼び出し元に制御が戻ります。
        End Try
    End Sub
#End Region

#Region "フォーム内サイズ調整"
    ''' <summary>
    ''' The calendar is sized to its PreferredSize, which grows with CalendarDimensions. The client
    ''' width becomes the calendar width + 2, and the button panel sits 2 pixels below the calendar.
    ''' For example, with calendar Top 25 and Height 160, the panel Top is 187; a panel Height of 30
    ''' gives a client height of 218.
    ''' </summary>
    Private Sub MyFormSizeRefresh()

        Try
            Dim WdtForm As Integer = 0
            Dim HgtForm As Integer = 0
#Region "MonthCalendar1"

#Region "プロパティ指定前の調整"
            With MC_1
#End Region

#Region "プロパティ指定"

#Region "表示位置 Location => Point"
                '説明：基準となるので最初に指定
                If BlnCls_SizeInit Then
                Else
                    .Location = New Point(1, 25)
                End If
#End Region

#Region "幅 Width => Int32"
                ' PreferredSize reflects the CalendarDimensions just set by the combo handler, so
                ' the calendar is resized on every pass.
                .Width = .PreferredSize.Width
#End Region

#Region "高さ Height => Int32"
                .Height = .PreferredSize.Height
#End Region

#Region "配置 Anchor"
                If BlnCls_SizeInit Then
                Else
                    .Anchor = _
                        System.Windows.Forms.AnchorStyles.Left Or _
                        System.Windows.Forms.AnchorStyles.Top
                End If
#End Region

                'フォームの幅に反映するコントロールの幅を取得
                WdtForm = .Width + 2
            End With
#End Region
#End Region


#Region "TableLayoutPanel1"

#Region "プロパティ指定前の調整"
            With TableLayoutPanel1
#End Region

#Region "プロパティ指定"

#Region "配置 Anchor"
                If BlnCls_SizeInit Then
                Else
                    .Anchor = _
                        System.Windows.Forms.AnchorStyles.Right Or _
                        System.Windows.Forms.AnchorStyles.Bottom
                End If
#End Region

#Region "表示位置 Location => Point"
                'X座標は変更なし
                .Top = MC_1.Top + MC_1.Height + 2
                HgtForm = .Top + .Height + 1
#End Region

#End Region
                'フォームの幅に反映するコントロールの幅を取得
                Me.ClientSize = New Size(WdtForm, HgtForm)
                'フォームの高さを調整
                .Top = ClientSize.Height - (.Height + 1)
                .Refresh()
            End With
#End Region
            Me.Refresh()
            '説明：フォーム内サイズの調整が完了したので、フラグをtrueに設定
            BlnCls_SizeInit = True
        Catch ex As Exception
            '説明：メッセージ表示せず、フォーム内サイズ調整を中止
        End Try
    End Sub
#End Region

#Region "カレンダダブルクリックイベント(スーパクラスではなくフォーム呼び出しMainに記述)"
    ''' <summary>
    ''' This method has no Handles clause and runs only if other code attaches it. It closes the
    ''' dialog the same way the OK button does.
    ''' </summary>
    Public Sub MonthCalendar_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            OK_Button.PerformClick()
        Catch ex As Exception
        Finally
        End Try
    End Sub
#End Region


    Private Sub Cmb_DispMonth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_DispMonth.SelectedIndexChanged
        Try
            Select Case Cmb_DispMonth.SelectedIndex
                Case NSD_CALENDER_MONTH_COUNT.COUNT_1
                    ' Each index maps to a columns by rows grid: 1×1, 3×1, 3×2 and 3×4, giving 1,
                    ' 3, 6 and 12 months. An index of -1 matches no case, but the form is still
                    ' resized.
                    MC_1.CalendarDimensions = New Drawing.Size(1, 1)
                Case NSD_CALENDER_MONTH_COUNT.COUNT_3
                    MC_1.CalendarDimensions = New Drawing.Size(3, 1)
                Case NSD_CALENDER_MONTH_COUNT.COUNT_6
                    MC_1.CalendarDimensions = New Drawing.Size(3, 2)
                Case NSD_CALENDER_MONTH_COUNT.COUNT_12
                    MC_1.CalendarDimensions = New Drawing.Size(3, 4)
            End Select
            Call Me.MyFormSizeRefresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Function IsInDoubleClickArea(ByVal Point1 As System.Drawing.Point, ByVal Point2 As System.Drawing.Point) As Boolean
        ' The test is inclusive on both axes. With a DoubleClickSize of 4×4, the points (100,100)
        ' and (104,97) count as one area, while (105,100) does not.
        If Math.Abs(Point1.X - Point2.X) > System.Windows.Forms.SystemInformation.DoubleClickSize.Width OrElse _
            Math.Abs(Point1.Y - Point2.Y) > System.Windows.Forms.SystemInformation.DoubleClickSize.Height Then
            Return False
        End If
        Return True
    End Function

    Private Sub MonthCalendar1_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MC_1.DateChanged

    End Sub

    Private Sub MonthCalendar1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MC_1.MouseDown

        Try
            Select Case e.Button
                Case System.Windows.Forms.MouseButtons.Left
                    If BlnCls_LastClickRaisedDoubleClick = False Then
                        ' The system double-click time is in milliseconds and is converted to
                        ' ticks at 10,000 per millisecond. For example, 500 ms becomes 5,000,000
                        ' ticks.
                        If Now.Ticks - IntCls64_LastClickTime <= System.Windows.Forms.SystemInformation.DoubleClickTime * TimeSpan.TicksPerMillisecond Then
                            ' Cursor.Position is used for both presses, so the stored and current
                            ' points are both in screen coordinates.
                            If IsInDoubleClickArea(Cls_LastClickPosition, Cursor.Position) Then
                                OK_Button.PerformClick()
                                BlnCls_LastClickRaisedDoubleClick = True
                            End If
                        End If
                    Else
                        ' A press right after a double click only clears the flag, but its time
                        ' and position are still recorded below, so the next press can pair with
                        ' it.
                        BlnCls_LastClickRaisedDoubleClick = False
                    End If

                    Cls_LastClickPosition = Cursor.Position
                    IntCls64_LastClickTime = Now.Ticks
                ' Any other mouse button clears the record, so a right click between two left
                ' presses prevents them from counting as a double click.
                Case Else
                    BlnCls_LastClickRaisedDoubleClick = False
                    IntCls64_LastClickTime = 0
            End Select

        Catch ex As Exception

        Finally

        End Try
    End Sub
End Class
