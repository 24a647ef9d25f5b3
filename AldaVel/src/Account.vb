''' <summary>
''' Lets the user edit one e-mail account record (name, address, sending server, port, account name,
''' password) stored in a file whose path the caller supplies through FileName. Load wraps six text
''' boxes in NSDTextBox helpers, then reads the file through NSDInfoFile with its Cryptography flag
''' set and fills the boxes from the record. OK and the send-test button both run IsOkInputAccount
''' and then SetAccount, which re-reads the file, overwrites the six fields and writes it back; the
''' send test then mails a test message using the saved record. FormClosing releases the helpers and
''' file handler, and the Details button opens Account_Server with the same file name and colors.
''' </summary>
Public Class Account
#Region " 定数 "
    ''' <summary>
    ''' Each index constant selects one slot of ClsPrv_TextBox; Load binds slot 0 to the name box
    ''' through slot 5 to the password box, and that same order is the Up/Down focus order in
    ''' Txt_PreviewKeyDown.
    ''' </summary>
    Private Const CstIntPrv_Text_Name As Integer = 0                ' 名前
    Private Const CstIntPrv_Text_EMailAddress As Integer = 1        ' 電子メールアドレス
    Private Const CstIntPrv_Text_ServerName As Integer = 2          ' サーバー名
    Private Const CstIntPrv_Text_PortNo As Integer = 3              ' ポート番号
    Private Const CstIntPrv_Text_AccountName As Integer = 4         ' アカウント名
    Private Const CstIntPrv_Text_Password As Integer = 5           ' パスワード

    ''' <summary>
    ''' Sizes the helper array and bounds the create and dispose loops, so it must equal the highest
    ''' index constant; adding a field means raising it and adding a case in Load.
    ''' </summary>
    Private Const CstIntPrv_Text_MaxIndex As Integer = 5           ' テキストの最大添え字(固定)
#End Region

#Region " 変数定義 "
    ''' <summary>
    ''' Typed as Object, so the Refresh call in Account_Move is late bound; the value is also handed
    ''' on to Account_Server and dropped on closing.
    ''' </summary>
    Private Cls_ParentForm As Object = Nothing                      ' 親フォーム
    ''' <summary>
    ''' Six helpers, created in Load and disposed in FormClosing; every other method reaches a text
    ''' box only through SetTextBox on the matching slot.
    ''' </summary>
    Private ClsPrv_TextBox(0 To CstIntPrv_Text_MaxIndex) As NSDTextBox  ' テキストボックス制御クラス
    ''' <summary>
    ''' Must be set before the form loads, because Load copies it into the file handler's FilePath;
    ''' SetAccount uses it again for both the re-read and the write.
    ''' </summary>
    Private StrCls_FileName As String = Nothing                              ' ファイル名
    Private Cls_InfoF As NSDInfoFile = Nothing                      ' ファイル処理クラス
    ''' <summary>
    ''' Holds the record read in Load; SetAccount re-reads into it and overwrites six fields, and
    ''' the send test passes this same instance to the mailer.
    ''' </summary>
    Private Cls_Account As NSDSystemTable.NSDSTbl_Account = Nothing           ' アカウントデータ
    ''' <summary>
    ''' RGB packs red + green*256 + blue*65536, here 255 + 65280 + 8388608 = 8454143, which
    ''' ColorTranslator.FromOle turns back into a Color.
    ''' </summary>
    Private Cls_GotFocusColor As System.Drawing.Color = System.Drawing.ColorTranslator.FromOle(RGB(255, 255, 128))      ' フォーカス取得時の色
    Private Cls_GotFocus_LabelColor As System.Drawing.Color = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 255))    ' フォーカス取得時の色(ラベル)
    Private Cls_TextBoxForColor As System.Drawing.Color = System.Drawing.Color.Black                                    ' テキストボックスの文字色
#End Region


