Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading.Tasks

''' <summary>
''' Sends through NSD_PG_SendMail / NSDSmtp to an aiosmtpd server started on 127.0.0.1 and reads
''' back what the server stored (parsed by Python's email package).
''' </summary>
Public Class SmtpTests
    Implements IDisposable

    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "smtptest_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Servers As New List(Of Process)

    Public Sub New()
        Directory.CreateDirectory(Dir)
        ' Mailbox handler that refuses RCPT for nobody@... and takes user/s3cret by PLAIN, LOGIN, CRAM-MD5
        File.WriteAllText(Path.Combine(Dir, "smtptest_box.py"),
            "import base64, hmac" & vbLf &
            "from aiosmtpd.handlers import Mailbox" & vbLf &
            "from aiosmtpd.smtp import AuthResult" & vbLf &
            "U, P, CH = b'user', b's3cret', b'<1896.697170952@127.0.0.1>'" & vbLf &
            "class Box(Mailbox):" & vbLf &
            "    async def auth_PLAIN(self, server, args):" & vbLf &
            "        _, u, p = base64.b64decode(args[1]).split(b'\0')" & vbLf &
            "        return AuthResult(success=(u, p) == (U, P), handled=False)" & vbLf &
            "    async def auth_LOGIN(self, server, args):" & vbLf &
            "        u = await server.challenge_auth('Username:')" & vbLf &
            "        return AuthResult(success=(u, await server.challenge_auth('Password:')) == (U, P), handled=False)" & vbLf &
            "    async def auth_CRAM__MD5(self, server, args):" & vbLf &
            "        r = await server.challenge_auth(CH)" & vbLf &
            "        return AuthResult(success=r == U + b' ' + hmac.new(P, CH, 'md5').hexdigest().encode(), handled=False)" & vbLf &
            "    async def handle_RCPT(self, server, session, envelope, address, rcpt_options):" & vbLf &
            "        if address.startswith('nobody@'):" & vbLf &
            "            return '550 5.1.1 No such user'" & vbLf &
            "        envelope.rcpt_tos.append(address)" & vbLf &
            "        return '250 OK'" & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In Servers
            Try : p.Kill() : p.WaitForExit(5000) : Catch : End Try
        Next
        Try : Directory.Delete(Dir, True) : Catch : End Try
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Function Run(file As String, args As String) As Process
        Dim psi As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True,
            .RedirectStandardError = True, .StandardOutputEncoding = Encoding.UTF8, .WorkingDirectory = Dir}
        psi.EnvironmentVariables("PYTHONPATH") = Dir
        psi.EnvironmentVariables("PYTHONIOENCODING") = "utf-8"
        Return Process.Start(psi)
    End Function

    ''' <summary>Starts aiosmtpd (STARTTLS with a self-signed certificate if asked) and returns its port.</summary>
    Private Function StartServer(tls As Boolean) As Integer
        Dim port = FreePort()
        Dim opt = ""
        If tls Then
            Dim p = Run("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout key.pem -out cert.pem -days 1 -subj /CN=127.0.0.1 -addext subjectAltName=IP:127.0.0.1")
            p.WaitForExit(30000)
            opt = " --tlscert cert.pem --tlskey key.pem"
        End If
        Servers.Add(Run("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" & port & opt & " -c smtptest_box.Box " & Path.Combine(Dir, "mail")))
        For i = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", port)
                    Return port
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("aiosmtpd did not start")
    End Function

    ''' <summary>The stored mails decoded by Python: header lines, then "BODY:" and the text.</summary>
    Private Function StoredMails() As List(Of String)
        Dim script = "import sys,mailbox,email,email.policy" & vbLf &
            "for k in mailbox.Maildir(sys.argv[1], factory=None).keys():" & vbLf &
            "  m = email.message_from_bytes(mailbox.Maildir(sys.argv[1], factory=None).get_bytes(k), policy=email.policy.default)" & vbLf &
            "  print('\n'.join(h + ': ' + str(m[h]) for h in ('Subject','From','Sender','To','Cc','Bcc','X-Mailer','X-RcptTo')))" & vbLf &
            "  print('BODY:' + m.get_body().get_content().replace('\r\n','\n').replace('\n','|') + '\x00')"
        File.WriteAllText(Path.Combine(Dir, "read.py"), script)
        Dim p = Run("/usr/bin/python3", "read.py " & Path.Combine(Dir, "mail"))
        Dim out = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return out.Split({ChrW(0)}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToList()
    End Function

    Private Shared Function Account(port As Integer, style As NSDSmtp.MAIL_SEND_STYLE, tls As Boolean) As NSDSystemTable.NSDSTbl_Account
        ' The fields as Account_Server stores them: numbers and flags as text.
        Return New NSDSystemTable.NSDSTbl_Account With {.UserName = "送信者 太郎", .EMailAddress = "from@example.jp",
            .MailServer = "127.0.0.1", .PortNo = CStr(port), .TimeOut = "10000", .AccountName = "", .PassWord = "",
            .SendStyle = CStr(CInt(style)), .SmtpClientAttestationType = "0", .SmtpClientSSL = CStr(tls),
            .TcpClientAttestationType = "0", .TcpClientSSL = "False", .TcpClientSTARTTLS = CStr(tls),
            .TcpClientReceiveTimeout = "10000", .TcpClientSendTimeout = "10000", .TcpClientReceiveBufferSize = "8192", .TcpClientSendBufferSize = "8192"}
    End Function

    Private Const Subject As String = "【テスト】日本語の件名です。折り返しが要るくらい長い件名にしてエンコードを確かめます"

    ' STARTTLS is the TcpClient style's setting. (Mono's SmtpClient offers only SSL3/TLS 1.0 on
    ' EnableSsl, which the server's OpenSSL refuses, so SmtpClient with SSL is not run here.)
    <Theory>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.TcpClient, False)>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.SmtpClient, False)>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.TcpClient, True)>
    Public Sub SendMail_ReachesServerWithJapaneseText(style As NSDSmtp.MAIL_SEND_STYLE, starttls As Boolean)
        Dim port = StartServer(starttls)
        Dim acc = Account(port, style, starttls)
        ' Run off the test thread: a failure would show NSDMsgBox, which must not hang the run.
        Dim send = Task.Run(Function()
                                Using m As New NSD_PG_SendMail
                                    m.AccountInfo = acc
                                    m.SetSenderAddress(acc.EMailAddress, acc.UserName)
                                    Return m.SendMail(Subject, "一行目の本文です。" & vbCrLf & ".二行目はドットで始まります。",
                                                      "宛先 一郎 <to1@example.jp>; to2@example.jp", Nothing, "ひみつ <bcc@example.jp>",
                                                      NSD_PG_SendMail.EmailSendDataStyle.Regular_Data)
                                End Using
                            End Function)
        Assert.True(send.Wait(30000), "send did not finish (error message box?)")
        Assert.True(send.Result)

        Dim mail = Assert.Single(StoredMails())
        Assert.Contains("Subject: " & Subject & vbLf, mail)
        Assert.Contains("From: 送信者 太郎 <from@example.jp>" & vbLf, mail)
        Assert.Contains("To: 宛先 一郎 <to1@example.jp>, to2@example.jp" & vbLf, mail)
        Assert.Contains("Bcc: None" & vbLf, mail)
        Assert.Contains("X-Mailer: NSD SMTP Mail Program Ver2.0.0" & vbLf, mail)
        Assert.Contains("X-RcptTo: to1@example.jp, to2@example.jp, bcc@example.jp" & vbLf, mail)
        Assert.Contains("BODY:一行目の本文です。|.二行目はドットで始まります。", mail)
    End Sub

    <Theory>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.TcpClient)>
    <InlineData(NSDSmtp.MAIL_SEND_STYLE.SmtpClient)>
    Public Sub SendMail_RefusedRecipientOrClosedPort_FalseWithMessage(style As NSDSmtp.MAIL_SEND_STYLE)
        ' NSDSmtp directly: NSD_PG_SendMail would show the message in a box.
        Dim port = StartServer(False)
        For Each p In {port, FreePort()}
            Using s As New NSDSmtp
                s.SetServerInfo(New NSDSmtp.MAIL_SMTP_Server_INFO With {.Host = "127.0.0.1", .Port = p, .TimeOut = 10000})
                s.SetSendInfo(New NSDSmtp.MAIL_SEND_INFO With {.Subject = "件名", .Body = "本文", .SendStyle = style})
                s.SetFromAddress("from@example.jp", "")
                s.SetAddress("nobody@example.jp", NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpTo, "")
                Assert.False(s.SendMail(True))
                Assert.NotEqual(NSDSmtp.MAIL_SEND_ERR.NoErr, s.GetSendErrNo)
                If p = port Then Assert.Contains("550", s.GetSendErrMsg) Else Assert.False(String.IsNullOrEmpty(s.GetSendErrMsg))
            End Using
        Next
        Assert.Empty(StoredMails())
    End Sub

    <Theory>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.AutoChoice, "s3cret", "CRAM-MD5")>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.PLAIN, "s3cret", "PLAIN")>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.LOGIN, "s3cret", "LOGIN")>
    <InlineData(NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION.CRAM_MD5, "wrong", "CRAM-MD5")>
    Public Sub SendMail_TcpClientAuth_AsChosen(type As NSDSmtp.MAIL_SEND_TCPCLIENT_ATTESTATION, password As String, mech As String)
        ' aiosmtpd offers AUTH only after STARTTLS.
        Dim port = StartServer(True)
        Using s As New NSDSmtp
            s.SetServerInfo(New NSDSmtp.MAIL_SMTP_Server_INFO With {.Host = "127.0.0.1", .Port = port, .TimeOut = 10000, .STARTTLS = True, .AttestationType = type})
            s.SetSendInfo(New NSDSmtp.MAIL_SEND_INFO With {.Subject = "件名", .Body = "本文", .SendStyle = NSDSmtp.MAIL_SEND_STYLE.TcpClient})
            s.SetAccountInfo("user", password)
            s.SetFromAddress("from@example.jp", "")
            s.SetAddress("to@example.jp", NSDSmtp.MAIL_SMTP_RECIPIENTTYPE.SmtpTo, "")
            Dim ok = password = "s3cret"
            Assert.Equal(ok, s.SendMail(True))
            Assert.Equal(mech, s.GetTcpResultInfo.Attestation)
            If Not ok Then Assert.True(NSDSmtp.MAIL_SEND_ERR.AttestationErr = s.GetSendErrNo, s.GetSendErrMsg) : Assert.Contains("535", s.GetSendErrMsg)
        End Using
        Assert.Equal(If(password = "s3cret", 1, 0), StoredMails().Count)
    End Sub
End Class
