' Lets the caller pick a list colour by name and gives back both the name and the matching
' Drawing.Color. The caller may set SelectStrColor before showing the dialog. Load creates an
' NSDHtmlColor helper, attaches it to Cmb_ListColor and seeds it with that name, or "White" when
' the name is empty. OK reads the chosen name back from the helper and resolves it with GetColor,
' storing both in fields that the properties expose after the dialog returns OK. FormClosed
' disposes the helper, so callers read the properties, not the helper. Each handler swallows its
' exceptions, so a failure shows no message.
Option Strict On
Option Explicit On 

Public Class Dialog_HelpListColor

    ' **********************************************************************************
    '   概　要  ：ヘルプリストの色設定
    '   備　考  ：
    ' **********************************************************************************

    '=======================================
    'コンボボックス処理クラス
    '=======================================
    Private Cls_ColorCmbBox As NSDHtmlColor = Nothing

    '=======================================
    'プロパティー用変数
    '=======================================
    '選択された色名称
    Private StrCls_SelectColor As String = Nothing
    '色
    Private Cls_SelectColor As Drawing.Color = System.Drawing.Color.White

    '========================================================================================
    '   [  機能 ]   OKボタンクリック処理
    '   [注意点]
    '========================================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' An exception from the sub stops here without a message, leaving the form open because
        ' DialogResult was not yet set.
        Try
            'OKボタンクリック処理
            Call OK_Button_Click_Sub()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   OKボタンクリック後処理
    '   [注意点]
    '========================================================================================
    Private Sub OK_Button_Click_Sub()
        ' The name is stored before the colour is resolved. If GetColor throws, SelectStrColor
        ' already holds the new name while SelectColor keeps the old colour, and the form stays
        ' open.
        Try
            'フィールド情報を返す
            '選択している色名称
            Me.StrCls_SelectColor = Me.Cls_ColorCmbBox.Color
            '色
            Me.Cls_SelectColor = Me.Cls_ColorCmbBox.GetColor(Me.StrCls_SelectColor)

            '****************************************
            '処理終了
            '****************************************
            'フォームを閉じる：OK
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' Setting DialogResult before Close makes ShowDialog return OK. The values stay
            ' readable after closing because they live in this form's own fields, not in the
            ' helper that FormClosed disposes.
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   キャンセルボタンクリック処理
    '   [注意点]
    '========================================================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            'キャンセルボタンクリック処理
            Call Cancel_Button_Click_Sub()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   キャンセルボタンクリック後処理
    '   [注意点]
    '========================================================================================
    Private Sub Cancel_Button_Click_Sub()
        'フォームを閉じる：キャンセル
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' Neither field is touched here, so after Cancel both properties still hold what the
        ' caller set before showing the dialog.
        Me.Close()
    End Sub

    '========================================================================================
    '   [  機能 ]   プロパティー　
    '               設定されている色名称
    '   [注意点]
    '========================================================================================
    Public Property SelectStrColor() As String
        Get
            ' Load reads this name to seed the combo and replaces Nothing or an empty string with
            ' "White".
            Return StrCls_SelectColor
        End Get
        Set(ByVal value As String)
            StrCls_SelectColor = value
        End Set
    End Property

    '========================================================================================
    '   [  機能 ]   プロパティー　
    '               設定されている色
    '   [注意点]
    '========================================================================================
    Public Property SelectColor() As Drawing.Color
        Get
            ' Setting this before showing does not reach the combo, which is seeded only from the
            ' name. Only OK overwrites it with the colour resolved from the chosen name.
            Return Cls_SelectColor
        End Get
        Set(ByVal value As Drawing.Color)
            Cls_SelectColor = value
        End Set
    End Property

    '========================================================================================
    '   [  機能 ]   フォームロード処理
    '   [注意点]
    '========================================================================================
    Private Sub Dialog_HelpListColor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each load creates a new helper, attaches it to the combo and then assigns the starting
        ' name. An exception anywhere skips the rest silently.
        Try
            '============================================================================
            '画面初期設定
            '============================================================================
            'インスタンス生成
            Me.Cls_ColorCmbBox = New NSDHtmlColor

            'コントロール設定
            With Me.Cls_ColorCmbBox
                '色名コンボボックス設定
                .SetComboBox = Me.Cmb_ListColor

                '色名称が設定されていない場合は既定値
                If String.IsNullOrEmpty(Me.StrCls_SelectColor) = True Then
                    ' With no name from the caller, the default "White" agrees with the field's
                    ' initial Color.White, so name and colour start out consistent.
                    Me.StrCls_SelectColor = "White"
                End If

                '色名称の設定
                .Color = Me.StrCls_SelectColor
            End With

            '****************************************
            '処理終了
            '****************************************
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   フォームクローズ処理
    '   [注意点]
    '========================================================================================
    Private Sub Dialog_HelpListColor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            '色名コンボボックス解放
            If Me.Cls_ColorCmbBox IsNot Nothing Then
                ' Releases the combo helper when the form closes.
                Me.Cls_ColorCmbBox.Dispose()
                ' Clearing the field means the IsNot Nothing check skips a second Dispose if this
                ' handler runs again.
                Me.Cls_ColorCmbBox = Nothing
            End If

            '****************************************
            '処理終了
            '****************************************
        Catch ex As Exception
        End Try
    End Sub
End Class
