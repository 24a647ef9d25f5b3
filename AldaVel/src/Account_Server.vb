''' <summary>
''' Lets the user edit the mail-sending settings of an account (send style TcpClient or SmtpClient,
''' timeout, SSL, STARTTLS and authentication type), read from and written back to an encrypted info
''' file whose path the caller sets through FileName before the form loads. Load reads the file into
''' Cls_Account, builds the NSDTextBox/NSDControl focus-colour wrappers, then fills the controls.
''' Choosing the send style fires Cmb_SendStyle_SelectedIndexChanged, which rebuilds the
''' authentication list and the STARTTLS checkbox for that style. OK calls SetAccount, which copies
''' the controls back into Cls_Account and writes the file, and the dialog stays open if that fails.
''' The TcpClient STARTTLS choice is kept in BlnPrv_TcpClientSTARTTLS so it survives a switch to
''' SmtpClient and back, and FormClosed disposes the wrappers and the file object.
''' </summary>
Public Class Account_Server

#Region " メンバー変数宣言 "
    '秒数テキストボックス
    Private Const CstIntPrv_Text_TimeOut As Integer = 0
    ''' <summary>
    ''' Upper bound of ClsPrv_TextBox; with one text box the array has a single slot, index 0. Both
    ''' the setup loop in Load and the dispose loop in FormClosed run from 0 to this value, so a new
    ''' text box needs a new constant, a raised bound and a Case in Load.
    ''' </summary>
    Private Const CstIntPrv_Text_MaxIndex As Integer = CstIntPrv_Text_TimeOut
    'TCPクライアントのSTARTTLS使用フラグ
    Private BlnPrv_TcpClientSTARTTLS As Boolean = False
    '総合情報TextBox配列
    Private ClsPrv_TextBox(CstIntPrv_Text_MaxIndex) As NSDTextBox
    'ｺﾝﾄﾛｰﾙ配列の定数
    'Index
    '0:送信スタイル
    '1:SSL
    '2:STARTTLS
    '3:認証タイプ
    Private Const CstIntPrv_Control_SendStyle As Integer = 0
    Private Const CstIntPrv_Control_CheckSSL As Integer = 1
    Private Const CstIntPrv_Control_CheckSTARTTLS As Integer = 2
    Private Const CstIntPrv_Control_AttestationType As Integer = 3
    ''' <summary>
    ''' Upper bound of Cls_Control. Load binds each index 0..3 to its control through a Select Case,
    ''' and FormClosed disposes every slot, so the indexes must stay contiguous up to this value.
    ''' </summary>
    Private Const CstIntPrv_Control_MaxIndex As Integer = CstIntPrv_Control_AttestationType
    '総合情報コントロール配列
    Private Cls_Control(CstIntPrv_Control_MaxIndex) As NSDControl
    'この画面を呼び出したﾌｫｰﾑが設定するｷｬｯｼｭ的なもの
    Private Cls_ParentForm As Object = Nothing
    '必要な情報
    Private StrCls_FileName As String = Nothing         'ｱｶｳﾝﾄ情報ﾌｧｲﾙ名
    '情報ファイルクラス
    Private Cls_InfoF As NSDInfoFile = Nothing   '情報ﾌｧｲﾙクラス
    'NSDアカウント
    Private Cls_Account As New NSDSystemTable.NSDSTbl_Account

    'UI設定用
    '※↓デフォルト値
    '入力規制があるテキストが入力されている場合にのみ使用
    'フォーカスをもらった時の背景色
    Private Cls_GotFocusColor As Color = ColorTranslator.FromOle(RGB(&HFF, &HFF, &H80))
    'GotFocus_LabelText連動…フォーカスをもらった時のラベルの文字色
    Private Cls_GotFocus_LabelColor As Color = ColorTranslator.FromOle(RGB(&H0, &H0, &HFF))
    'テキストボックスの入力文字色
    Private Cls_TextBoxForColor As Color = Color.Black

#End Region

#Region " 画面用クラス定義 "

    ''' <summary>
    ''' コンボボックス用サブクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CmbItem
        '項目名
        Private Str_Name As String = Nothing
        '値
        Private Str_Value As String = Nothing

        ''' <summary>
        ''' ｺﾝｽﾄﾗｸﾀ(ｺﾝﾎﾞﾎﾞｯｸｽの設定)
        ''' </summary>
        ''' <param name="StrVal_Name">コンボボックス項目</param>
        ''' <param name="StrVal_Value">値</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal StrVal_Name As String, ByVal StrVal_Value As String)
            ' Callers pass enum members into these String parameters, so Value holds the member's
            ' number as text; the selection loops, Load and SetAccount compare or store that text.
            Me.Str_Name = StrVal_Name
            Me.Str_Value = StrVal_Value

        End Sub

        ''' <summary>
        ''' 名前
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Name() As String
            Set(ByVal value As String)
                Str_Name = value

            End Set
            Get
                Return Str_Name

            End Get
        End Property

        ''' <summary>
        ''' 値
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Value() As String
            Set(ByVal value As String)
                Str_Value = value

            End Set
            Get
                Return Str_Value

            End Get
        End Property

    End Class

#End Region

#Region " ボタン制御 "

    ''' <summary>
    ''' OKボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'ｱｶｳﾝﾄ設定の更新（失敗時はSetAccountがメッセージを出し、画面は開いたまま）
        If SetAccount() = False Then
            Exit Sub
        End If

        'OKボタンを押した
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' DialogResult OK is set only after the file was written; Close also runs the FormClosed
        ' cleanup.
        Me.Close()

    End Sub

    ''' <summary>
    ''' キャンセルボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        'キャンセルボタンを押した
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' Nothing is written on cancel; any changes stay only in this instance's Cls_Account.
        Me.Close()

    End Sub

#End Region

#Region " フォーム制御 "

#Region " プロパティ "
    ''' <summary>
    ''' 設定読込パス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FileName() As String
        Set(ByVal value As String)
            ' Must be set before the form loads: Load reads from this path and SetAccount writes
            ' back to the same path.
            StrCls_FileName = value
        End Set
        Get
            Return StrCls_FileName
        End Get
    End Property

    ''' <summary>
    ''' 背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TxtGotFocusColor() As Color
        Set(ByVal Value As Color)
            ' Read only in Load, when the wrappers are built, so a change made after the form is
            ' shown does not reach them.
            Cls_GotFocusColor = Value
        End Set
        Get
            Return Cls_GotFocusColor
        End Get
    End Property

    ''' <summary>
    ''' フォーカスあり時ラベルの文字色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GotFocus_LabelColor() As Color
        Set(ByVal Value As Color)
            Cls_GotFocus_LabelColor = Value
        End Set
        Get
            Return Cls_GotFocus_LabelColor
        End Get
    End Property

    ''' <summary>
    ''' テキストの前景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TxtForColor() As Color
        Set(ByVal Value As Color)
            ' Applied to the text box in Load only, like the other colour properties.
            Cls_TextBoxForColor = Value
        End Set
        Get
            Return Cls_TextBoxForColor
        End Get
    End Property

    ''' <summary>
    ''' この画面を呼び出したﾌｫｰﾑをｾｯﾄする。
    ''' </summary>
    ''' <value>[IN]呼び出したﾌｫｰﾑ</value>
    ''' <returns></returns>
    ''' <remarks>この画面の位置が動いたときに、ここで指定されたﾌｫｰﾑのRefreshメソッドを実行します。
    ''' （このフォーム上にNSDWindowコントロールを配置している場合にタイトルバーの色を再描画するためです。）</remarks>
    Public Property MyParentForm() As Object
        Set(ByVal value As Object)
            ' Held as Object so Move can call Refresh through late binding on any caller type;
            ' FormClosed clears it.
            Cls_ParentForm = value
        End Set
        Get
            Return Cls_ParentForm
        End Get
    End Property
#End Region

#Region " フォーム系イベント "

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Account_Server_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'NSDアカウント情報ファイルのロード
            If Cls_InfoF Is Nothing Then
                Cls_InfoF = New NSDInfoFile
            End If
            Cls_InfoF.FilePath = StrCls_FileName
            ' The flag is set here for the read and again in SetAccount before the write, so both
            ' go through the file object with cryptography on.
            Cls_InfoF.Cryptography = True
            If Cls_InfoF.ReadInfo(Cls_Account, GetType(NSDSystemTable.NSDSTbl_Account), Nothing) = False Then
                ' A False return is turned into an exception carrying the path, so the Catch below
                ' shows it in the message and cancels the dialog.
                Throw New System.IO.IOException(StrCls_FileName)
            End If

            Dim intCnt1 As Integer
            Dim intCnt2 As Integer
            '総合情報TextBoxの初期化
            For intCnt1 = 0 To CstIntPrv_Text_MaxIndex

                ClsPrv_TextBox(intCnt1) = New NSDTextBox

                With ClsPrv_TextBox(intCnt1)
                    .BackColorChange = True
                    .LabelColorChange = True
                    .GotFocusColor = Cls_GotFocusColor
                    .GotFocus_LabelColor = Cls_GotFocus_LabelColor

                    Select Case intCnt1
                        Case CstIntPrv_Text_TimeOut
                            .SetTextBox = Txt_TimeOut
                            .SetLabel = Lbl_TimeOut
                            '単位ラベル設定
                            .AddLabelCtrl(Lbl_TimeOut2, False)
                            .InputString = NSDTextBox.INPUT_STRING.Number

                    End Select

                    ' SetTextBox was assigned in the Case above; an index with no Case would leave
                    ' it unset, make this line throw and abort Load.
                    .SetTextBox.ForeColor = Cls_TextBoxForColor
                    .GotFocusSelectedText = True

                End With
            Next

            '総合情報コントロールの初期化
            For intCnt1 = 0 To CstIntPrv_Control_MaxIndex

                ' The SSL and STARTTLS checkboxes get no label, so only the two combo boxes change
                ' a label colour on focus.
                Cls_Control(intCnt1) = New NSDControl

                With Cls_Control(intCnt1)
                    .BackColorChange = True
                    .GotFocusColor = Cls_GotFocusColor
                    .GotFocus_LabelColor = Cls_GotFocus_LabelColor

                    Select Case intCnt1
                        Case CstIntPrv_Control_SendStyle
                            .SetControl = Cmb_SendStyle
                            .AddLabelCtrl(Lbl_SendStyle, False)
                        Case CstIntPrv_Control_CheckSSL
                            .SetControl = Chk_SSL
                        Case CstIntPrv_Control_CheckSTARTTLS
                            .SetControl = Chk_STARTTLS
                        Case CstIntPrv_Control_AttestationType
                            .SetControl = Cmb_AttestationType
                            .AddLabelCtrl(Lbl_AttestationType, False)
                    End Select

                End With
            Next

            '送信スタイルコンボ
            With Cmb_SendStyle
                '文字列設定
                .DisplayMember = "Name"
                ' Cleared first so the list always holds exactly these two entries.
                .Items.Clear()
                .Items.Add(New CmbItem("TcpClientで送信", NSDSmtp.MAIL_SEND_STYLE.TcpClient))
                .Items.Add(New CmbItem("SmtpClientで送信", NSDSmtp.MAIL_SEND_STYLE.SmtpClient))

                '選択する項目を選択
                For intCnt2 = 0 To .Items.Count - 1
                    ' Setting SelectedIndex raises SelectedIndexChanged, which builds the
                    ' authentication list and the STARTTLS state before the lines below run. If no
                    ' item matches the stored style, nothing is selected and the authentication
                    ' list stays empty.
                    If .Items(intCnt2).Value = Cls_Account.SendStyle Then
                        .SelectedIndex = intCnt2
                        Exit For
                    End If
                Next
            End With

            'タイムアウトはミリ秒のところを秒で表示する
            Dim intWk As Integer = 0
            ' A missing or non-numeric TimeOut leaves 0, which is shown as 0.
            If IsNumeric(Cls_Account.TimeOut) = True Then
                intWk = CInt(Cls_Account.TimeOut)
            End If
            If intWk <> 0 Then
                ' Here / is floating division and CInt rounds half to even: 30000 ms shows 30,
                ' 1500 shows 2, and 2500 also shows 2.
                intWk = CInt(intWk / 1000)
            End If
            Txt_TimeOut.Text = intWk

            'チェックボックスの設定
            Select Case Cls_Account.SendStyle
                Case NSDSmtp.MAIL_SEND_STYLE.TcpClient
                    ' Changing Checked raises Chk_SSL_CheckedChanged, which enables or disables
                    ' STARTTLS for TcpClient.
                    Chk_SSL.Checked = CBool(Cls_Account.TcpClientSSL)
                    ' The flag is loaded only now, after the send-style event already copied its
                    ' default False into the checkbox; this line and the next put the stored value
                    ' into both the field and the box.
                    BlnPrv_TcpClientSTARTTLS = CBool(Cls_Account.TcpClientSTARTTLS)
                    Chk_STARTTLS.Checked = BlnPrv_TcpClientSTARTTLS

                Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient
                    Chk_SSL.Checked = CBool(Cls_Account.SmtpClientSSL)
                    ' SmtpClient never uses STARTTLS, so the box is cleared whatever the file
                    ' holds.
                    Chk_STARTTLS.Checked = False
            End Select

            '認証タイプの設定
            Select Case Cls_Account.SendStyle
                Case NSDSmtp.MAIL_SEND_STYLE.TcpClient
                    '選択する項目を選択
                    Dim ItemWk As CmbItem
                    For Each ItemWk In Cmb_AttestationType.Items
                        ' Matched by Value, so the stored TcpClient type is found wherever it sits
                        ' in the list; with no match the list stays as the send-style event left
                        ' it.
                        If ItemWk.Value = Cls_Account.TcpClientAttestationType Then
                            Cmb_AttestationType.SelectedItem = ItemWk
                            Exit For
                        End If
                    Next

                Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient
                    ' SmtpClient types are selected by position, so the stored number must match
                    ' the list order built in SelectedIndexChanged. A value that is not a number
                    ' from 0 to 2 throws and cancels the dialog through the Catch.
                    Cmb_AttestationType.SelectedIndex = CInt(Cls_Account.SmtpClientAttestationType)
            End Select

        Catch ex As Exception
            '読込・設定に失敗した場合は、途中までの設定を書き戻さないように閉じる
            Call NSDMsgBox("アカウント設定の読込に失敗しました。" & vbCrLf & ex.Message, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
            ' Cancel tells the caller nothing was saved, so a half-filled form is never written
            ' back.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' フォーム位置移動時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Account_Server_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            '呼び出し側にタイトルバーの色の再描画を依頼
            If Cls_ParentForm IsNot Nothing Then
                ' Late-bound call on the caller's form; any failure here is ignored so moving the
                ' dialog never raises an error.
                Cls_ParentForm.Refresh()
            End If
        Catch ex As Exception
            'Ignore
        End Try
    End Sub

    ''' <summary>
    ''' フォーム終了
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Account_Server_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            '参照保持解除
            If Cls_ParentForm IsNot Nothing Then
                ' Dropping the parent reference and disposing the file object means the closed
                ' dialog holds on to neither.
                Cls_ParentForm = Nothing
            End If

            If Cls_InfoF IsNot Nothing Then
                Cls_InfoF.Dispose()
                Cls_InfoF = Nothing
            End If

            Dim intCnt1 As Integer
            '総合情報TextBoxの後処理
            For intCnt1 = 0 To CstIntPrv_Text_MaxIndex
                ' Assumes Load filled every slot; if Load failed before that, the first empty slot
                ' throws and the Catch ends the cleanup there.
                ClsPrv_TextBox(intCnt1).Dispose()
                ClsPrv_TextBox(intCnt1) = Nothing
            Next

            '総合情報コントロールの後処理
            For intCnt1 = 0 To CstIntPrv_Control_MaxIndex
                Cls_Control(intCnt1).Dispose()
                Cls_Control(intCnt1) = Nothing
            Next

        Catch ex As Exception
            'Ignore
        End Try
    End Sub

#End Region

#Region " 独自 "

    ''' <summary>
    ''' ｱｶｳﾝﾄ設定をｾｯﾄする
    ''' </summary>
    ''' <returns>True:保存成功</returns>
    ''' <remarks></remarks>
    Private Function SetAccount() As Boolean
        ' The function's return value starts as False, so an exception anywhere before WriteInfo
        ' leaves it False and triggers the message at the end.
        Try

            '送信スタイル
            Select Case Cmb_SendStyle.SelectedItem.Value
                ' SelectedItem is late-bound; with no send style selected it is Nothing, the
                ' .Value access throws and the save is reported as failed.
                Case NSDSmtp.MAIL_SEND_STYLE.TcpClient
                    Cls_Account.SendStyle = NSDSmtp.MAIL_SEND_STYLE.TcpClient
                Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient
                    Cls_Account.SendStyle = NSDSmtp.MAIL_SEND_STYLE.SmtpClient
            End Select

            'タイムアウト(秒を返すときはミリ秒にかえる)
            Dim intWk As Integer = 0
            Try
                ' Trimmed text is parsed only if numeric. CInt rounds fractions ("12.5" gives 12)
                ' and throws past Integer range, and the inner Catch then leaves 0.
                If IsNumeric(Txt_TimeOut.Text.Trim) = True Then
                    intWk = CInt(Txt_TimeOut.Text.Trim)
                End If
            Catch ex As Exception
                'Ignore
            End Try

            ' Clamped to 10..600 seconds before converting to milliseconds: empty input or 5
            ' becomes 10 (10000 ms), 1000 becomes 600 (600000 ms), 30 stays 30 (30000 ms).
            If intWk < 10 Then
                intWk = 10
            ElseIf intWk > 600 Then
                intWk = 600
            End If
            intWk = intWk * 1000
            Cls_Account.TimeOut = Convert.ToString(intWk)
            ' The same millisecond string also becomes the TcpClient receive and send timeouts.
            Cls_Account.TcpClientReceiveTimeout = Cls_Account.TimeOut
            Cls_Account.TcpClientSendTimeout = Cls_Account.TimeOut

            'サーバーは暗号化された接続が必要
            Select Case Cmb_SendStyle.SelectedItem.Value
                ' For TcpClient, STARTTLS is taken from the field kept by the STARTTLS handler
                ' rather than from the checkbox itself.
                Case NSDSmtp.MAIL_SEND_STYLE.TcpClient
                    'SSL
                    Cls_Account.TcpClientSSL = Chk_SSL.Checked
                    'STARTTLS
                    Cls_Account.TcpClientSTARTTLS = BlnPrv_TcpClientSTARTTLS

                Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient
                    'SSL
                    Cls_Account.SmtpClientSSL = Chk_SSL.Checked
                    ' SmtpClient always saves STARTTLS as False, matching the hidden, cleared
                    ' checkbox.
                    Cls_Account.SmtpClientSTARTTLS = False
            End Select

            '認証タイプ
            Select Case Cmb_SendStyle.SelectedItem.Value
                Case NSDSmtp.MAIL_SEND_STYLE.TcpClient
                    ' With no authentication item selected, itemWk is Nothing and the next line
                    ' throws; the outer Catch turns that into a failed save.
                    Dim itemWk As CmbItem = CType(Cmb_AttestationType.SelectedItem, CmbItem)
                    Cls_Account.TcpClientAttestationType = itemWk.Value
                ' Stores the list position as text, the counterpart of the index-based selection
                ' in Load.
                Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient
                    '0:アカウント認証,1:Windows認証,2:認証なし
                    Cls_Account.SmtpClientAttestationType = CStr(Cmb_AttestationType.SelectedIndex)
            End Select

            Cls_InfoF.Cryptography = True
            ' Writes the whole Cls_Account back to the path it was read from, so fields this form
            ' never shows are kept as they were read.
            SetAccount = Cls_InfoF.WriteInfo(StrCls_FileName, Cls_Account, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)

        Catch ex As Exception

        End Try
        If SetAccount = False Then
            ' Shown for both a False WriteInfo result and any exception in the steps above.
            Call NSDMsgBox("サーバー設定の保存に失敗しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        End If
    End Function

#Region " 送信スタイルコンボイベント "
    ''' <summary>
    ''' 送信スタイルが変わった場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cmb_SendStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_SendStyle.SelectedIndexChanged
        Try
            ' Runs on every send-style change, including Load's first selection, and rebuilds the
            ' authentication list so only that style's types are offered.
            Select Case Cmb_SendStyle.SelectedItem.Value

                Case NSDSmtp.MAIL_SEND_STYLE.TcpClient

                    '認証タイプ
                    With Cmb_AttestationType
                        '項目を構築
                        .DisplayMember = "Name"
                        ' Clearing drops the previous style's items and its selection.
                        .Items.Clear()
                        '0:自動選択,5:NTLM認証,6:CRAM-MD5認証,4:PLAIN認証,3:LOGIN認証
                        .Items.Add(New CmbItem("自動選択", NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.AutoChoice))
                        .Items.Add(New CmbItem("NTLM認証", NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.NTLM))
                        .Items.Add(New CmbItem("CRAM-MD5認証", NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.CRAM_MD5))
                        .Items.Add(New CmbItem("PLAIN認証", NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.PLAIN))
                        .Items.Add(New CmbItem("LOGIN認証", NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.LOGIN))
                        '選択する項目を選択
                        Dim intCnt As Integer
                        For intCnt = 0 To .Items.Count - 1
                            ' Items are Object, so .Value is late-bound; with no match the list is
                            ' left with no selection.
                            If .Items(intCnt).Value = Cls_Account.TcpClientAttestationType Then
                                .SelectedIndex = intCnt
                                Exit For
                            End If
                        Next
                    End With

                    'タイプによって有効、無効が切り替わるチェックボックス
                    'STARTTLS
                    Chk_STARTTLS.Visible = True
                    ' STARTTLS can be changed only while SSL is checked, and the box gets the
                    ' remembered TcpClient choice back.
                    Chk_STARTTLS.Enabled = Chk_SSL.Checked
                    Chk_STARTTLS.Checked = BlnPrv_TcpClientSTARTTLS

                Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient

                    '認証タイプ
                    With Cmb_AttestationType
                        '項目を構築
                        .DisplayMember = "Name"
                        .Items.Clear()
                        '0:アカウント認証,1:Windows認証,2:認証なし
                        .Items.Add(New CmbItem("アカウント認証", NSDSmtp.MAIL_SEND_SMTPCLIENT_ATTESTATION.Account))
                        .Items.Add(New CmbItem("Windows認証", NSDSmtp.MAIL_SEND_SMTPCLIENT_ATTESTATION.Windows))
                        .Items.Add(New CmbItem("認証なし", NSDSmtp.MAIL_SEND_SMTPCLIENT_ATTESTATION.None))
                        '選択する項目を選択
                        Dim intCnt As Integer
                        For intCnt = 0 To .Items.Count - 1
                            ' Matched by Value here but by position in Load; the two agree only
                            ' while the item order matches the stored numbers.
                            If .Items(intCnt).Value = Cls_Account.SmtpClientAttestationType Then
                                .SelectedIndex = intCnt
                                Exit For
                            End If
                        Next
                    End With

                    'タイプによって有効、無効が切り替わるチェックボックス
                    'STARTTLS
                    Chk_STARTTLS.Visible = False
                    Chk_STARTTLS.Enabled = False
                    Chk_STARTTLS.Checked = False

            End Select

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " SSLチェック "
    ''' <summary>
    ''' SSLチェックボタンが押された場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Chk_SSL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SSL.CheckedChanged
        Try
            ' Errors from the enabling rule are ignored so toggling SSL never raises an error.
            Chk_SSL_CheckedChanged_Sub()
        Catch ex As Exception
            'Ignore
        End Try
    End Sub

    ''' <summary>
    ''' Chk_SSL_CheckedChanged呼び出しサブ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Chk_SSL_CheckedChanged_Sub()
        Try
            Select Case Cmb_SendStyle.SelectedItem.Value
                Case NSDSmtp.MAIL_SEND_STYLE.TcpClient
                    ' Unchecking SSL disables STARTTLS but leaves its check mark and the
                    ' remembered flag as they are.
                    Chk_STARTTLS.Enabled = Chk_SSL.Checked

                Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient
                    ' SmtpClient keeps STARTTLS disabled whatever SSL is set to.
                    Chk_STARTTLS.Enabled = False

            End Select

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region " STARTTLSチェック "
    ''' <summary>
    ''' STARTTLSチェックボタンが押された場合の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Chk_STARTTLS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_STARTTLS.CheckedChanged
        Try
            Select Case Cmb_SendStyle.SelectedItem.Value
                Case NSDSmtp.MAIL_SEND_STYLE.TcpClient
                    ' Only TcpClient updates the remembered flag, so the SmtpClient branch's
                    ' clearing of the box does not overwrite it.
                    BlnPrv_TcpClientSTARTTLS = Chk_STARTTLS.Checked

                Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient
                    'ここには来ないはず

            End Select

        Catch ex As Exception

        End Try
    End Sub
#End Region

#End Region

#End Region

End Class
