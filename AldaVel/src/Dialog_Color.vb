Option Explicit On

''' <summary>
''' Display colours of the input screen, kept in the client settings (ClientInfo.NSD): the back
''' colour of the box being typed in, the text colour, the colour of the focused item's title and
''' the back colour of a changed item. OK writes them with WriteProgramIni.
''' </summary>
Public Class Dialog_Color

    ' **********************************************************************************
    '   概　要  ：表示色の設定
    '   備　考  ：
    ' **********************************************************************************

    '=======================================
    'コンボボックス処理クラス
    '   0:入力中の背景色 1:入力文字の色 2:入力中の項目名の色 3:変更項目の背景色
    '=======================================
    Private Cls_ColorCmbBox() As NSDHtmlColor = Nothing

    '========================================================================================
    '   [  機能 ]   OKボタンクリック処理
    '   [注意点]
    '========================================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' If OK_Button_Click_Sub throws, the empty Catch swallows the error and Close is never
        ' reached, so the dialog stays open and nothing is reported.
        Try
            'OKボタンクリック処理
            Call OK_Button_Click_Sub()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   OKボタンクリック後処理
    '   [注意点]   設定を読み直してから、色だけを変えて書き込む
    '========================================================================================
    Private Sub OK_Button_Click_Sub()
        'プログラム情報Readのみ
        Call Mdl_SystemMain.ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, ClsPub_PgInfo)

        '選択されている色名称と色をセット
        With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo
            ' ReadProgramIni has just reloaded all settings from the files. Only these four
            ' colours differ from what is stored, so settings saved elsewhere since start-up are
            ' written back as they are now on disk. The indices 0–3 follow the order of CmbBoxs in
            ' the Load handler.
            .Str_InputTextBackColor = Me.Cls_ColorCmbBox(0).Color
            ' The name is converted into the colour straight away, because Color_ fields are not
            ' saved. Forms that read ClsPub_PgInfo then see the new colour without a restart.
            .Color_InputTextBackColor = Me.Cls_ColorCmbBox(0).GetColor(.Str_InputTextBackColor)
            .Str_TextForColor = Me.Cls_ColorCmbBox(1).Color
            .Color_TextForColor = Me.Cls_ColorCmbBox(1).GetColor(.Str_TextForColor)
            .Str_TitleForColor = Me.Cls_ColorCmbBox(2).Color
            .Color_TitleForColor = Me.Cls_ColorCmbBox(2).GetColor(.Str_TitleForColor)
            .Str_ChangeBackColor = Me.Cls_ColorCmbBox(3).Color
            ' The last pair, index 3, is the back colour of a changed item.
            .Color_ChangeBackColor = Me.Cls_ColorCmbBox(3).GetColor(.Str_ChangeBackColor)
        End With

        '端末情報(ClientInfo.NSD)に書き込む
        Call Mdl_SystemMain.WriteProgramIni(ClsPub_PgInfo, StrPub_ProgramIniFileName, StrPub_SystemIniFileName, True)

        'フォームを閉じる：OK
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' OK is set only after the write call returns without throwing.
        Me.Close()
    End Sub

    '========================================================================================
    '   [  機能 ]   キャンセルボタンクリック処理
    '   [注意点]
    '========================================================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        'フォームを閉じる：キャンセル
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' Nothing is written, so the colours kept in ClsPub_PgInfo stay as they were.
        Me.Close()
    End Sub

    '========================================================================================
    '   [  機能 ]   フォームロード処理
    '   [注意点]
    '========================================================================================
    Private Sub Dialog_Color_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' An exception here leaves the remaining combo boxes without a helper. The empty Catch
        ' hides it.
        Try
            ' The order of this array sets the meaning of indices 0–3. It must match both
            ' StrColors below and the indices used in OK_Button_Click_Sub.
            Dim CmbBoxs() As ComboBox = {Me.Cmb_InputTextBackColor, Me.Cmb_TextForColor, Me.Cmb_TitleForColor, Me.Cmb_ChangeBackColor}
            Dim StrColors() As String
            With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo
                StrColors = New String() {.Str_InputTextBackColor, .Str_TextForColor, .Str_TitleForColor, .Str_ChangeBackColor}
            End With

            ' One NSDHtmlColor helper is made per combo box, and each helper keeps a reference to
            ' its box.
            ReDim Me.Cls_ColorCmbBox(CmbBoxs.Length - 1)
            For IntCnt As Integer = 0 To CmbBoxs.Length - 1
                Me.Cls_ColorCmbBox(IntCnt) = New NSDHtmlColor
                With Me.Cls_ColorCmbBox(IntCnt)
                    '色名コンボボックス設定
                    .SetComboBox = CmbBoxs(IntCnt)
                    '設定されている色名称
                    If String.IsNullOrEmpty(StrColors(IntCnt)) = False Then
                        ' A name that is Nothing or empty is not passed on, so the combo keeps the
                        ' helper's own initial selection.
                        .Color = StrColors(IntCnt)
                    End If
                End With
            Next
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   フォームクロース処理
    '   [注意点]
    '========================================================================================
    Private Sub Dialog_Color_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The helpers are disposed on close, because each one holds its combo box.
        Try
            '色名コンボボックス解放
            If Me.Cls_ColorCmbBox IsNot Nothing Then
                For Each ClsColor As NSDHtmlColor In Me.Cls_ColorCmbBox
                    ' A slot can still be Nothing if Load failed after the ReDim, so each slot is
                    ' checked before Dispose.
                    If ClsColor IsNot Nothing Then ClsColor.Dispose()
                Next
                ' Clearing the array lets the disposed helpers be freed and makes a later pass
                ' skip the loop.
                Me.Cls_ColorCmbBox = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
