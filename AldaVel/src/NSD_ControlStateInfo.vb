Namespace Global.NSDClass
    ''' <summary>
    ''' 画面サイズ（標準・中・大）：フォームとコントロールの大きさ・文字サイズを倍率で変える
    ''' </summary>
    Public Class NSD_ControlStateInfo
        Implements IDisposable

        ''' <summary>コントロールの初期状態</summary>
        Private Class NSD_InitState
            ''' <summary>
            ''' The control is kept so that SetStateStyle can write the scaled values back to the
            ''' same object.
            ''' </summary>
            Public Ctrl As Control
            ''' <summary>
            ''' Bounds are taken as recorded, relative to the parent's client area. Every scaling
            ''' step starts from these values and not from the current ones, so calling
            ''' SetStateStyle again with another style never compounds the rates.
            ''' </summary>
            Public Bounds As Rectangle
            ''' <summary>
            ''' This is the font the control had when recorded, and it is the base for the scaled
            ''' point size.
            ''' </summary>
            Public Font As Font
        End Class

        ''' <summary>
        ''' This stays Nothing until GetInitState is given a form. While it is Nothing,
        ''' SetStateStyle does nothing.
        ''' </summary>
        Private Cls_Form As Form
        ''' <summary>
        ''' This is the form's client size at record time, and the form size is scaled from it.
        ''' </summary>
        Private Cls_FormClientSize As Size
        ''' <summary>
        ''' Entries are added parent first, then children, in the order of the Controls collections.
        ''' </summary>
        Private Cls_StateList As New List(Of NSD_InitState)
        ''' <summary>
        ''' GetInitState does not clear this list, so registrations made before or after recording
        ''' both count.
        ''' </summary>
        Private Cls_NotSizeChangeList As New List(Of Control)

        ''' <summary>フォームと全コントロールの初期の位置・大きさ・文字を記録する</summary>
        Public Sub GetInitState(ByVal Frm As System.Windows.Forms.Form)
            ' Clearing first means a second recording replaces the old entries instead of adding
            ' duplicates.
            Cls_StateList.Clear()
            Cls_Form = Frm
            If Frm Is Nothing Then Exit Sub
            ' The client size is used rather than the outer size, so borders and the title bar are
            ' not scaled.
            Cls_FormClientSize = Frm.ClientSize
            AddInitState(Frm)
        End Sub

        ''' <summary>
        ''' This walks depth first through every nested control. Because each Bounds is relative to
        ''' its own parent, scaling every level by the same rate keeps children in place inside
        ''' scaled containers.
        ''' </summary>
        Private Sub AddInitState(ByVal Parent As Control)
            For Each Ctrl As Control In Parent.Controls
                Cls_StateList.Add(New NSD_InitState With {.Ctrl = Ctrl, .Bounds = Ctrl.Bounds, .Font = Ctrl.Font})
                AddInitState(Ctrl)
            Next
        End Sub

        ''' <summary>大きさを変えないコントロール（位置は倍率に合わせて動く）</summary>
        Public Sub AddNotSizeChangeCtrl(ByVal Ctrl As System.Windows.Forms.Control)
            ' A control added twice stays in the list twice, but the Contains test treats it the
            ' same as once.
            If Ctrl IsNot Nothing Then Cls_NotSizeChangeList.Add(Ctrl)
        End Sub

        ''' <summary>画面サイズの倍率</summary>
        Public Function GetStateRate(ByVal IntVal_Style As NSD_CONTROL_STATE_STYLE) As Single
            ' Any value other than MIDDLE or LARGE, including NONE and NORMAL, gives 1.0.
            Select Case IntVal_Style
                Case NSD_CONTROL_STATE_STYLE.STATE_MIDDLE
                    Return 1.2F
                Case NSD_CONTROL_STATE_STYLE.STATE_LARGE
                    Return 1.4F
                Case Else
                    Return 1.0F
            End Select
        End Function

        ''' <summary>
        ''' 記録した初期状態に倍率を掛けて設定する（STATE_NORMAL・CONTROL_STATE_STYLE_NONEは何もしない）
        ''' </summary>
        Public Sub SetStateStyle(ByVal IntVal_Style As NSD_CONTROL_STATE_STYLE)
            If Cls_Form Is Nothing OrElse IntVal_Style = NSD_CONTROL_STATE_STYLE.CONTROL_STATE_STYLE_NONE Then Exit Sub
            Dim SngRate As Single = GetStateRate(IntVal_Style)
            ' The size is chosen before the program starts, so the normal size leaves the design as it is.
            If SngRate = 1.0F Then Exit Sub
            Try
                ' Layout is suspended while many bounds change, and the Finally block always
                ' resumes it, even after an exception.
                Cls_Form.SuspendLayout()
                For Each ClsState As NSD_InitState In Cls_StateList
                    With ClsState
                        ' The recorded size is the default, so a control registered with
                        ' AddNotSizeChangeCtrl keeps both its size and its font.
                        Dim SizeNew As Size = .Bounds.Size
                        If Not Cls_NotSizeChangeList.Contains(.Ctrl) Then
                            ' CInt rounds to the nearest integer, ties to even. For example, a
                            ' width of 75 at 1.4 becomes 105, and a height of 23 at 1.2 (27.6)
                            ' becomes 28.
                            SizeNew = New Size(CInt(.Bounds.Width * SngRate), CInt(.Bounds.Height * SngRate))
                            ' The point size is scaled from the recorded font, so 9pt becomes
                            ' 12.6pt at LARGE. A new Font object is created on every call.
                            .Ctrl.Font = New Font(.Font.FontFamily, .Font.SizeInPoints * SngRate, .Font.Style, GraphicsUnit.Point, .Font.GdiCharSet)
                        End If
                        ' Position is scaled for every control, fixed-size ones included. For
                        ' example, X=10 becomes X=14 at 1.4.
                        .Ctrl.Bounds = New Rectangle(New Point(CInt(.Bounds.X * SngRate), CInt(.Bounds.Y * SngRate)), SizeNew)
                    End With
                Next
                ' An exception before this line skips the form resize, while controls already
                ' changed keep their new bounds.
                Cls_Form.ClientSize = New Size(CInt(Cls_FormClientSize.Width * SngRate), CInt(Cls_FormClientSize.Height * SngRate))
            Catch ex As Exception
            Finally
                Cls_Form.ResumeLayout()
            End Try
        End Sub

        ''' <summary>
        ''' This only drops references. After it runs, SetStateStyle does nothing until GetInitState
        ''' is called again.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Cls_StateList.Clear()
            Cls_NotSizeChangeList.Clear()
            Cls_Form = Nothing
        End Sub

        ''' <summary>画面サイズ</summary>
        Public Enum NSD_CONTROL_STATE_STYLE
            ''' <summary>指定なし（現在の設定を使う）</summary>
            CONTROL_STATE_STYLE_NONE = -1
            ''' <summary>
            ''' NORMAL is 0, so MIDDLE and LARGE take the values 1 and 2.
            ''' </summary>
            STATE_NORMAL = 0
            STATE_MIDDLE
            STATE_LARGE
        End Enum
    End Class
End Namespace
