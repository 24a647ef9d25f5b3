' Wraps an NSDSmtp instance to send mail either to given To, Cc and Bcc addresses or, as a test,
' to the sending account's own address. The constructor creates the SMTP object with a mailer name
' and a default port and timeout; SendMail later replaces those server settings from the account
' record. AccountInfo must be set before SendMail, because the account supplies the host,
' credentials, send style and sender addresses. SendMail returns False on any failed setup step or
' exception, and it shows a message box when the test address fails or the send reports an error.
Imports NSDCtrl

Public Class NSD_PG_SendMail
    Implements System.IDisposable

    Private Cls_Smtp As NSDSmtp = Nothing
    Private Cls_Account As NSDSystemTable.NSDSTbl_Account = Nothing

    Friend Enum EmailSendDataStyle
        Regular_Data = 0
        Test_Data = 1
    End Enum

    Public Sub New()
        'NSDSmtpの初期化
        Try
            ' The default server info, port 587 with a 60000 ms timeout, is set once here.
            ' SendMail sets a fresh server info for every send.
            If Cls_Smtp Is Nothing Then
                Cls_Smtp = New NSDSmtp

                '開発者はメーラー名を自由に変えてよい。
                Cls_Smtp.SetMailerName("NSD SMTP Mail Program Ver2.0.0")

                'はじめのサーバー情報は変更しないので、最初に設定しておく
                Dim ClsLoc_ServerInfo As NSDSmtp.MAIL_SMTP_Server_INFO = New NSDSmtp.MAIL_SMTP_Server_INFO
                '暗号化ポート
                ClsLoc_ServerInfo.Port = 587
                'タイムアウト=60秒
                ClsLoc_ServerInfo.TimeOut = 60000
                Cls_Smtp.SetServerInfo(ClsLoc_ServerInfo)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
        Try
            ' The SMTP object is disposed and released. The account record is only dereferenced,
            ' since it belongs to the caller.
            If Cls_Smtp IsNot Nothing Then
                Cls_Smtp.Dispose()
                Cls_Smtp = Nothing
            End If
            Cls_Account = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Friend Property AccountInfo As NSDSystemTable.NSDSTbl_Account
        Get
            Return Cls_Account
        End Get
        Set(ByVal value As NSDSystemTable.NSDSTbl_Account)
            Cls_Account = value
        End Set
    End Property

    ''' <summary>
    ''' SendMail sets both the from and sender addresses from the account itself just before
    ''' sending.
    ''' </summary>
    Friend Function SetFromAddress(ByVal StrVal_MailAddress As String, ByVal StrVal_DispName As String) As Boolean
        SetFromAddress = False
        Try
            ' Returns False without touching the SMTP object when the constructor failed to create
            ' it.
            If Cls_Smtp Is Nothing Then Exit Try
            SetFromAddress = Cls_Smtp.SetFromAddress(StrVal_MailAddress, StrVal_DispName)
        Catch ex As Exception
        End Try
    End Function
    Friend Function SetSenderAddress(ByVal StrVal_MailAddress As String, ByVal StrVal_DispName As String) As Boolean
        SetSenderAddress = False

        Try
            If Cls_Smtp Is Nothing Then Exit Try
            SetSenderAddress = Cls_Smtp.SetSenderAddress(StrVal_MailAddress, StrVal_DispName)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Regular_Data uses the given subject, body and addresses. Test_Data ignores them and builds a
    ''' fixed message to the account address. If Cls_Account is Nothing, the first account access
    ''' throws, and the catch turns that into False.
    ''' </summary>
    Friend Function SendMail(ByVal StrVal_Subject As String, ByVal StrVal_Text As String, ByVal StrVal_ToAddress As String, ByVal StrVal_CcAddress As String, ByVal StrVal_BccAddress As String, ByVal IntVal_SendStyle As EmailSendDataStyle) As Boolean
        'メール送信
        SendMail = False
        Try
            'メール送信準備
            'TOアドレス処理
            Select Case IntVal_SendStyle
                Case EmailSendDataStyle.Regular_Data
                    Dim StrLoc_AddressArray As String() = Nothing
                    Dim StrLoc_NameArray As String() = Nothing

                    'ＴＯ／ＣＣ／ＢＣＣアドレス
                    For EnumLoc_SmtpRecipientType As NSDSmtp.MAIL_SMTP_RECIPIENTTYPE = NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpTo To NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpBcc
                        Dim StrLoc_SetAddress As String = Nothing
                        Select Case EnumLoc_SmtpRecipientType
                            Case NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpTo : StrLoc_SetAddress = StrVal_ToAddress
                            Case NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpCc : StrLoc_SetAddress = StrVal_CcAddress
                            Case NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpBcc : StrLoc_SetAddress = StrVal_BccAddress
                        End Select
                        If StrLoc_SetAddress IsNot Nothing Then
                            ' The same two array variables are reused for every recipient type.
                            ' GetDivisionAddress receives the raw string together with them, and
                            ' SetAddress then reads them for this type.
                            Cls_Smtp.GetDivisionAddress(StrLoc_SetAddress, StrLoc_AddressArray, StrLoc_NameArray)
                            'アドレスの設定
                            Cls_Smtp.SetAddress(StrLoc_AddressArray, StrLoc_NameArray, EnumLoc_SmtpRecipientType)
                        End If
                    Next EnumLoc_SmtpRecipientType
                Case EmailSendDataStyle.Test_Data
                    ' A failure here shows the account-setting message and leaves the function
                    ' with False.
                    If Cls_Smtp.SetAddress(Cls_Account.EMailAddress, NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpTo, Cls_Account.UserName) = False Then
                        NSDMsgBox("電子メールアカウントが設定できません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                        Exit Try
                    End If
            End Select
            'メール情報クラス作成
            Dim ClsLoc_MailInfo As NSDSmtp.MAIL_SEND_INFO = New NSDSmtp.MAIL_SEND_INFO
            '実行形態設定
            With ClsLoc_MailInfo
                Select Case IntVal_SendStyle
                    Case EmailSendDataStyle.Regular_Data
                        'メール題名
                        .Subject = StrVal_Subject
                        'メール本文
                        .Body = StrVal_Text
                    Case EmailSendDataStyle.Test_Data
                        'メール題名
                        Dim StrLoc_Subject As String = "「" & My.Application.Info.ProductName & "」のテスト送信メッセージです。"
                        .Subject = StrLoc_Subject
                        'メール本文
                        Dim StrLoc_Text As String = Nothing
                        StrLoc_Text = "この電子メールメッセージは、「" & My.Application.Info.ProductName & "」の電子メールアカウント設定から送信テストで送信したものです。" & vbCrLf
                        StrLoc_Text = StrLoc_Text & "テスト送信日時：" & Format(Now, "yyyy/MM/dd HH:mm:ss")
                        .Body = StrLoc_Text & vbCrLf
                End Select

                ' The account's send style decides which server fields are filled in below.
                .SendStyle = Cls_Account.SendStyle
            End With
            If Cls_Smtp.SetSendInfo(ClsLoc_MailInfo) = False Then Return False


            'サーバー情報設定
            Dim ClsLoc_ServerInfo As NSDSmtp.MAIL_SMTP_Server_INFO = New NSDSmtp.MAIL_SMTP_Server_INFO
            '共通項目
            With ClsLoc_ServerInfo
                'メールサーバー
                .Host = Cls_Account.MailServer
                'ポート番号
                .Port = Cls_Account.PortNo
                'タイムアウト
                .TimeOut = Cls_Account.TimeOut

                ' SmtpClient forces STARTTLS off and uses only the SSL flag. TcpClient also takes
                ' STARTTLS, plus the receive and send timeouts and buffer sizes, from the account.
                ' Any other style sets only the host, port and timeout.
                Select Case ClsLoc_MailInfo.SendStyle
                    Case NSDSmtp.MAIL_SEND_STYLE.SmtpClient
                        .AttestationType = Cls_Account.SmtpClientAttestationType
                        .SSL = Cls_Account.SmtpClientSSL : .STARTTLS = False
                    Case NSDSmtp.MAIL_SEND_STYLE.TcpClient
                        .AttestationType = Cls_Account.TcpClientAttestationType
                        .SSL = Cls_Account.TcpClientSSL : .STARTTLS = Cls_Account.TcpClientSTARTTLS
                        .ReceiveTimeout = Cls_Account.TcpClientReceiveTimeout : .ReceiveBufferSize = Cls_Account.TcpClientReceiveBufferSize
                        .SendTimeout = Cls_Account.TcpClientSendTimeout : .SendBufferSize = Cls_Account.TcpClientSendBufferSize
                End Select
            End With
            If Cls_Smtp.SetServerInfo(ClsLoc_ServerInfo) = False Then Return False

            ' Exit Try here and Return False in the neighbouring steps end the same way, because
            ' the result was initialised to False.
            If Cls_Smtp.SetAccountInfo(Cls_Account.AccountName, Cls_Account.PassWord) = False Then Exit Try

            'メール送信元アドレス設定
            If Cls_Smtp.SetFromAddress(Cls_Account.EMailAddress, Cls_Account.UserName) = False Then Return False
            If Cls_Smtp.SetSenderAddress(Cls_Account.EMailAddress, Cls_Account.UserName) = False Then Return False

            'メール送信
            SendMail = Cls_Smtp.SendMail(True)
            If Cls_Smtp.GetSendErrNo <> NSDSmtp.MAIL_SEND_ERR.NoErr Then
                NSDMsgBox(Cls_Smtp.GetSendErrMsg, MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Function
End Class
