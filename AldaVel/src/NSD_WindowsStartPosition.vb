Namespace Global.NSDClass
    ''' <summary>
    ''' フォームの表示位置
    ''' </summary>
    Public Class NSD_WindowsStartPosition
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>
        ''' フォームの表示位置を設定する（フォームのある画面の作業領域が基準）
        ''' </summary>
        Public Sub SetPosition(ByVal Frm As System.Windows.Forms.Form, ByVal IntVal_Position As NSD_FORM_START_POSITION)
            ' Errors, such as a form whose handle cannot be resolved to a screen, leave the
            ' position unchanged.
            Try
                If Frm Is Nothing Then Exit Sub
                ' The screen holding most of the form is used, and its working area excludes the
                ' taskbar.
                Dim RctArea As Rectangle = Screen.FromControl(Frm).WorkingArea
                Select Case IntVal_Position
                    Case NSD_FORM_START_POSITION.POSITION_CENTER
                        ' A form larger than the area is put at its top left corner.
                        Frm.StartPosition = FormStartPosition.Manual
                        ' Integer division centres the form. For example, a 1920x1040 area at
                        ' (0,0) with a 400x300 form gives (760,370).
                        Frm.Location = New Point(RctArea.X + Math.Max(0, (RctArea.Width - Frm.Width) \ 2), _
                                                 RctArea.Y + Math.Max(0, (RctArea.Height - Frm.Height) \ 2))
                End Select
            Catch ex As Exception
            End Try
        End Sub

        Public Enum NSD_FORM_START_POSITION
            POSITION_CENTER
        End Enum
    End Class
End Namespace
