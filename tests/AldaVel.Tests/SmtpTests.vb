Imports System.Threading.Tasks

''' <summary>
''' Sends through NSD_PG_SendMail / NSDSmtp to an aiosmtpd server started on 127.0.0.1 and reads
''' back what the server stored (parsed by Python's email package).
''' </summary>
Public Class SmtpTests

    ''' <summary>
    ''' Builds the account as stored text. The single tls flag sets both SmtpClientSSL and
    ''' TcpClientSTARTTLS, so whichever send style is chosen picks up its own TLS setting.
    ''' </summary>
    Private Shared Function Account(port As Integer, style As NSDSmtp.MAIL_SEND_STYLE, tls As Boolean) As NSDSystemTable.NSDSTbl_Account
        ' The fields as Account_Server stores them: numbers and flags as text.
        Return New NSDSystemTable.NSDSTbl_Account With {.UserName = "送信者 太郎", .EMailAddress = "from@example.jp",
            .MailServer = "127.0.0.1", .PortNo = CStr(port), .TimeOut = "10000", .AccountName = "", .PassWord = "",
            .SendStyle = CStr(CInt(style)), .SmtpClientAttestationType = "0", .SmtpClientSSL = CStr(tls),
            .TcpClientAttestationType = "0", .TcpClientSSL = "False", .TcpClientSTARTTLS = CStr(tls),
            .TcpClientReceiveTimeout = "10000", .TcpClientSendTimeout = "10000", .TcpClientReceiveBufferSize = "8192", .TcpClientSendBufferSize = "8192"}
    End Function

    ''' <summary>
    ''' Japanese text long enough to force a folded, encoded header; the reader decodes it, so the
    ''' check passes only if it unfolds to exactly this text.
    ''' </summary>
    Private Const Subject As String = "【テスト】日本語の件名です。折り返しが要るくらい長い件名にしてエンコードを確かめます"

    ' STARTTLS is the TcpClient style's setting. (Mono's SmtpClient offers only SSL3/TLS 1.0 on
    ' EnableSsl, which the server's OpenSSL refuses, so SmtpClient with SSL is not run here.)
    <Theory>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.TcpClient, False)>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.SmtpClient, False)>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.TcpClient, True)>
    Public Sub SendMail_ReachesServerWithJapaneseText(style As NSDSmtp.MAIL_SEND_STYLE, starttls As Boolean)
        ' SmtpPeer starts a local aiosmtpd server, with STARTTLS only when starttls is True.
        Using Peer As New SmtpPeer(starttls)
            Dim acc = Account(Peer.Port, style, starttls)
            ' Run off the test thread: a failure would show NSDMsgBox, which must not hang the run.
            Dim send = Task.Run(Function()
                                    Using m As New NSD_PG_SendMail
                                        m.AccountInfo = acc
                                        ' A failed address setup returns False from the task, so
                                        ' the test fails at the Result assertion instead of
                                        ' throwing inside the task.
                                        If Not m.SetFromAddress(acc.EMailAddress, acc.UserName) OrElse Not m.SetSenderAddress(acc.EMailAddress, acc.UserName) Then Return False
                                        ' The second body line starts with a dot, so SMTP
                                        ' dot-stuffing must be added on sending and removed by the
                                        ' server. Recipients are separated by a semicolon, Cc is
                                        ' Nothing, and Bcc has a display name.
                                        Return m.SendMail(Subject, "一行目の本文です。" & vbCrLf & ".二行目はドットで始まります。",
                                                          "宛先 一郎 <to1@example.jp>; to2@example.jp", Nothing, "ひみつ <bcc@example.jp>",
                                                          NSD_PG_SendMail.EmailSendDataStyle.Regular_Data)
                                    End Using
                                End Function)
            ' A message box would block the task; the 30 second wait then returns False and the
            ' test fails instead of hanging.
            Assert.True(send.Wait(30000), "send did not finish (error message box?)")
            Assert.True(send.Result)

            ' Exactly one stored message for all three recipients.
            Dim mail = Assert.Single(Peer.Mails())
            Assert.Contains("Subject: " & Subject & vbLf, mail)
            Assert.Contains("From: 送信者 太郎 <from@example.jp>" & vbLf, mail)
            ' The semicolon-separated To list must arrive as a standard comma-separated header.
            Assert.Contains("To: 宛先 一郎 <to1@example.jp>, to2@example.jp" & vbLf, mail)
            ' The reader prints str(None) for a missing header, so "None" proves that no Bcc
            ' header was sent.
            Assert.Contains("Bcc: None" & vbLf, mail)
            Assert.Contains("X-Mailer: NSD SMTP Mail Program Ver2.0.0" & vbLf, mail)
            ' The Bcc address appears only among the envelope recipients that the server accepted.
            Assert.Contains("X-RcptTo: to1@example.jp, to2@example.jp, bcc@example.jp" & vbLf, mail)
            ' The reader joins body lines with "|"; a single leading dot proves the stuffing round
            ' trip.
            Assert.Contains("BODY:一行目の本文です。|.二行目はドットで始まります。", mail)
        End Using
    End Sub

    <Theory>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.TcpClient)>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.SmtpClient)>
    Public Sub SendMail_RefusedRecipientOrClosedPort_FalseWithMessage(style As NSDSmtp.MAIL_SEND_STYLE)
        ' NSDSmtp directly: NSD_PG_SendMail would show the message in a box.
        Using Peer As New SmtpPeer
            ' The peer's port refuses nobody@ with 550; FreePort() returns a port whose listener
            ' was already stopped, so the connection itself fails.
            For Each p In {Peer.Port, FreePort()}
                Using s As New NSDSmtp
                    s.SetServerInfo(New NSDSmtp.MAIL_SMTP_Server_INFO With {.Host = "127.0.0.1", .Port = p, .TimeOut = 10000})
                    s.SetSendInfo(New NSDSmtp.MAIL_SEND_INFO With {.Subject = "件名", .Body = "本文", .SendStyle = style})
                    s.SetFromAddress("from@example.jp", "")
                    s.SetAddress("nobody@example.jp", NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpTo, "")
                    Assert.False(s.SendMail(True))
                    Assert.NotEqual(NSDSmtp.MAIL_SEND_ERR.NoErr, s.GetSendErrNo)
                    If p = Peer.Port Then Assert.Contains("550", s.GetSendErrMsg) Else Assert.False(String.IsNullOrEmpty(s.GetSendErrMsg))
                End Using
            Next
            ' Neither failure may leave a stored message.
            Assert.Empty(Peer.Mails())
        End Using
    End Sub

    ''' <summary>
    ''' With PLAIN, LOGIN, CRAM-MD5 and NTLM all offered, AutoChoice is expected to pick CRAM-MD5;
    ''' the wrong-password cases must report the attempted mechanism and fail.
    ''' </summary>
    <Theory>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.AutoChoice, "s3cret", "CRAM-MD5")>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.PLAIN, "s3cret", "PLAIN")>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.LOGIN, "s3cret", "LOGIN")>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.CRAM_MD5, "wrong", "CRAM-MD5")>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.NTLM, "s3cret", "NTLM")>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.NTLM, "wrong", "NTLM")>
    Public Sub SendMail_TcpClientAuth_AsChosen(type As NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION, password As String, mech As String)
        ' aiosmtpd offers AUTH only after STARTTLS.
        Using Peer As New SmtpPeer(True), s As New NSDSmtp
            ' STARTTLS is required here because the server offers AUTH only after it.
            s.SetServerInfo(New NSDSmtp.MAIL_SMTP_Server_INFO With {.Host = "127.0.0.1", .Port = Peer.Port, .TimeOut = 10000, .STARTTLS = True, .AttestationType = type})
            s.SetSendInfo(New NSDSmtp.MAIL_SEND_INFO With {.Subject = "件名", .Body = "本文", .SendStyle = NSDSmtp.MAIL_SEND_STYLE.TcpClient})
            s.SetAccountInfo("user", password)
            s.SetFromAddress("from@example.jp", "")
            s.SetAddress("to@example.jp", NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpTo, "")
            Dim ok = password = "s3cret"
            Assert.Equal(ok, s.SendMail(True))
            ' The mechanism is recorded even when authentication fails.
            Assert.Equal(mech, s.GetTcpResultInfo.Attestation)
            ' A rejected login must be classed as AttestationErr and carry the server's 535 reply.
            If Not ok Then Assert.True(NSDSmtp.MAIL_SEND_ERR.AttestationErr = s.GetSendErrNo, s.GetSendErrMsg) : Assert.Contains("535", s.GetSendErrMsg)
            ' A rejected login must store no mail.
            Assert.Equal(If(ok, 1, 0), Peer.Mails().Count)
        End Using
    End Sub
End Class
