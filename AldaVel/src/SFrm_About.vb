Option Explicit On

''' <summary>
''' Version information: the product name and the version that System_Initialize read from
''' Version.xml at start (1.0.0 when the file is missing).
''' </summary>
Public Class SFrm_About

    ' **********************************************************************************
    '   概　要  ：バージョン情報
    '   備　考  ：
    ' **********************************************************************************

    '========================================================================================
    '   [  機能 ]   フォームロード処理
    '   [注意点]   起動時にバージョンを読んでいない場合はここで読む
    '========================================================================================
    Private Sub SFrm_About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any error ends the setup, and labels not yet set keep their designer text.
        Try
            If BlnPub_SystemVersion = False Then
                ' The version is read here only if start-up has not already done so.
                Call GetNSDSystemVersion(True)
            End If

            'システム名
            If String.IsNullOrEmpty(StrPub_SystemName) = False Then
                ' An empty system name falls back to the built-in constant.
                Me.Lbl_ProductName.Text = StrPub_SystemName
            Else
                Me.Lbl_ProductName.Text = CstClsStr_SystemName
            End If
            ' The title is built from the label, so it follows whichever name was chosen.
            Me.Text = Me.Lbl_ProductName.Text & "のバージョン情報"

            'バージョン
            Me.Lbl_Version.Text = "バージョン " & IntPub_SystemVersion_MajorNo & "." & IntPub_SystemVersion_MinorNo & "." & IntPub_SystemVersion_RevisionNo

            'ウィンドウ表示位置
            Using ClsPosition As New NSDClass.NSD_WindowsStartPosition
                ' The dialog is centred on its current screen before it first appears, and the
                ' Using block disposes the helper.
                Call ClsPosition.SetPosition(Me, NSDClass.NSD_WindowsStartPosition.NSD_FORM_START_POSITION.POSITION_CENTER)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   OKボタンクリック処理
    '   [注意点]
    '========================================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Closing is the only action, and no result is set for the caller.
        Me.Close()
    End Sub
End Class