#Region " [Method]  OK_Button_Click "
    '*************************************************************************************************
    '*  処理説明    ： OK_Button クリック処理
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Any exception is swallowed here, so the dialog simply stays open with no result set.
        Try
            ' Validation runs before SetAccount, so nothing is written to the file while a
            ' required field is empty or the address fails its check.
            If IsOkInputAccount() = False Then
                Exit Sub
            End If

            ' 保存してDialogResult.OK
            ' SetAccount shows its own error and returns False when the save failed; the dialog
            ' then stays open.
            If SetAccount() = False Then
                Exit Sub
            End If
            ' Reached only after a successful write, so a caller that sees OK can rely on the file
            ' holding the entered values.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception

        Finally

        End Try
    End Sub
#End Region

#Region " [Method]  Cancel_Button_Click "
    '*************************************************************************************************
    '*  処理説明    ： Cancel_Button クリック処理
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Nothing is written on Cancel; only SetAccount writes, so edits made since Load are
        ' dropped.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region " [Property]  FileName "
    '*************************************************************************************************
    '*  処理説明    ： アカウントファイル名
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Public Property FileName() As String
        Set(ByVal value As String)
            ' Stored only; Load and SetAccount read the field directly, so a change after Load
            ' affects only later saves.
            StrCls_FileName = value
        End Set
        Get
            Return StrCls_FileName
        End Get
    End Property
#End Region

#Region " [Property]  TxtGotFocusColor "
    '*************************************************************************************************
    '*  処理説明    ： テキストボックスのフォーカス受信色
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Public Property TxtGotFocusColor() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            ' The color is copied into each helper only during Load, so setting it after the form
            ' has loaded does not change the existing helpers.
            Cls_GotFocusColor = value
        End Set
        Get
            Return Cls_GotFocusColor
        End Get
    End Property
#End Region

#Region " [Property]  GotFocus_LabelColor "
    '*************************************************************************************************
    '*  処理説明    ： テキストボックスのフォーカス受信色(ラベル)
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Public Property GotFocus_LabelColor() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            ' Like TxtGotFocusColor, this is copied into the helpers once, in Load.
            Cls_GotFocus_LabelColor = value
        End Set
        Get
            Return Cls_GotFocus_LabelColor
        End Get
    End Property
#End Region

#Region " [Property]  TxtForColor "
    '*************************************************************************************************
    '*  処理説明    ： テキストボックスの文字色
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Public Property TxtForColor() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            ' Applied to each text box's ForeColor during Load; Btn_Details passes it on to
            ' Account_Server.
            Cls_TextBoxForColor = value
        End Set
        Get
            Return Cls_TextBoxForColor
        End Get
    End Property
#End Region

#Region " [Method]  MyParentForm "
    '*************************************************************************************************
    '*  処理説明    ： 呼び出し元フォーム設定
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Public Property MyParentForm() As Object
        Set(ByVal value As Object)
            ' Used by Account_Move for repainting and forwarded to Account_Server; FormClosing
            ' sets it back to Nothing.
            Cls_ParentForm = value
        End Set
        Get
            Return Cls_ParentForm
        End Get
    End Property
#End Region

