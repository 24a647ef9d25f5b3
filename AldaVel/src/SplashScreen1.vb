Option Explicit On

''' <summary>
''' Start-up splash of the program (My.Application shows it on a thread of its own). The main form
''' calls SetInitMessage from its own thread while loading.
''' </summary>
Public NotInheritable Class SplashScreen1

    ' **********************************************************************************
    '   概　要  ：起動画面
    '   備　考  ：SetInitMessage("IMAGE OFF")で画像を隠してメッセージを表示し、
    '             SetInitMessage("IMAGE ON")で画像の表示に戻す
    ' **********************************************************************************

    '画像表示の切替メッセージ
    Private Const CstStr_ImageOff As String = "IMAGE OFF"
    Private Const CstStr_ImageOn As String = "IMAGE ON"

    '========================================================================================
    '   [  機能 ]   起動時のメッセージ表示
    '   [注意点]   別スレッドから呼ばれた時は、起動画面のスレッドで実行する
    '========================================================================================
    Public Sub SetInitMessage(ByVal StrVal_Message As String)
        Try
            If Me.IsDisposed = True Then Exit Sub
            If Me.InvokeRequired = True Then
                Me.Invoke(New Action(Of String)(AddressOf Me.SetInitMessage), StrVal_Message)
                Exit Sub
            End If

            Select Case StrVal_Message
                Case CstStr_ImageOff
                    '画像を隠して、メッセージを表示
                    Me.P_Image.Visible = False
                    Me.Lbl_Message.Dock = DockStyle.Fill
                Case CstStr_ImageOn
                    '画像の表示に戻す
                    Me.Lbl_Message.Dock = DockStyle.Bottom
                    Me.P_Image.Visible = True
                Case Else
                    'メッセージ表示
                    Me.Lbl_Message.Text = StrVal_Message
            End Select
            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   フォームロード処理
    '   [注意点]
    '========================================================================================
    Private Sub SplashScreen1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'システム名
            If String.IsNullOrEmpty(CstClsStr_SystemName) = False Then
                Me.Lbl_ApplicationTitle.Text = CstClsStr_SystemName
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
