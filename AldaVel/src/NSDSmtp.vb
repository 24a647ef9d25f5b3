Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text

Namespace Global
    '======================================================================================
    ' NSDSmtp : SMTP送信クラス
    '   SmtpClient(System.Net.Mail)で送るか、TcpClientで直接SMTPを話して送る。
    '   件名・本文・表示名は UTF-8 で送る。
    '======================================================================================
    Public Class NSDSmtp
        Implements IDisposable

        ''' <summary>
        ''' When this is Nothing or empty, neither send path writes an X-Mailer header.
        ''' </summary>
        Private StrPrv_MailerName As String = Nothing                       'X-Mailer
        ''' <summary>
        ''' The default instance has Port 25 and no Host, so SendMail reports ParameterErr until
        ''' SetServerInfo supplies a host.
        ''' </summary>
        Private ClsPrv_ServerInfo As New MAIL_SMTP_Server_INFO
        ''' <summary>
        ''' The default SendStyle is TcpClient (0), so the hand-written SMTP path runs unless
        ''' SmtpClient is chosen. Subject and Body may stay Nothing.
        ''' </summary>
        Private ClsPrv_SendInfo As New MAIL_SEND_INFO
        ''' <summary>
        ''' An empty or Nothing account skips AUTH on the TCP path, and sets no credentials on the
        ''' SmtpClient Account path.
        ''' </summary>
        Private StrPrv_Account As String = Nothing
        ''' <summary>
        ''' Dispose clears only the password, so the account string stays.
        ''' </summary>
        Private StrPrv_PassWord As String = Nothing
        ''' <summary>
        ''' SendMail refuses to send while this is Nothing. SetFromAddress sets it back to Nothing
        ''' when it is given an invalid address.
        ''' </summary>
        Private ClsPrv_From As MailAddress = Nothing
        ''' <summary>
        ''' This is optional. On the TCP path it replaces From as the envelope sender in MAIL FROM,
        ''' while From stays in the header.
        ''' </summary>
        Private ClsPrv_Sender As MailAddress = Nothing
        'To / Cc / Bcc（MAIL_SMTP_RECIPIENTTYPE の値で引く）
        Private ClsPrv_Address() As List(Of MailAddress) = {New List(Of MailAddress), New List(Of MailAddress), New List(Of MailAddress)}
        ''' <summary>
        ''' SetAttachment checks these paths only with File.Exists. The contents are read at send
        ''' time, so a file removed in between makes the send fail.
        ''' </summary>
        Private StrPrv_Files As New List(Of String)
        ''' <summary>
        ''' SendMail resets this at its start. SetErr overwrites it, so it holds the last failure of
        ''' the latest send.
        ''' </summary>
        Private IntPrv_ErrNo As MAIL_SEND_ERR = MAIL_SEND_ERR.NoErr
        Private StrPrv_ErrMsg As String = Nothing
        ''' <summary>
        ''' SendMail replaces this with a new instance on each call. Only the TCP path fills it, so
        ''' after an SmtpClient send both fields stay Nothing.
        ''' </summary>
        Private ClsPrv_TcpResultInfo As New NSDSmtp_TcpResultInfo
        'TcpClient送信中のストリーム（SSL/STARTTLS後は SslStream）
        Private ClsPrv_Stream As Stream = Nothing

        ''' <summary>
        ''' Dispose clears the recipients, the attachments and the password. The server, send, From,
        ''' Sender and account settings stay. The stream is only set while SendByTcpClient runs.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ClearAddressAndFiles()
            StrPrv_PassWord = Nothing
        End Sub

        ''' <summary>
        ''' This always returns True. Passing Nothing or empty turns the X-Mailer header off.
        ''' </summary>
        Public Function SetMailerName(ByVal StrVal_Name As String) As Boolean
            StrPrv_MailerName = StrVal_Name
            Return True
        End Function

        ''' <summary>
        ''' The caller's object itself is kept, not a copy, so changes the caller makes to it before
        ''' SendMail still apply.
        ''' </summary>
        Public Function SetServerInfo(ByVal ClsVal_Info As MAIL_SMTP_Server_INFO) As Boolean
            If ClsVal_Info Is Nothing Then Return False
            ClsPrv_ServerInfo = ClsVal_Info
            Return True
        End Function

        Public Function SetSendInfo(ByVal ClsVal_Info As MAIL_SEND_INFO) As Boolean
            If ClsVal_Info Is Nothing Then Return False
            ClsPrv_SendInfo = ClsVal_Info
            Return True
        End Function

        ''' <summary>
        ''' The values are stored as given. Nothing checks them until the server asks for
        ''' authentication.
        ''' </summary>
        Public Function SetAccountInfo(ByVal StrVal_Account As String, ByVal StrVal_Password As String) As Boolean
            StrPrv_Account = StrVal_Account
            StrPrv_PassWord = StrVal_Password
            Return True
        End Function

        ''' <summary>
        ''' "名前 &lt;a@b&gt;; c@d" をアドレスと表示名の配列に分ける（区切りは ; または ,）。
        ''' アドレスが一つもなければ両方 Nothing で False。
        ''' </summary>
        Public Function GetDivisionAddress(ByVal StrVal_Address As String, ByRef StrRef_Address() As String, ByRef StrRef_DispName() As String) As Boolean
            Dim StrLoc_Address As New List(Of String)
            Dim StrLoc_Name As New List(Of String)
            Dim StrLoc_Part As New StringBuilder
            Dim BlnLoc_Quote As Boolean = False
            Dim BlnLoc_Angle As Boolean = False
            ' The appended ';' flushes the last entry, so a string with no trailing separator
            ' still yields it. Nothing is treated as empty.
            For Each ChrLoc As Char In If(StrVal_Address, "") & ";"
                ' Angle brackets are tracked only outside quotes, so a '<' inside a quoted name
                ' does not hide the separators after it. The quote characters stay in the part and
                ' are trimmed later.
                If ChrLoc = """"c Then BlnLoc_Quote = Not BlnLoc_Quote
                If Not BlnLoc_Quote Then
                    If ChrLoc = "<"c Then BlnLoc_Angle = True
                    If ChrLoc = ">"c Then BlnLoc_Angle = False
                End If
                ' The input "Yamada, T" <a@b>; c@d splits at ';' only, because the comma sits
                ' inside quotes. The result is the addresses a@b and c@d with the names "Yamada,
                ' T" and "". An unclosed '<' keeps every later separator inside the bracket,
                ' including the appended one, so the rest of the string is dropped.
                If (ChrLoc = ";"c OrElse ChrLoc = ","c) AndAlso Not BlnLoc_Quote AndAlso Not BlnLoc_Angle Then
                    Dim StrLoc_One As String = StrLoc_Part.ToString.Trim
                    StrLoc_Part.Length = 0
                    ' LastIndexOf takes the final bracket pair, so any earlier '<' in the name
                    ' part stays part of the name.
                    Dim IntLoc_Lt As Integer = StrLoc_One.LastIndexOf("<"c)
                    Dim IntLoc_Gt As Integer = StrLoc_One.LastIndexOf(">"c)
                    ' An entry with no '<' before a '>' is used whole as the address with an empty
                    ' name. Empty pieces, such as those from ";;", are skipped.
                    If IntLoc_Lt >= 0 AndAlso IntLoc_Gt > IntLoc_Lt Then
                        StrLoc_Address.Add(StrLoc_One.Substring(IntLoc_Lt + 1, IntLoc_Gt - IntLoc_Lt - 1).Trim)
                        StrLoc_Name.Add(StrLoc_One.Substring(0, IntLoc_Lt).Trim.Trim(""""c).Trim)
                    ElseIf StrLoc_One <> "" Then
                        StrLoc_Address.Add(StrLoc_One)
                        StrLoc_Name.Add("")
                    End If
                Else
                    StrLoc_Part.Append(ChrLoc)
                End If
            Next
            ' The addresses are not validated here. MakeAddress rejects bad ones when they are
            ' set.
            If StrLoc_Address.Count = 0 Then
                StrRef_Address = Nothing : StrRef_DispName = Nothing
                Return False
            End If
            StrRef_Address = StrLoc_Address.ToArray
            StrRef_DispName = StrLoc_Name.ToArray
            Return True
        End Function

        ''' <summary>
        ''' When the address is empty or MailAddress rejects it, MakeAddress yields Nothing. The
        ''' stored From is then cleared and the result is False.
        ''' </summary>
        Public Function SetFromAddress(ByVal StrVal_Address As String, ByVal StrVal_DispName As String) As Boolean
            ClsPrv_From = MakeAddress(StrVal_Address, StrVal_DispName)
            Return ClsPrv_From IsNot Nothing
        End Function

        ''' <summary>
        ''' A failed call also removes any Sender set earlier, so the TCP envelope falls back to
        ''' From.
        ''' </summary>
        Public Function SetSenderAddress(ByVal StrVal_Address As String, ByVal StrVal_DispName As String) As Boolean
            ClsPrv_Sender = MakeAddress(StrVal_Address, StrVal_DispName)
            Return ClsPrv_Sender IsNot Nothing
        End Function

        ''' <summary>アドレス配列を追加する。正しくないアドレスがあれば False（正しいものは追加される）。</summary>
        Public Function SetAddress(ByVal StrVal_Address() As String, ByVal StrVal_DispName() As String, ByVal IntVal_Type As MAIL_SMTP_RECIPIENTTYPE) As Boolean
            ' StrVal_DispName may be Nothing or shorter than the address array. Missing names
            ' become Nothing, which MakeAddress treats as empty.
            If StrVal_Address Is Nothing OrElse StrVal_Address.Length = 0 Then Return False
            SetAddress = True
            For IntLoc As Integer = 0 To StrVal_Address.Length - 1
                Dim StrLoc_Name As String = Nothing
                If StrVal_DispName IsNot Nothing AndAlso IntLoc < StrVal_DispName.Length Then StrLoc_Name = StrVal_DispName(IntLoc)
                If SetAddress(StrVal_Address(IntLoc), IntVal_Type, StrLoc_Name) = False Then SetAddress = False
            Next
        End Function

        Public Function SetAddress(ByVal StrVal_Address As String, ByVal IntVal_Type As MAIL_SMTP_RECIPIENTTYPE, ByVal StrVal_DispName As String) As Boolean
            Dim ClsLoc_Address As MailAddress = MakeAddress(StrVal_Address, StrVal_DispName)
            ' A type outside To..Bcc returns False before indexing, which keeps the lookup within
            ' the three lists. Duplicates are not checked, so adding an address twice stores it
            ' twice.
            If ClsLoc_Address Is Nothing OrElse IntVal_Type < MAIL_SMTP_RECIPIENTTYPE.SmtpTo OrElse IntVal_Type > MAIL_SMTP_RECIPIENTTYPE.SmtpBcc Then Return False
            ClsPrv_Address(IntVal_Type).Add(ClsLoc_Address)
            Return True
        End Function

        ''' <summary>添付ファイルを追加する。Nothing や空の項目は飛ばし、無いファイルがあれば False。</summary>
        Public Function SetAttachment(ByVal StrVal_Files() As String) As Boolean
            ' The result starts as True, so a Nothing array, or one holding only empty entries,
            ' reports success and adds nothing.
            SetAttachment = True
            If StrVal_Files Is Nothing Then Exit Function
            For Each StrLoc_File As String In StrVal_Files
                If String.IsNullOrEmpty(StrLoc_File) Then Continue For
                ' File.Exists is also False for a directory. A file passed twice is stored, and
                ' attached, twice.
                If File.Exists(StrLoc_File) Then StrPrv_Files.Add(StrLoc_File) Else SetAttachment = False
            Next
        End Function

        ''' <summary>
        ''' 設定した内容でメールを送信する。失敗すると False で、理由は GetSendErrNo / GetSendErrMsg。
        ''' BlnVal_Flag が True なら送信後に宛先と添付をクリアする。
        ''' </summary>
        Public Function SendMail(ByVal BlnVal_Flag As Boolean) As Boolean
            ' Errors from an earlier call are reset first, and the TCP result is replaced, so
            ' GetSendErrNo and GetTcpResultInfo describe only this attempt.
            SendMail = False
            IntPrv_ErrNo = MAIL_SEND_ERR.NoErr : StrPrv_ErrMsg = Nothing
            ClsPrv_TcpResultInfo = New NSDSmtp_TcpResultInfo
            Try
                ' The checks run in the order host, From, recipients. The first missing one sets
                ' ParameterErr and nothing is sent. A Bcc address alone counts as a recipient.
                If String.IsNullOrEmpty(ClsPrv_ServerInfo.Host) Then
                    SetErr(MAIL_SEND_ERR.ParameterErr, "メールサーバーが設定されていません。")
                ElseIf ClsPrv_From Is Nothing Then
                    SetErr(MAIL_SEND_ERR.ParameterErr, "送信元のメールアドレスが設定されていません。")
                ElseIf ClsPrv_Address.Sum(Function(c) c.Count) = 0 Then
                    SetErr(MAIL_SEND_ERR.ParameterErr, "送信先のメールアドレスが設定されていません。")
                ElseIf ClsPrv_SendInfo.SendStyle = MAIL_SEND_STYLE.SmtpClient Then
                    SendMail = SendBySmtpClient()
                Else
                    SendMail = SendByTcpClient()
                End If
            Catch ex As Exception
                ' This catches what escapes both senders, such as a failure creating an Attachment
                ' before the inner Try in SendBySmtpClient.
                SetErr(MAIL_SEND_ERR.SendErr, "メールを送信できませんでした。" & vbCrLf & ex.Message)
            Finally
                ' This runs on success, on failure and on ParameterErr alike. With the flag set, a
                ' failed send must add the recipients and attachments again before retrying.
                If BlnVal_Flag Then ClearAddressAndFiles()
            End Try
        End Function

        ''' <summary>
        ''' The value is NoErr after a successful send. It persists until the next SendMail.
        ''' </summary>
        Public Function GetSendErrNo() As MAIL_SEND_ERR
            Return IntPrv_ErrNo
        End Function

        Public Function GetSendErrMsg() As String
            Return StrPrv_ErrMsg
        End Function

        ''' <summary>
        ''' SendMail replaces the object rather than changing it, so a reference taken earlier keeps
        ''' the older result.
        ''' </summary>
        Public Function GetTcpResultInfo() As NSDSmtp_TcpResultInfo
            Return ClsPrv_TcpResultInfo
        End Function

#Region " 内部処理 "

        ''' <summary>
        ''' The three lists are emptied in place, so ClsPrv_Address keeps the same list objects for
        ''' later SetAddress calls.
        ''' </summary>
        Private Sub ClearAddressAndFiles()
            For Each ClsLoc_List As List(Of MailAddress) In ClsPrv_Address
                ClsLoc_List.Clear()
            Next
            StrPrv_Files.Clear()
        End Sub

        ''' <summary>
        ''' Each call overwrites the previous error, so the last failing step determines what
        ''' GetSendErrNo reports.
        ''' </summary>
        Private Sub SetErr(ByVal IntVal_ErrNo As MAIL_SEND_ERR, ByVal StrVal_Msg As String)
            IntPrv_ErrNo = IntVal_ErrNo
            StrPrv_ErrMsg = StrVal_Msg
        End Sub

        ''' <summary>
        ''' Whitespace-only input is rejected before construction. Only FormatException is turned
        ''' into Nothing. The display name is trimmed, and UTF-8 is used to encode it.
        ''' </summary>
        Private Shared Function MakeAddress(ByVal StrVal_Address As String, ByVal StrVal_DispName As String) As MailAddress
            If String.IsNullOrEmpty(StrVal_Address) OrElse StrVal_Address.Trim = "" Then Return Nothing
            Try
                Return New MailAddress(StrVal_Address.Trim, If(StrVal_DispName, "").Trim, Encoding.UTF8)
            Catch ex As FormatException
                Return Nothing
            End Try
        End Function

        ''' <summary>自己署名の証明書も受け入れる（ホスト名の不一致は受け入れない）。</summary>
        Private Shared Function ValidateCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
            ' A value of RemoteCertificateChainErrors alone masks to 0 and passes. Any value
            ' carrying the name-mismatch bit, alone or with chain errors, gives False.
            Return (sslPolicyErrors And SslPolicyErrors.RemoteCertificateNameMismatch) = 0
        End Function

        Private Function SendBySmtpClient() As Boolean
            ' Disposing the message also disposes its attachments, which closes the files that New
            ' Attachment opened.
            Using ClsLoc_Msg As New MailMessage
                ClsLoc_Msg.From = ClsPrv_From
                If ClsPrv_Sender IsNot Nothing Then ClsLoc_Msg.Sender = ClsPrv_Sender
                For Each ClsLoc_Address As MailAddress In ClsPrv_Address(MAIL_SMTP_RECIPIENTTYPE.SmtpTo) : ClsLoc_Msg.To.Add(ClsLoc_Address) : Next
                For Each ClsLoc_Address As MailAddress In ClsPrv_Address(MAIL_SMTP_RECIPIENTTYPE.SmtpCc) : ClsLoc_Msg.CC.Add(ClsLoc_Address) : Next
                ' Bcc addresses go into the Bcc collection, which SmtpClient uses for the envelope
                ' and does not write as a header.
                For Each ClsLoc_Address As MailAddress In ClsPrv_Address(MAIL_SMTP_RECIPIENTTYPE.SmtpBcc) : ClsLoc_Msg.Bcc.Add(ClsLoc_Address) : Next
                ClsLoc_Msg.Subject = ClsPrv_SendInfo.Subject
                ClsLoc_Msg.SubjectEncoding = Encoding.UTF8
                ClsLoc_Msg.Body = ClsPrv_SendInfo.Body
                ClsLoc_Msg.BodyEncoding = Encoding.UTF8
                ClsLoc_Msg.HeadersEncoding = Encoding.UTF8
                If Not String.IsNullOrEmpty(StrPrv_MailerName) Then ClsLoc_Msg.Headers.Add("X-Mailer", StrPrv_MailerName)
                For Each StrLoc_File As String In StrPrv_Files
                    ClsLoc_Msg.Attachments.Add(New Attachment(StrLoc_File))
                Next

                ' The port comes from the server info, and is 25 unless the caller changed it.
                Using ClsLoc_Client As New SmtpClient(ClsPrv_ServerInfo.Host, ClsPrv_ServerInfo.Port)
                    'SmtpClient の SSL は接続後の STARTTLS で行われる
                    ClsLoc_Client.EnableSsl = ClsPrv_ServerInfo.SSL OrElse ClsPrv_ServerInfo.STARTTLS
                    ' Otherwise SmtpClient keeps its own timeout, unlike the TCP path, which falls
                    ' back to 60000 ms.
                    If ClsPrv_ServerInfo.TimeOut > 0 Then ClsLoc_Client.Timeout = ClsPrv_ServerInfo.TimeOut
                    ' AttestationType is read through the SmtpClient enum here. A value of 0 sends
                    ' the account only if one is set. A value of 1 uses the process's default
                    ' Windows credentials. A value of 2, or any other, leaves the client without
                    ' credentials.
                    Select Case CType(ClsPrv_ServerInfo.AttestationType, MAIL_SEND_SMTPCLIENT_ATTESTATION)
                        Case MAIL_SEND_SMTPCLIENT_ATTESTATION.Account
                            If Not String.IsNullOrEmpty(StrPrv_Account) Then ClsLoc_Client.Credentials = New NetworkCredential(StrPrv_Account, StrPrv_PassWord)
                        Case MAIL_SEND_SMTPCLIENT_ATTESTATION.Windows
                            ClsLoc_Client.UseDefaultCredentials = True
                    End Select
                    ' The ServicePointManager callback is process-wide. The previous callback is
                    ' therefore saved and restored in Finally, even when Send throws.
                    Dim ClsLoc_OldCallback As RemoteCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
                    Try
                        ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate
                        ClsLoc_Client.Send(ClsLoc_Msg)
                    Catch ex As SmtpFailedRecipientException
                        '複数のときは InnerExceptions に一件ずつ入る
                        Dim ClsLoc_List As IEnumerable(Of SmtpFailedRecipientException) = {ex}
                        ' SmtpFailedRecipientsException derives from SmtpFailedRecipientException,
                        ' so this one Catch handles both. When the plural form has no inner
                        ' exceptions, the exception itself stays the only entry.
                        If TypeOf ex Is SmtpFailedRecipientsException AndAlso CType(ex, SmtpFailedRecipientsException).InnerExceptions.Length > 0 Then ClsLoc_List = CType(ex, SmtpFailedRecipientsException).InnerExceptions
                        ' Each failed recipient adds a line such as "x@y : 550 MailboxUnavailable
                        ' <message>", where both the number and the name come from StatusCode.
                        SetErr(MAIL_SEND_ERR.AddressErr, "送信先のメールアドレスが受け付けられませんでした。" & String.Concat(ClsLoc_List.Select(Function(e) vbCrLf & e.FailedRecipient & " : " & CInt(e.StatusCode) & " " & e.StatusCode.ToString & " " & e.Message)))
                        Return False
                    Catch ex As Exception
                        ' The inner messages are appended from the outside inward, so a socket or
                        ' TLS cause beneath a general SmtpException reaches the caller.
                        Dim StrLoc_Msg As String = ex.Message
                        Dim ClsLoc_Inner As Exception = ex.InnerException
                        While ClsLoc_Inner IsNot Nothing
                            StrLoc_Msg &= vbCrLf & ClsLoc_Inner.Message
                            ClsLoc_Inner = ClsLoc_Inner.InnerException
                        End While
                        SetErr(MAIL_SEND_ERR.SendErr, "メールを送信できませんでした。" & vbCrLf & StrLoc_Msg)
                        Return False
                    Finally
                        ServicePointManager.ServerCertificateValidationCallback = ClsLoc_OldCallback
                    End Try
                End Using
            End Using
            ' True is returned only when Send returned without an exception. By then both Using
            ' blocks have disposed the client and the message.
            Return True
        End Function

        Private Function SendByTcpClient() As Boolean
            Dim ClsLoc_Info As MAIL_SMTP_Server_INFO = ClsPrv_ServerInfo
            ' One timeout covers the connect step. It also covers receive and send unless those
            ' are set. A value of 0 or less means 60000 ms.
            Dim IntLoc_TimeOut As Integer = If(ClsLoc_Info.TimeOut > 0, ClsLoc_Info.TimeOut, 60000)
            ' Set after the 220 greeting and cleared once the message is accepted or an exception
            ' is handled. Finally therefore sends QUIT only to sessions that ended through an
            ' early Return False after the greeting.
            Dim BlnLoc_Greeted As Boolean = False
            Using ClsLoc_Tcp As New TcpClient
                Try
                    ClsLoc_Tcp.ReceiveTimeout = If(ClsLoc_Info.ReceiveTimeout > 0, ClsLoc_Info.ReceiveTimeout, IntLoc_TimeOut)
                    ClsLoc_Tcp.SendTimeout = If(ClsLoc_Info.SendTimeout > 0, ClsLoc_Info.SendTimeout, IntLoc_TimeOut)
                    ' Buffer sizes are changed only when positive. Otherwise TcpClient keeps its
                    ' defaults.
                    If ClsLoc_Info.ReceiveBufferSize > 0 Then ClsLoc_Tcp.ReceiveBufferSize = ClsLoc_Info.ReceiveBufferSize
                    If ClsLoc_Info.SendBufferSize > 0 Then ClsLoc_Tcp.SendBufferSize = ClsLoc_Info.SendBufferSize
                    Try
                        ' Wait wraps connect failures in AggregateException, so GetBaseException
                        ' supplies the real message. On a timeout, the pending connect is left to
                        ' the TcpClient disposal at End Using.
                        If ClsLoc_Tcp.ConnectAsync(ClsLoc_Info.Host, ClsLoc_Info.Port).Wait(IntLoc_TimeOut) = False Then
                            SetErr(MAIL_SEND_ERR.TimeOutErr, "メールサーバー（" & ClsLoc_Info.Host & ":" & ClsLoc_Info.Port & "）への接続がタイムアウトしました。")
                            Return False
                        End If
                    Catch ex As Exception
                        SetErr(MAIL_SEND_ERR.ConnectErr, "メールサーバー（" & ClsLoc_Info.Host & ":" & ClsLoc_Info.Port & "）に接続できません。" & vbCrLf & ex.GetBaseException.Message)
                        Return False
                    End Try
                    ' From here on, every read and write goes through ClsPrv_Stream. StartSsl may
                    ' replace it with an SslStream that wraps this network stream.
                    ClsPrv_Stream = ClsLoc_Tcp.GetStream
                    ' With SSL, the TLS handshake happens before the greeting is read, and the
                    ' STARTTLS step below is skipped.
                    If ClsLoc_Info.SSL Then StartSsl()
                    ' A command of Nothing makes SmtpCommand only read the greeting. Any 2xx reply
                    ' passes, because only the hundreds digit is compared.
                    If Not SmtpCommand(Nothing, 220, MAIL_SEND_ERR.ConnectErr, "メールサーバーが接続を受け付けませんでした。") Then Return False
                    BlnLoc_Greeted = True

                    ' Ehlo returns the full EHLO reply, or "" after a HELO fallback, which
                    ' advertises no AUTH. It returns Nothing when both commands fail.
                    Dim StrLoc_Ehlo As String = Ehlo()
                    If StrLoc_Ehlo Is Nothing Then Return False
                    ' After STARTTLS, the first EHLO reply is discarded. EHLO is repeated over
                    ' TLS, and Attestation searches the fresh reply for AUTH.
                    If ClsLoc_Info.STARTTLS AndAlso Not ClsLoc_Info.SSL Then
                        If Not SmtpCommand("STARTTLS", 220, MAIL_SEND_ERR.ConnectErr, "STARTTLS を開始できませんでした。") Then Return False
                        StartSsl()
                        StrLoc_Ehlo = Ehlo()
                        If StrLoc_Ehlo Is Nothing Then Return False
                    End If
                    ' Attestation returns True without authenticating when there is no account or
                    ' the server offers no AUTH.
                    If Not Attestation(StrLoc_Ehlo) Then Return False

                    Dim ClsLoc_Envelope As MailAddress = If(ClsPrv_Sender, ClsPrv_From)
                    If Not SmtpCommand("MAIL FROM:<" & ClsLoc_Envelope.Address & ">", 250, MAIL_SEND_ERR.AddressErr, "送信元のメールアドレスが受け付けられませんでした。") Then Return False
                    ' Recipients are sent in To, Cc, Bcc order. The first rejected address stops
                    ' the send and names that address in the message, so later recipients are not
                    ' tried.
                    For Each ClsLoc_List As List(Of MailAddress) In ClsPrv_Address
                        For Each ClsLoc_Address As MailAddress In ClsLoc_List
                            If Not SmtpCommand("RCPT TO:<" & ClsLoc_Address.Address & ">", 250, MAIL_SEND_ERR.AddressErr, "送信先のメールアドレスが受け付けられませんでした。（" & ClsLoc_Address.Address & "）") Then Return False
                        Next
                    Next
                    ' Any 3xx reply counts as the go-ahead for the message data.
                    If Not SmtpCommand("DATA", 354, MAIL_SEND_ERR.SendErr, "メール本文の送信を開始できませんでした。") Then Return False
                    'ドットで始まる行はドットを重ねる
                    Dim StrLoc_Data As String = MakeMessage().Replace(vbCrLf & ".", vbCrLf & "..")
                    ' The Replace handles only dots that follow a CRLF, so a leading dot needs
                    ' this separate check. For example, ".x" becomes "..x".
                    If StrLoc_Data.StartsWith(".") Then StrLoc_Data = "." & StrLoc_Data
                    ' The data, then CRLF ".", then WriteLine's own CRLF together form the
                    ' CRLF.CRLF end marker.
                    If Not SmtpCommand(StrLoc_Data & vbCrLf & ".", 250, MAIL_SEND_ERR.SendErr, "メールが受け付けられませんでした。") Then Return False
                    '受け付けられた後なので QUIT の失敗は結果に含めない
                    BlnLoc_Greeted = False
                    Try
                        ' The 221 reply is read, but its result is ignored. If the server has
                        ' already closed the connection, ReadLine throws and the empty Catch
                        ' absorbs it.
                        SmtpCommand("QUIT", 221, MAIL_SEND_ERR.NoErr, Nothing)
                    Catch ex As Exception
                    End Try
                    Return True
                Catch ex As Exception
                    ' GetBaseException unwraps an IOException from the stream down to the
                    ' SocketException beneath it, which is how a receive timeout shows up.
                    Dim ClsLoc_Socket As SocketException = TryCast(ex.GetBaseException, SocketException)
                    '受信タイムアウトは TimedOut（Mono では WouldBlock）
                    If ClsLoc_Socket IsNot Nothing AndAlso (ClsLoc_Socket.SocketErrorCode = SocketError.TimedOut OrElse ClsLoc_Socket.SocketErrorCode = SocketError.WouldBlock) Then
                        SetErr(MAIL_SEND_ERR.TimeOutErr, "メールサーバーからの応答がタイムアウトしました。")
                    Else
                        ' Other failures become ConnectErr. These include a TLS handshake that is
                        ' refused, a server that closes the connection, and an attachment that
                        ' cannot be read in MakeMessage.
                        SetErr(MAIL_SEND_ERR.ConnectErr, "メールサーバーとの通信に失敗しました。" & vbCrLf & ex.GetBaseException.Message)
                    End If
                    ' The flag is cleared so that Finally does not write QUIT to a connection that
                    ' has just failed.
                    BlnLoc_Greeted = False
                    Return False
                Finally
                    '途中で失敗したときは QUIT だけ送っておく
                    If BlnLoc_Greeted Then
                        Try
                            ' Only the QUIT line is written and no reply is read. Any write
                            ' failure is ignored.
                            WriteLine("QUIT")
                        Catch ex As Exception
                        End Try
                    End If
                    ' The SslStream was created without leaving the inner stream open, so
                    ' disposing it closes the network stream too. The field goes back to Nothing,
                    ' its state outside a TCP send.
                    If ClsPrv_Stream IsNot Nothing Then ClsPrv_Stream.Dispose()
                    ClsPrv_Stream = Nothing
                End Try
            End Using
        End Function

        Private Sub StartSsl()
            ' The SslStream takes ownership of the network stream, and ValidateCertificate applies
            ' the same rule as on the SmtpClient path. The target name is Host, so a certificate
            ' whose name does not match makes AuthenticateAsClient throw.
            Dim ClsLoc_Ssl As New SslStream(ClsPrv_Stream, False, AddressOf ValidateCertificate)
            ClsLoc_Ssl.AuthenticateAsClient(ClsPrv_ServerInfo.Host)
            ClsPrv_Stream = ClsLoc_Ssl
        End Sub

        ''' <summary>EHLO（だめなら HELO）。応答の本文を返し、失敗なら Nothing。</summary>
        Private Function Ehlo() As String
            ' The machine's own host name is what identifies this client in EHLO and HELO.
            Dim StrLoc_Host As String = Dns.GetHostName
            ' A failed EHLO sets no error, because its message is Nothing, so only a failed HELO
            ' is reported. The EHLO reply is returned whole, including the "250-" prefixes that
            ' Attestation strips.
            If SmtpCommand("EHLO " & StrLoc_Host, 250, MAIL_SEND_ERR.ConnectErr, Nothing) Then Return ClsPrv_TcpResultInfo.Reply
            ' A successful HELO returns "", which Attestation reads as no AUTH on offer.
            If SmtpCommand("HELO " & StrLoc_Host, 250, MAIL_SEND_ERR.ConnectErr, "メールサーバーが HELO を受け付けませんでした。") Then Return ""
            Return Nothing
        End Function

        ''' <summary>アカウントがあり、サーバーが AUTH を示したときだけ認証する。</summary>
        Private Function Attestation(ByVal StrVal_Ehlo As String) As Boolean
            ' Without an account, AUTH is never sent, whatever the server advertises.
            If String.IsNullOrEmpty(StrPrv_Account) Then Return True
            Dim StrLoc_Offer() As String = Nothing
            For Each StrLoc_Line As String In StrVal_Ehlo.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                ' A line such as "250-AUTH LOGIN PLAIN" gives "AUTH LOGIN PLAIN" after
                ' Substring(4) and upper-casing. The offer list then becomes {"LOGIN", "PLAIN"}.
                ' Lines of four characters or fewer are ignored.
                Dim StrLoc_Ext As String = If(StrLoc_Line.Length > 4, StrLoc_Line.Substring(4).ToUpperInvariant, "")
                ' Both the "AUTH " and "AUTH=" forms are accepted. If the server lists both, the
                ' later line overwrites the earlier one.
                If StrLoc_Ext.StartsWith("AUTH ") OrElse StrLoc_Ext.StartsWith("AUTH=") Then StrLoc_Offer = StrLoc_Ext.Substring(5).Split(" "c)
            Next
            ' When no AUTH line was found, the send continues without authentication and this step
            ' counts as passed.
            If StrLoc_Offer Is Nothing Then Return True

            Dim StrLoc_Mech As String = Nothing
            ' AttestationType is read through the TCP enum here. A fixed value forces that
            ' mechanism even if the server did not list it. A value of 0, or any unlisted value,
            ' picks the first of CRAM-MD5, LOGIN and PLAIN that the server offers. For example, an
            ' offer of {"LOGIN", "PLAIN"} yields LOGIN.
            Select Case CType(ClsPrv_ServerInfo.AttestationType, MAIL_SEND_TCPCLIENT_ATTESTATION)
                Case MAIL_SEND_TCPCLIENT_ATTESTATION.PLAIN : StrLoc_Mech = "PLAIN"
                Case MAIL_SEND_TCPCLIENT_ATTESTATION.LOGIN : StrLoc_Mech = "LOGIN"
                Case MAIL_SEND_TCPCLIENT_ATTESTATION.CRAM_MD5 : StrLoc_Mech = "CRAM-MD5"
                Case MAIL_SEND_TCPCLIENT_ATTESTATION.NTLM : StrLoc_Mech = "NTLM"
                Case Else
                    StrLoc_Mech = {"CRAM-MD5", "LOGIN", "PLAIN"}.FirstOrDefault(Function(s) StrLoc_Offer.Contains(s))
                    If StrLoc_Mech Is Nothing Then
                        SetErr(MAIL_SEND_ERR.AttestationErr, "メールサーバーの認証方式（" & String.Join(" ", StrLoc_Offer) & "）には対応していません。")
                        Return False
                    End If
            End Select
            ' The mechanism is recorded before authenticating, so GetTcpResultInfo shows the one
            ' tried even when it failed.
            ClsPrv_TcpResultInfo.Attestation = StrLoc_Mech

            Const StrLoc_Err As String = "メールサーバーの認証に失敗しました。"
            Dim ClsLoc_Enc As Encoding = Encoding.UTF8
            Select Case StrLoc_Mech
                Case "PLAIN"
                    ' PLAIN packs NUL, the account, NUL and the password into one Base64 string.
                    ' For example, account "u" with password "p" encodes the bytes 00 75 00 70.
                    Return SmtpCommand("AUTH PLAIN " & Convert.ToBase64String(ClsLoc_Enc.GetBytes(vbNullChar & StrPrv_Account & vbNullChar & StrPrv_PassWord)), 235, MAIL_SEND_ERR.AttestationErr, StrLoc_Err)
                Case "LOGIN"
                    ' Each 334 prompt is answered in turn. AndAlso stops at the first reply that
                    ' is not 3xx or 2xx as expected, and that reply's SetErr already holds the
                    ' reason.
                    Return SmtpCommand("AUTH LOGIN", 334, MAIL_SEND_ERR.AttestationErr, StrLoc_Err) _
                        AndAlso SmtpCommand(Convert.ToBase64String(ClsLoc_Enc.GetBytes(StrPrv_Account)), 334, MAIL_SEND_ERR.AttestationErr, StrLoc_Err) _
                        AndAlso SmtpCommand(Convert.ToBase64String(ClsLoc_Enc.GetBytes(If(StrPrv_PassWord, ""))), 235, MAIL_SEND_ERR.AttestationErr, StrLoc_Err)
                Case "CRAM-MD5"
                    If Not SmtpCommand("AUTH CRAM-MD5", 334, MAIL_SEND_ERR.AttestationErr, StrLoc_Err) Then Return False
                    ' The reply reads "334 " followed by the Base64 challenge. Substring(4) drops
                    ' the code and the space before decoding. The response is the account, a
                    ' space, and the HMAC-MD5 of the challenge keyed with the password.
                    Dim BytLoc_Challenge() As Byte = Convert.FromBase64String(ClsPrv_TcpResultInfo.Reply.Substring(4).Trim)
                    Using ClsLoc_Hmac As New HMACMD5(ClsLoc_Enc.GetBytes(If(StrPrv_PassWord, "")))
                        ' BitConverter gives "AB-CD-..."; dropping the dashes and lower-casing
                        ' leaves 32 hex digits.
                        Dim StrLoc_Digest As String = BitConverter.ToString(ClsLoc_Hmac.ComputeHash(BytLoc_Challenge)).Replace("-", "").ToLowerInvariant
                        Return SmtpCommand(Convert.ToBase64String(ClsLoc_Enc.GetBytes(StrPrv_Account & " " & StrLoc_Digest)), 235, MAIL_SEND_ERR.AttestationErr, StrLoc_Err)
                    End Using
                Case Else
                    'NTLM：Type1 を送り、サーバーの Type2 から NTLMv2 の Type3 を作って返す
                    Dim BytLoc_Type1() As Byte = Encoding.ASCII.GetBytes("NTLMSSP" & vbNullChar).Concat(BitConverter.GetBytes(1)).Concat(BitConverter.GetBytes(CstInt_NtlmFlags)).Concat(New Byte(15) {}).ToArray
                    ' AUTH NTLM must get a bare 334 back. After Type1 is sent, the next 334 reply
                    ' carries the server's Type2 in Base64.
                    If Not SmtpCommand("AUTH NTLM", 334, MAIL_SEND_ERR.AttestationErr, StrLoc_Err) _
                        OrElse Not SmtpCommand(Convert.ToBase64String(BytLoc_Type1), 334, MAIL_SEND_ERR.AttestationErr, StrLoc_Err) Then Return False
                    ' Type3 is built from the Type2 decoded from the Reply that the last
                    ' SmtpCommand stored.
                    Return SmtpCommand(Convert.ToBase64String(NtlmType3(Convert.FromBase64String(ClsPrv_TcpResultInfo.Reply.Substring(4).Trim))), 235, MAIL_SEND_ERR.AttestationErr, StrLoc_Err)
            End Select
        End Function

        'NTLM のフラグ（UNICODE・REQUEST_TARGET・NTLM・ALWAYS_SIGN・EXTENDED_SESSIONSECURITY）
        Private Const CstInt_NtlmFlags As Integer = &H88205

        ''' <summary>NTLM の Type3（NTLMv2 応答）。アカウントが "ドメイン\ユーザー" ならドメインを分ける。</summary>
        Private Function NtlmType3(ByVal BytVal_Type2() As Byte) As Byte()
            ' Type2 is read at fixed places: the 8-byte challenge at offset 24, the target-info
            ' length at 40, and its offset at 44. The target info is copied unchanged into the
            ' blob.
            Dim BytLoc_Challenge() As Byte = BytVal_Type2.Skip(24).Take(8).ToArray
            Dim BytLoc_TargetInfo() As Byte = BytVal_Type2.Skip(BitConverter.ToInt32(BytVal_Type2, 44)).Take(BitConverter.ToUInt16(BytVal_Type2, 40)).ToArray
            Dim StrLoc_User As String = StrPrv_Account
            Dim StrLoc_Domain As String = ""
            If StrLoc_User.Contains("\") Then
                StrLoc_Domain = StrLoc_User.Substring(0, StrLoc_User.IndexOf("\"c))
                StrLoc_User = StrLoc_User.Substring(StrLoc_Domain.Length + 1)
            End If
            ' Eight random client bytes make each response differ, even for the same challenge.
            Dim BytLoc_Client(7) As Byte
            Using ClsLoc_Rng As RandomNumberGenerator = RandomNumberGenerator.Create
                ClsLoc_Rng.GetBytes(BytLoc_Client)
            End Using
            Dim BytLoc_Key() As Byte
            ' The key is the HMAC-MD5, keyed by the MD4 of the UTF-16 password, over the
            ' upper-cased user followed by the domain as given. A Nothing password counts as
            ' empty.
            Using ClsLoc_Hmac As New HMACMD5(Md4(Encoding.Unicode.GetBytes(If(StrPrv_PassWord, ""))))
                BytLoc_Key = ClsLoc_Hmac.ComputeHash(Encoding.Unicode.GetBytes(StrLoc_User.ToUpperInvariant & StrLoc_Domain))
            End Using
            ' The blob is bytes 1 and 1 with six zeros, the current time as an 8-byte FILETIME,
            ' the client bytes, four zeros, the target info, and four trailing zeros.
            Dim BytLoc_Blob() As Byte = New Byte() {1, 1, 0, 0, 0, 0, 0, 0}.Concat(BitConverter.GetBytes(DateTime.UtcNow.ToFileTimeUtc)).Concat(BytLoc_Client).Concat(New Byte(3) {}).Concat(BytLoc_TargetInfo).Concat(New Byte(3) {}).ToArray
            ' The fields are in Type3 order: LMv2, NTLMv2, domain, user, workstation and an empty
            ' session key. The first two are filled next.
            Dim BytLoc_Fields()() As Byte = {Nothing, Nothing, Encoding.Unicode.GetBytes(StrLoc_Domain), Encoding.Unicode.GetBytes(StrLoc_User), Encoding.Unicode.GetBytes(Dns.GetHostName), New Byte() {}}
            Using ClsLoc_Hmac As New HMACMD5(BytLoc_Key)
                'LMv2 応答と NTLMv2 応答
                BytLoc_Fields(0) = ClsLoc_Hmac.ComputeHash(BytLoc_Challenge.Concat(BytLoc_Client).ToArray).Concat(BytLoc_Client).ToArray
                ' NTLMv2 is the 16-byte HMAC of challenge plus blob, followed by the blob itself.
                BytLoc_Fields(1) = ClsLoc_Hmac.ComputeHash(BytLoc_Challenge.Concat(BytLoc_Blob).ToArray).Concat(BytLoc_Blob).ToArray
            End Using
            'ヘッダー 64 バイト（各項目の長さ・長さ・位置とフラグ）の後に各項目
            Dim ClsLoc_Msg As New List(Of Byte)(Encoding.ASCII.GetBytes("NTLMSSP" & vbNullChar))
            ClsLoc_Msg.AddRange(BitConverter.GetBytes(3))
            ' The header adds up to 64 bytes: 8 for the signature, 4 for the type, six 8-byte
            ' field descriptors (48), and 4 for the flags. The first field therefore starts at 64.
            Dim IntLoc_Offset As Integer = 64
            For Each BytLoc_Field As Byte() In BytLoc_Fields
                ' Each length is written as a 16-bit value, so a field longer than 32767 bytes
                ' throws OverflowException in CShort.
                ClsLoc_Msg.AddRange(BitConverter.GetBytes(CShort(BytLoc_Field.Length)))
                ClsLoc_Msg.AddRange(BitConverter.GetBytes(CShort(BytLoc_Field.Length)))
                ClsLoc_Msg.AddRange(BitConverter.GetBytes(IntLoc_Offset))
                IntLoc_Offset += BytLoc_Field.Length
            Next
            ClsLoc_Msg.AddRange(BitConverter.GetBytes(CstInt_NtlmFlags))
            ' The fields follow in the same order as their descriptors, so each offset points
            ' where its bytes land.
            For Each BytLoc_Field As Byte() In BytLoc_Fields
                ClsLoc_Msg.AddRange(BytLoc_Field)
            Next
            Return ClsLoc_Msg.ToArray
        End Function

        ''' <summary>MD4（RFC 1320）。NTLM のパスワードハッシュに使う。</summary>
        Private Shared Function Md4(ByVal BytVal() As Byte) As Byte()
            ' Padding adds an &H80 byte, then zeros until the length is 56 mod 64, then the bit
            ' length as 8 bytes. For example, 10 input bytes grow to 11, then 56, then 64, one
            ' block.
            Dim ClsLoc_Data As New List(Of Byte)(BytVal)
            ClsLoc_Data.Add(&H80)
            While ClsLoc_Data.Count Mod 64 <> 56
                ClsLoc_Data.Add(0)
            End While
            ClsLoc_Data.AddRange(BitConverter.GetBytes(CLng(BytVal.Length) * 8))
            Dim BytLoc() As Byte = ClsLoc_Data.ToArray
            ' For each of the 48 steps, the table gives which 32-bit word of the current block is
            ' added. There are 16 steps per round.
            Dim IntLoc_Order() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 0, 4, 8, 12, 1, 5, 9, 13, 2, 6, 10, 14, 3, 7, 11, 15, 0, 8, 4, 12, 2, 10, 6, 14, 1, 9, 5, 13, 3, 11, 7, 15}
            ' The table holds four rotation amounts per round, chosen by the step mod 4.
            Dim IntLoc_Shift() As Integer = {3, 7, 11, 19, 3, 5, 9, 13, 3, 9, 11, 15}
            ' There is one additive constant per round. ULong keeps the sum of four 32-bit values
            ' from overflowing before the mask.
            Dim LngLoc_Add() As ULong = {0UL, &H5A827999UL, &H6ED9EBA1UL}
            Dim IntLoc_H() As UInteger = {&H67452301UI, &HEFCDAB89UI, &H98BADCFEUI, &H10325476UI}
            For IntLoc_Block As Integer = 0 To BytLoc.Length - 1 Step 64
                ' The block works on a copy, so the state from before the block is still there for
                ' the addition after the 48 steps.
                Dim IntLoc_V() As UInteger = CType(IntLoc_H.Clone, UInteger())
                For IntLoc_Step As Integer = 0 To 47
                    Dim IntLoc_Round As Integer = IntLoc_Step \ 16
                    Dim b As UInteger = IntLoc_V(1), c As UInteger = IntLoc_V(2), d As UInteger = IntLoc_V(3)
                    ' Round 0 chooses each bit from c or d depending on b. Round 1 takes the
                    ' majority of b, c and d. Round 2 takes their XOR.
                    Dim IntLoc_F As UInteger = If(IntLoc_Round = 0, (b And c) Or ((Not b) And d), If(IntLoc_Round = 1, (b And c) Or (b And d) Or (c And d), b Xor c Xor d))
                    ' The 64-bit sum is masked back to 32 bits before the rotation.
                    Dim IntLoc_Sum As UInteger = CUInt((IntLoc_V(0) + CULng(IntLoc_F) + BitConverter.ToUInt32(BytLoc, IntLoc_Block + 4 * IntLoc_Order(IntLoc_Step)) + LngLoc_Add(IntLoc_Round)) And &HFFFFFFFFUL)
                    ' For example, step 5 is round 0 and uses IntLoc_Shift(1), while step 21 is
                    ' round 1 and uses IntLoc_Shift(4 + 1) = IntLoc_Shift(5).
                    Dim IntLoc_S As Integer = IntLoc_Shift(IntLoc_Round * 4 + IntLoc_Step Mod 4)
                    '次の段は (d, 新しい値, b, c) を (a, b, c, d) とする
                    IntLoc_V = {d, (IntLoc_Sum << IntLoc_S) Or (IntLoc_Sum >> (32 - IntLoc_S)), b, c}
                Next
                For IntLoc As Integer = 0 To 3
                    ' Each state word adds the block's result modulo 2^32.
                    IntLoc_H(IntLoc) = CUInt((IntLoc_H(IntLoc) + CULng(IntLoc_V(IntLoc))) And &HFFFFFFFFUL)
                Next
            Next
            ' The output is the four state words at 4 bytes each, 16 bytes in all.
            Return IntLoc_H.SelectMany(AddressOf BitConverter.GetBytes).ToArray
        End Function

        ''' <summary>
        ''' コマンドを送り（Nothing なら送らない）、応答を読む。応答コードの百の位が IntVal_OkCode と
        ''' 同じなら True。違えば IntVal_ErrNo とメッセージ（応答付き）を設定して False。
        ''' </summary>
        Private Function SmtpCommand(ByVal StrVal_Command As String, ByVal IntVal_OkCode As Integer, ByVal IntVal_ErrNo As MAIL_SEND_ERR, ByVal StrVal_ErrMsg As String) As Boolean
            ' A command of Nothing only reads a reply, which is used for the server greeting.
            If StrVal_Command IsNot Nothing Then WriteLine(StrVal_Command)
            Dim StrLoc_Reply As New StringBuilder
            Dim StrLoc_Line As String
            Do
                StrLoc_Line = ReadLine()
                If StrLoc_Reply.Length > 0 Then StrLoc_Reply.Append(vbCrLf)
                StrLoc_Reply.Append(StrLoc_Line)
            Loop While StrLoc_Line.Length > 3 AndAlso StrLoc_Line(3) = "-"c
            Dim IntLoc_Code As Integer = 0
            ' The code comes from the last line only. Text that is not numeric leaves 0, which
            ' matches no expected code.
            Integer.TryParse(Left(StrLoc_Line, 3), IntLoc_Code)
            ClsPrv_TcpResultInfo.Reply = StrLoc_Reply.ToString
            ' Only the hundreds digit is compared, so expecting 250 also accepts 251, and
            ' expecting 235 accepts any 2xx.
            If IntLoc_Code \ 100 = IntVal_OkCode \ 100 Then Return True
            ' With a message of Nothing, a failure sets no error, so the caller can try another
            ' command or ignore the result.
            If StrVal_ErrMsg IsNot Nothing Then SetErr(IntVal_ErrNo, StrVal_ErrMsg & vbCrLf & StrLoc_Reply.ToString)
            Return False
        End Function

        ''' <summary>
        ''' Each command is sent as UTF-8 with a CRLF. Flush pushes it through any SslStream right
        ''' away, because the reply is read next.
        ''' </summary>
        Private Sub WriteLine(ByVal StrVal_Line As String)
            Dim BytLoc() As Byte = Encoding.UTF8.GetBytes(StrVal_Line & vbCrLf)
            ClsPrv_Stream.Write(BytLoc, 0, BytLoc.Length)
            ClsPrv_Stream.Flush()
        End Sub

        ''' <summary>
        ''' Bytes are read one at a time up to LF, so nothing past the reply line is consumed. End
        ''' of stream throws IOException, which SendByTcpClient reports as ConnectErr.
        ''' </summary>
        Private Function ReadLine() As String
            Dim ClsLoc_Bytes As New MemoryStream
            Do
                Dim IntLoc_Byte As Integer = ClsPrv_Stream.ReadByte
                If IntLoc_Byte < 0 Then Throw New IOException("メールサーバーが接続を切断しました。")
                If IntLoc_Byte = 10 Then Exit Do
                ClsLoc_Bytes.WriteByte(CByte(IntLoc_Byte))
            Loop
            Return Encoding.UTF8.GetString(ClsLoc_Bytes.ToArray).TrimEnd(ControlChars.Cr)
        End Function

        ''' <summary>TcpClient で送るメッセージ（ヘッダーと本文）を作る。</summary>
        Private Function MakeMessage() As String
            Dim StrLoc As New StringBuilder
            ' "ddd" and "MMM" use invariant English names, and "zzz" gives an offset such as
            ' "+09:00".
            Dim StrLoc_Date As String = DateTimeOffset.Now.ToString("ddd, dd MMM yyyy HH:mm:ss zzz", Globalization.CultureInfo.InvariantCulture)
            ' Removing the character three from the end drops the colon, so "+09:00" becomes
            ' "+0900".
            StrLoc.Append("Date: " & StrLoc_Date.Remove(StrLoc_Date.Length - 3, 1) & vbCrLf)
            StrLoc.Append("From: " & FormatAddress(ClsPrv_From) & vbCrLf)
            If ClsPrv_Sender IsNot Nothing Then StrLoc.Append("Sender: " & FormatAddress(ClsPrv_Sender) & vbCrLf)
            ' Several To addresses are joined with ',' followed by CRLF and a space, folding the
            ' header to one address per line.
            If ClsPrv_Address(MAIL_SMTP_RECIPIENTTYPE.SmtpTo).Count > 0 Then StrLoc.Append("To: " & String.Join("," & vbCrLf & " ", ClsPrv_Address(MAIL_SMTP_RECIPIENTTYPE.SmtpTo).Select(AddressOf FormatAddress)) & vbCrLf)
            ' No Bcc header is written, so Bcc addresses appear only in RCPT TO.
            If ClsPrv_Address(MAIL_SMTP_RECIPIENTTYPE.SmtpCc).Count > 0 Then StrLoc.Append("Cc: " & String.Join("," & vbCrLf & " ", ClsPrv_Address(MAIL_SMTP_RECIPIENTTYPE.SmtpCc).Select(AddressOf FormatAddress)) & vbCrLf)
            StrLoc.Append("Subject: " & EncodeWord(If(ClsPrv_SendInfo.Subject, ""), False) & vbCrLf)
            ' A fresh GUID with the From address's host gives each send a new Message-ID.
            StrLoc.Append("Message-ID: <" & Guid.NewGuid.ToString("N") & "@" & ClsPrv_From.Host & ">" & vbCrLf)
            If Not String.IsNullOrEmpty(StrPrv_MailerName) Then StrLoc.Append("X-Mailer: " & EncodeWord(StrPrv_MailerName, False) & vbCrLf)
            StrLoc.Append("MIME-Version: 1.0" & vbCrLf)
            Dim StrLoc_Boundary As String = "NSD_" & Guid.NewGuid.ToString("N")
            ' Without attachments the message is single-part, and the text/plain headers below
            ' become top-level headers. With attachments the text becomes the first part.
            If StrPrv_Files.Count > 0 Then
                StrLoc.Append("Content-Type: multipart/mixed; boundary=""" & StrLoc_Boundary & """" & vbCrLf & vbCrLf)
                StrLoc.Append("--" & StrLoc_Boundary & vbCrLf)
            End If
            '本文は改行を CRLF にそろえて Base64
            Dim StrLoc_Body As String = If(ClsPrv_SendInfo.Body, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf)
            ' The Base64 body contains no '.' characters, so its lines never need dot-stuffing.
            ' InsertLineBreaks wraps them at 76 characters.
            StrLoc.Append("Content-Type: text/plain; charset=utf-8" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf)
            StrLoc.Append(Convert.ToBase64String(Encoding.UTF8.GetBytes(StrLoc_Body), Base64FormattingOptions.InsertLineBreaks) & vbCrLf)
            If StrPrv_Files.Count > 0 Then
                For Each StrLoc_File As String In StrPrv_Files
                    ' The name goes through EncodeWord without phrase quoting. Quotes are removed
                    ' because the name sits inside a quoted parameter.
                    Dim StrLoc_Name As String = EncodeWord(Path.GetFileName(StrLoc_File), False).Replace("""", "")
                    StrLoc.Append("--" & StrLoc_Boundary & vbCrLf)
                    StrLoc.Append("Content-Type: application/octet-stream; name=""" & StrLoc_Name & """" & vbCrLf)
                    StrLoc.Append("Content-Disposition: attachment; filename=""" & StrLoc_Name & """" & vbCrLf)
                    StrLoc.Append("Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf)
                    ' Each file is read whole into memory at this point.
                    StrLoc.Append(Convert.ToBase64String(File.ReadAllBytes(StrLoc_File), Base64FormattingOptions.InsertLineBreaks) & vbCrLf)
                Next
                ' The closing boundary ends with "--" after the last part.
                StrLoc.Append("--" & StrLoc_Boundary & "--" & vbCrLf)
            End If
            Return StrLoc.ToString
        End Function

        Private Shared Function FormatAddress(ByVal ClsVal_Address As MailAddress) As String
            ' Without a display name, only "<addr>" is written. A display name goes through
            ' EncodeWord in phrase mode.
            If String.IsNullOrEmpty(ClsVal_Address.DisplayName) Then Return "<" & ClsVal_Address.Address & ">"
            Return EncodeWord(ClsVal_Address.DisplayName, True) & " <" & ClsVal_Address.Address & ">"
        End Function

        ''' <summary>
        ''' ASCII だけならそのまま（表示名は引用符で囲む）、それ以外は UTF-8 の B エンコード語にする。
        ''' 一つのエンコード語は 75 文字以内、複数なら折り返す。
        ''' </summary>
        Private Shared Function EncodeWord(ByVal StrVal As String, ByVal BlnVal_Phrase As Boolean) As String
            ' ASCII here means every character from space to tilde, so a tab or any non-ASCII
            ' character makes the whole string encoded. An empty string passes and comes back
            ' unchanged, or as "" in phrase mode.
            If StrVal.All(Function(c) c >= " "c AndAlso c <= "~"c) Then
                ' Backslashes are doubled before quotes are escaped, so a"b\c becomes "a\"b\\c".
                ' In the reverse order, the backslash added for the quote would be doubled too.
                If BlnVal_Phrase Then Return """" & StrVal.Replace("\", "\\").Replace("""", "\""") & """"
                Return StrVal
            End If
            Dim StrLoc_Words As New List(Of String)
            Dim IntLoc_Start As Integer = 0
            Dim IntLoc_Pos As Integer = 0
            ' IntLoc_Pos advances by one character, or by two for a surrogate pair, so a pair is
            ' never split. A word ends when the next character would push it past 45 UTF-8 bytes.
            ' With 3-byte characters such as kana, 15 fit, giving 60 Base64 characters plus 12 for
            ' the markers, 72 in all. The IntLoc_Pos > IntLoc_Start test keeps every word
            ' non-empty.
            While IntLoc_Start < StrVal.Length
                Dim IntLoc_Next As Integer = Math.Min(StrVal.Length, IntLoc_Pos + If(IntLoc_Pos < StrVal.Length AndAlso Char.IsHighSurrogate(StrVal(IntLoc_Pos)), 2, 1))
                '45 バイト = Base64 で 60 文字
                If IntLoc_Pos >= StrVal.Length OrElse (IntLoc_Pos > IntLoc_Start AndAlso Encoding.UTF8.GetByteCount(StrVal.Substring(IntLoc_Start, IntLoc_Next - IntLoc_Start)) > 45) Then
                    StrLoc_Words.Add("=?UTF-8?B?" & Convert.ToBase64String(Encoding.UTF8.GetBytes(StrVal.Substring(IntLoc_Start, IntLoc_Pos - IntLoc_Start))) & "?=")
                    IntLoc_Start = IntLoc_Pos
                Else
                    IntLoc_Pos = IntLoc_Next
                End If
            End While
            ' The encoded words are joined with CRLF and a space, which folds the header line.
            Return String.Join(vbCrLf & " ", StrLoc_Words)
        End Function

#End Region

        ''' <summary>EasySendMail が使う認証指定（両方の送信方法で先頭の値＝アカウント／自動選択）</summary>
        Public Enum MAIL_ATTESTATION_TYPE
            Attestation_Account = 0
        End Enum

        Public Enum MAIL_SEND_STYLE
            TcpClient = 0
            SmtpClient = 1
        End Enum

        Public Class MAIL_SMTP_Server_INFO
            Public Host As String
            ''' <summary>
            ''' The port stays 25 when the caller does not set one.
            ''' </summary>
            Public Port As Integer = 25
            'ミリ秒（0 以下なら既定値）
            Public TimeOut As Integer
            '接続時に SSL
            Public SSL As Boolean
            '接続後に STARTTLS
            Public STARTTLS As Boolean
            '送信方法に応じて MAIL_SEND_SMTPCLIENT_ATTESTATION / MAIL_SEND_TCPCLIENT_ATTESTATION の値
            Public AttestationType As Integer
            'TcpClient 用（0 以下なら TimeOut / 既定値）
            Public ReceiveTimeout As Integer
            ''' <summary>
            ''' Used only by the TCP path. A value of 0 or less leaves the TcpClient's own buffer
            ''' size.
            ''' </summary>
            Public ReceiveBufferSize As Integer
            ''' <summary>
            ''' Used only by the TCP path. A value of 0 or less falls back to TimeOut, then to 60000
            ''' ms.
            ''' </summary>
            Public SendTimeout As Integer
            Public SendBufferSize As Integer
        End Class

        Public Class MAIL_SEND_INFO
            Public Subject As String
            Public Body As String
            ''' <summary>
            ''' Any value other than SmtpClient selects the TCP path.
            ''' </summary>
            Public SendStyle As MAIL_SEND_STYLE
        End Class

        Public Enum MAIL_SEND_ERR
            NoErr = 0
            '設定が足りない（サーバー・アドレス）
            ParameterErr = 1
            '接続・SSL・通信の失敗
            ConnectErr = 2
            ''' <summary>
            ''' Only the TCP path sets this. SmtpClient timeouts come back as SendErr.
            ''' </summary>
            TimeOutErr = 3
            ''' <summary>
            ''' Only the TCP path sets this. SmtpClient authentication failures come back as
            ''' SendErr.
            ''' </summary>
            AttestationErr = 4
            '送信元・送信先アドレスが拒否された
            AddressErr = 5
            SendErr = 6
        End Enum

        ''' <summary>
        ''' These values index ClsPrv_Address directly, and SetAddress accepts only the range
        ''' SmtpTo..SmtpBcc.
        ''' </summary>
        Public Enum MAIL_SMTP_RECIPIENTTYPE
            SmtpTo = 0
            SmtpCc = 1
            SmtpBcc = 2
        End Enum

        '0:アカウント認証,1:Windows認証,2:認証なし（Account_Server が選択位置で保存する）
        Public Enum MAIL_SEND_SMTPCLIENT_ATTESTATION
            Account = 0
            Windows = 1
            None = 2
        End Enum

        '0:自動選択,5:NTLM認証,6:CRAM-MD5認証,4:PLAIN認証,3:LOGIN認証
        Public Enum MAIL_SEND_TCPCLIENT_ATTESTATION
            ''' <summary>
            ''' Values not listed, such as 1 or 2, behave like AutoChoice in Attestation.
            ''' </summary>
            AutoChoice = 0
            LOGIN = 3
            PLAIN = 4
            NTLM = 5
            CRAM_MD5 = 6
        End Enum

        ''' <summary>TcpClient 送信の結果（最後に受けたサーバー応答と使った認証方式）</summary>
        Public Class NSDSmtp_TcpResultInfo
            ''' <summary>
            ''' This holds the last complete reply, with the lines of a multi-line reply joined by
            ''' CRLF. After a rejection, it is the rejecting reply.
            ''' </summary>
            Public Reply As String
            ''' <summary>
            ''' The name of the mechanism tried, such as "CRAM-MD5". It stays Nothing when no
            ''' authentication was attempted.
            ''' </summary>
            Public Attestation As String
        End Class
    End Class
End Namespace