#Region " [Event]  Account_Load "
    '*************************************************************************************************
    '*  処理説明    ： Account_Load イベント
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Sub Account_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Steps run in a fixed order: create the record and file handler if absent, build all six
        ' helpers, then read the file and fill the boxes; filling needs every SetTextBox to be
        ' assigned first.
        Try
            ' アカウント制御クラスセット
            If Cls_Account Is Nothing Then
                Cls_Account = New NSDSystemTable.NSDSTbl_Account
            End If

            ' ファイル処理クラスセット
            If Cls_InfoF Is Nothing Then
                Cls_InfoF = New NSDInfoFile
            End If

            Dim IntLoop As Integer

            ' Each pass creates a fresh helper, gives it the shared focus settings, then binds its
            ' own text box and label by index.
            For IntLoop = 0 To CstIntPrv_Text_MaxIndex
                ' テキストボックス制御クラスセット
                ClsPrv_TextBox(IntLoop) = New NSDTextBox
                With ClsPrv_TextBox(IntLoop)
                    .BackColorChange = True                         ' フォーカス受信→背景色変更あり
                    .LabelColorChange = True                        ' フォーカス受信→ラベル色変更あり
                    .GotFocusColor = Cls_GotFocusColor              ' フォーカス取得時の色
                    .GotFocus_LabelColor = Cls_GotFocus_LabelColor  ' フォーカス取得時の色(ラベル)

                    Select Case IntLoop
                        Case CstIntPrv_Text_Name
                            .SetTextBox = Txt_UserName
                            .SetLabel = Lbl_UserName
                            ' Name and address share the group label Lbl_UserInfo, server and port
                            ' share Lbl_ServerInfo, and account name and password share
                            ' Lbl_MailServerInfo.
                            .AddLabelCtrl(Lbl_UserInfo, False)

                        Case CstIntPrv_Text_EMailAddress
                            .SetTextBox = Txt_UserAddress
                            .SetLabel = Lbl_UserAddress
                            .AddLabelCtrl(Lbl_UserInfo, False)

                        Case CstIntPrv_Text_ServerName
                            .SetTextBox = Txt_SmtpServer
                            .SetLabel = Lbl_SmtpServer
                            .AddLabelCtrl(Lbl_ServerInfo, False)

                        Case CstIntPrv_Text_PortNo
                            .SetTextBox = Txt_Port
                            .SetLabel = Lbl_Port
                            .AddLabelCtrl(Lbl_ServerInfo, False)
                            ' Only the port box is restricted with NSDTextBox.INPUT_STRING.Number;
                            ' the other five keep the helper's default input setting.
                            .InputString = NSDTextBox.INPUT_STRING.Number

                        Case CstIntPrv_Text_AccountName
                            .SetTextBox = Txt_AccountName
                            .SetLabel = Lbl_AccountName
                            .AddLabelCtrl(Lbl_MailServerInfo, False)

                        Case CstIntPrv_Text_Password
                            .SetTextBox = Txt_Password
                            .SetLabel = Lbl_Password
                            .AddLabelCtrl(Lbl_MailServerInfo, False)
                    End Select

                    ' Placed after the Select so it applies to every box; it depends on SetTextBox
                    ' having been assigned by the matching case.
                    .SetTextBox.ForeColor = Cls_TextBoxForColor     ' テキストボックスの文字色
                    .GotFocusSelectedText = True                    ' テキストを選択状態にする
                End With
            Next

            '-------------------
            ' ファイル読込
            '-------------------
            ' ファイル指定
            Cls_InfoF.FilePath = StrCls_FileName
            ' 暗号化有(アカウント)
            Cls_InfoF.Cryptography = True

            ' 読込
            Call Cls_InfoF.ReadInfo(Cls_Account, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)

            ' ユーザーのメモリにコピー
            ClsPrv_TextBox(CstIntPrv_Text_Name).SetTextBox.Text = Cls_Account.UserName              ' 名前
            ClsPrv_TextBox(CstIntPrv_Text_EMailAddress).SetTextBox.Text = Cls_Account.EMailAddress  ' 電子メールアドレス
            ClsPrv_TextBox(CstIntPrv_Text_ServerName).SetTextBox.Text = Cls_Account.MailServer      ' サーバー名
            ClsPrv_TextBox(CstIntPrv_Text_PortNo).SetTextBox.Text = Cls_Account.PortNo              ' ポート番号
            ClsPrv_TextBox(CstIntPrv_Text_AccountName).SetTextBox.Text = Cls_Account.AccountName    ' アカウント名
            ClsPrv_TextBox(CstIntPrv_Text_Password).SetTextBox.Text = Cls_Account.PassWord          ' パスワード

            ' Return inside Try still passes through the empty Finally; any exception above leaves
            ' the remaining boxes as they were.
            Return
        Catch ex As Exception

        Finally

        End Try
    End Sub
#End Region

#Region " [Event]  Account_FormClosing "
    '*************************************************************************************************
    '*  処理説明    ： Account_FormClosing イベント
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Sub Account_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Only the references are dropped; the parent form itself is not closed or disposed.
            If Cls_ParentForm Is Nothing = False Then
                Cls_ParentForm = Nothing                        ' 親フォーム
            End If

            If Cls_Account Is Nothing = False Then
                Cls_Account = Nothing
            End If

            ' ファイル処理クラス破棄
            If Cls_InfoF Is Nothing = False Then
                ' Dispose runs before the field is cleared, so the handler's resources are
                ' released even though the form keeps no reference.
                Cls_InfoF.Dispose()
                Cls_InfoF = Nothing
            End If

            Dim IntLoop As Integer

            ' Disposes every helper slot from 0 to the max index, mirroring the creation loop in
            ' Load.
            For IntLoop = 0 To CstIntPrv_Text_MaxIndex
                ' テキストボックス制御クラス破棄
                ClsPrv_TextBox(IntLoop).Dispose()
                ClsPrv_TextBox(IntLoop) = Nothing
            Next

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " [Event]  Account_Move "
    '*************************************************************************************************
    '*  処理説明    ： Account_Move イベント
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Sub Account_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            ' Refresh asks the parent form to repaint while this dialog is being dragged over it.
            If Cls_ParentForm Is Nothing = False Then
                Cls_ParentForm.Refresh()
            End If
        Catch ex As Exception

        Finally

        End Try
    End Sub
#End Region

#Region " [Method]  SetAccount "
    '*************************************************************************************************
    '*  処理説明    ： 電子メールアカウントの設定を保存する
    '*              ： 
    '*  戻り値      ： True:保存成功
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Function SetAccount() As Boolean
        ' Sets the path and the Cryptography flag again, so the write does not depend on the state
        ' Load left in the handler.
        Try
            ' ファイル処理クラスセット
            Cls_InfoF.FilePath = StrCls_FileName
            ' 暗号化有(アカウント)
            Cls_InfoF.Cryptography = True

            ' アカウント制御クラスセット
            If Cls_Account Is Nothing Then
                Cls_Account = New NSDSystemTable.NSDSTbl_Account
            End If

            ' 読込
            Call Cls_InfoF.ReadInfo(Cls_Account, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)
            ' コピー
            With Cls_Account
                ' Name, address, server and port are trimmed, while account name and password are
                ' stored as typed, so "  pass " keeps its spaces.
                .UserName = ClsPrv_TextBox(CstIntPrv_Text_Name).SetTextBox.Text.Trim()                      ' 名前
                .EMailAddress = ClsPrv_TextBox(CstIntPrv_Text_EMailAddress).SetTextBox.Text.Trim()          ' 電子メールアドレス
                .MailServer = ClsPrv_TextBox(CstIntPrv_Text_ServerName).SetTextBox.Text.Trim()              ' サーバー名
                .PortNo = ClsPrv_TextBox(CstIntPrv_Text_PortNo).SetTextBox.Text.Trim()                      ' ポート番号
                .AccountName = ClsPrv_TextBox(CstIntPrv_Text_AccountName).SetTextBox.Text                   ' アカウント名
                .PassWord = ClsPrv_TextBox(CstIntPrv_Text_Password).SetTextBox.Text                         ' パスワード
            End With

            ' 暗号化有(アカウント)
            Cls_InfoF.Cryptography = True

            ' 書込
            SetAccount = Cls_InfoF.WriteInfo(StrCls_FileName, Cls_Account, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)

        Catch ex As Exception

        End Try
        ' If an exception occurred before the assignment above, the function variable still holds
        ' its default False, so a failure message is shown for both a thrown error and a write
        ' that returned False.
        If SetAccount = False Then
            Call NSDMsgBox("電子メールアカウントの保存に失敗しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        End If
    End Function
#End Region

#Region " [Method]  IsOkInputAccount "
    '*************************************************************************************************
    '*  処理説明    ： アカウントの入力チェック
    '*              ： 
    '*  戻り値      ： True:入力OK
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Function IsOkInputAccount() As Boolean
        ' Each failed check shows its message and leaves through Exit Function, which returns the
        ' function's default False; only when every check passes is True returned.
        Dim BlnRtn As Boolean = False

        Try
            ' 名前
            If String.IsNullOrEmpty(ClsPrv_TextBox(CstIntPrv_Text_Name).SetTextBox.Text.Trim()) = True Then
                Call NSDMsgBox("名前が入力されていません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                Exit Function
            End If

            ' 電子メールアドレス
            If String.IsNullOrEmpty(ClsPrv_TextBox(CstIntPrv_Text_EMailAddress).SetTextBox.Text.Trim()) = True Then
                Call NSDMsgBox("電子メールアドレスが入力されていません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                Exit Function
            End If
            ' Format checking is delegated to the helper bound to the address box, and runs only
            ' after the box is known to be non-empty.
            If ClsPrv_TextBox(CstIntPrv_Text_EMailAddress).IsOkMailAddress() = False Then
                Call NSDMsgBox("電子メールアドレスが正しく入力されていません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                Exit Function
            End If

            ' 送信用サーバー名
            If String.IsNullOrEmpty(ClsPrv_TextBox(CstIntPrv_Text_ServerName).SetTextBox.Text.Trim()) = True Then
                Call NSDMsgBox("送信用サーバー名が入力されていません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                Exit Function
            End If

            ' ポート番号
            If String.IsNullOrEmpty(ClsPrv_TextBox(CstIntPrv_Text_PortNo).SetTextBox.Text.Trim()) = True Then
                Call NSDMsgBox("ポート番号が入力されていません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                Exit Function
            End If

            ' アカウント名
            If String.IsNullOrEmpty(ClsPrv_TextBox(CstIntPrv_Text_AccountName).SetTextBox.Text.Trim()) = True Then
                Call NSDMsgBox("アカウント名が入力されていません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                Exit Function
            End If

            ' パスワード
            If String.IsNullOrEmpty(ClsPrv_TextBox(CstIntPrv_Text_Password).SetTextBox.Text.Trim()) = True Then
                Call NSDMsgBox("パスワードが入力されていません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                Exit Function
            End If

            BlnRtn = True

        Catch ex As Exception

        Finally

        End Try

        Return BlnRtn
    End Function
#End Region

#Region " [Event]  Btn_SendTest_Click "
    '*************************************************************************************************
    '*  処理説明    ： 送信テスト ボタン クリック処理
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Sub Btn_SendTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SendTest.Click
        Try
            ' The wait cursor is set before the confirmation prompt; Finally restores the default
            ' cursor on every exit path, including the early ones.
            Cursor.Current = Cursors.WaitCursor

            ' Any answer other than Yes ends the test with nothing validated or saved.
            If Mdl_Msg.NSDMsgBox("送信テストを行います。" & vbNewLine & _
                                 "入力中の情報を保存し、送信テストを行います。" & vbNewLine & vbNewLine & _
                                 "よろしいですか？", MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            ' アカウント情報の入力チェック
            If IsOkInputAccount() = False Then
                Exit Sub
            End If

            ' アカウント情報の保存
            Call SetAccount()

            ' メール送信 (テスト送信専用)
            Using Cls_SendMail As New NSD_PG_SendMail
                With Cls_SendMail
                    .AccountInfo = Cls_Account                                                  ' アカウント設定
                    .SetFromAddress(Cls_Account.EMailAddress, Cls_Account.UserName)             ' 送信者のアドレス設定
                    ' The same address and display name serve as the header From and the envelope
                    ' sender.
                    .SetSenderAddress(Cls_Account.EMailAddress, Cls_Account.UserName)           ' 送信者のアドレス(エンベロープFrom,Errorのアドレス)設定

                    ' All five leading arguments are Nothing and the Test_Data style is chosen;
                    ' the success message appears only when SendMail returns True, and no message
                    ' is shown here otherwise.
                    If .SendMail(Nothing, Nothing, Nothing, Nothing, Nothing, NSD_PG_SendMail.EmailSendDataStyle.Test_Data) = True Then
                        Call NSDMsgBox("テストメールを送信しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                    End If

                End With
            End Using


        Catch ex As Exception

        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

#Region " [Event]  Btn_Details_Click "
    '*************************************************************************************************
    '*  処理説明    ： 詳細 ボタン クリック処理
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Sub Btn_Details_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Details.Click
        Try
            ' Opens the server-details dialog modally with the same parent, file name and colors
            ' as this dialog; Using disposes it after ShowDialog returns.
            Using Cls_Account_Server As New AldaVel.Account_Server
                With Cls_Account_Server
                    .MyParentForm = Cls_ParentForm                  ' 親フォーム設定
                    .FileName = FileName                            ' ファイル名設定
                    .TxtGotFocusColor = TxtGotFocusColor                ' テキストボックスフォーカス取得時の色
                    .GotFocus_LabelColor = GotFocus_LabelColor          ' ラベルのフォーカス取得時の色
                    .TxtForColor = TxtForColor                      ' テキストボックスの色

                    .ShowDialog()

                End With
            End Using
        Catch ex As Exception

        Finally

        End Try
    End Sub
#End Region

#Region " [Event]  Txt_PreviewKeyDown "
    '*************************************************************************************************
    '*  処理説明    ： Txt_PreviewKeyDown イベント
    '*              ： 
    '*  戻り値      ： なし
    '*                  []
    '*  備考        ： 
    '*************************************************************************************************
    Private Sub Txt_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Txt_UserName.PreviewKeyDown, Txt_UserAddress.PreviewKeyDown, Txt_SmtpServer.PreviewKeyDown, Txt_Port.PreviewKeyDown, Txt_AccountName.PreviewKeyDown, Txt_Password.PreviewKeyDown
        Try
            ' A local copy is taken so Shift+Enter can be remapped without touching e.KeyCode.
            Dim S_KeyCode As Keys = e.KeyCode

            ' Enterキー+Shiftキー
            Select Case S_KeyCode
                ' Keys.Return and Keys.Enter share the same value (13); with Shift held the key is
                ' treated as Up, so Shift+Enter moves focus backward.
                Case Keys.Return, Keys.Enter        ' Shift修飾子の考慮
                    If e.Shift = True Then
                        S_KeyCode = Keys.Up
                    End If
                ' These empty cases leave the code unchanged; keys other than Up, Down and Enter
                ' fall through both selects with no effect.
                Case Keys.Up
                Case Keys.Down
                Case Else
            End Select

            ' Focus order is name, address, server, port, account name, password, then the OK
            ' button; Up walks it backward and Enter or Down forward.
            Select Case S_KeyCode
                Case Keys.Up
                    If sender Is Txt_UserName Then
                        ' Up in the first box keeps focus there but still sets IsInputKey, so the
                        ' key is handled as input to the box rather than as a dialog key.
                        e.IsInputKey = True
                    ElseIf sender Is Txt_UserAddress Then
                        Txt_UserName.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_SmtpServer Then
                        Txt_UserAddress.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_Port Then
                        Txt_SmtpServer.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_AccountName Then
                        Txt_Port.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_Password Then
                        Txt_AccountName.Focus()
                        e.IsInputKey = True
                    End If
                ' Shift+Enter was already remapped to Up above, so only plain Enter and Down reach
                ' this case.
                Case Keys.Return, Keys.Enter, Keys.Down        ' Shift修飾子の考慮
                    If sender Is Txt_UserName Then
                        Txt_UserAddress.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_UserAddress Then
                        Txt_SmtpServer.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_SmtpServer Then
                        Txt_Port.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_Port Then
                        Txt_AccountName.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_AccountName Then
                        Txt_Password.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Txt_Password Then
                        ' Enter in the last box moves focus to OK instead of pressing it, so
                        ' saving still takes a separate press.
                        OK_Button.Focus()
                        e.IsInputKey = True
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
