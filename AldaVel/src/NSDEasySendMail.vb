Option Explicit On

Imports NSDSmtp

''' <summary>
''' Holds the server and send settings plus the error and TCP result of the latest send, so each
''' call overwrites what the getters return for the one before it.
''' </summary>
Public Class NSDEasySendMail
    Implements System.IDisposable

    ''' <summary>
    ''' Reused across calls: each send overwrites only Host, Port, AttestationType, SSL and
    ''' STARTTLS, and any other field keeps its earlier value.
    ''' </summary>
    Private ClsPrv_ServerInfo As New MAIL_SMTP_Server_INFO               'SMTP-ServerInfo
    ''' <summary>
    ''' Reused across calls: only Subject, Body and SendStyle are overwritten on each send.
    ''' </summary>
    Private ClsPrv_SendInfo As New MAIL_SEND_INFO                        'Mailsend Infomation

    ''' <summary>
    ''' Passed to SetMailerName on every send, so setting MailerName between calls changes the next
    ''' mail; it stays Nothing unless set.
    ''' </summary>
    Private StrPrv_X_Mailer As String = Nothing                          'Mailer Name
    ''' <summary>
    ''' Stays NoErr until a send gets as far as reading the error back or fails with an exception
    ''' (SendErr and its message), and is not reset at the start of a call.
    ''' </summary>
    Private IntPrv_ErrNo As MAIL_SEND_ERR = MAIL_SEND_ERR.NoErr          'SendMail ERR Number
    Private StrPrv_ErrMsg As String = Nothing                            'SendMail ERR Message
    Private ClsPrv_TcpResultInfo As NSDSmtp_TcpResultInfo = Nothing     'TcpClient Send Result Infomation

    '----------------------------------------------------------------
    'NameSpace:AldaVel AND Class:NSDEasySendMail
    '
    'Method
    '   Public:Constructor()
    '
    '               Variables
    '               Set Initial value
    '
    '   Public:Dispose()
    '
    '               Variables
    '               Dispose
    '
    '   Public:EasySendMail Function
    '
    '               MailSend

    '       End Method
    '----------------------------------------------------------------

    '----------------------------------------------------------------
    'Description:Constructor()
    '
    '
    '
    '----------------------------------------------------------------
    Public Sub New()
        Try
        Catch ex As Exception

        Finally

        End Try
    End Sub

    '----------------------------------------------------------------
    'Description:Dispose()
    '
    '
    '
    '----------------------------------------------------------------
    Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
        Try
            ' After Dispose both settings objects are Nothing, so a later EasySendMail throws
            ' inside its With block, the exception is caught, and the call returns False.
            If Not ClsPrv_ServerInfo Is Nothing Then
                ClsPrv_ServerInfo = Nothing

            End If
            If Not ClsPrv_SendInfo Is Nothing Then
                ClsPrv_SendInfo = Nothing

            End If
        Catch ex As Exception

        Finally

        End Try
    End Sub

    '----------------------------------------------------------------
    'Description:EasySendMail()
    '
    '   Parameter
    '       StrVal_SmtpServer  : SMTP Server
    '       StrVal_AccountName : SMTP Account Name
    '       StrVal_PassWord    : SMTP Account Password
    '       StrVal_FromAddress : Mail From Address
    '       StrVal_ToAddress   : Mail To Address
    '       StrVal_Subject     : Subject
    '       StrVal_Text        : Mail Body
    '       IntVal_PortNo      : SMTP Port No
    '       BlnVal_SSL         : SSL(True:Use, false:Not Use)
    '       BlnVal_STARTTLS    : STARTTLS(True:Use, False:Not Use)
    '       IntVal_SendStyle   : SendMail Style (TCP Client, Client Class)
    '
    '
    '----------------------------------------------------------------
    Public Function EasySendMail( _
        ByVal StrVal_SmtpServer As String, _
        ByVal StrVal_AccountName As String, _
        ByVal StrVal_PassWord As String, _
        ByVal StrVal_FromAddress As String, _
        ByVal StrVal_ToAddress As String, _
        ByVal StrVal_Subject As String, _
        ByVal StrVal_Text As String, _
        Optional ByVal IntVal_PortNo As Integer = 25, _
        Optional ByVal BlnVal_SSL As Boolean = False, _
        Optional ByVal BlnVal_STARTTLS As Boolean = False, _
        Optional ByVal IntVal_SendStyle As MAIL_SEND_STYLE = NSDSmtp.MAIL_SEND_STYLE.TcpClient _
    ) As Boolean
        ' Exceptions are swallowed here and in the other overloads, so False is the only failure
        ' signal; check GetErrNo and GetErrMsg for details.
        Dim ResultBO As Boolean = False
        Try
            ' Passes Nothing for Cc, Bcc and the attachment array itself.
            ResultBO = EasySendMail(StrVal_SmtpServer, _
                                    StrVal_AccountName, _
                                    StrVal_PassWord, _
                                    StrVal_FromAddress, _
                                    StrVal_ToAddress, _
                                    Nothing, _
                                    Nothing, _
                                    StrVal_Subject, _
                                    StrVal_Text, _
                                    Nothing, _
                                    IntVal_PortNo, _
                                    BlnVal_SSL, _
                                    BlnVal_STARTTLS, _
                                    IntVal_SendStyle)

        Catch ex As Exception

        End Try
        Return (ResultBO)
    End Function

    '----------------------------------------------------------------
    'Description:EasySendMail()
    '
    '   Parameter
    '       StrVal_SmtpServer     : SMTP Server
    '       StrVal_AccountName    : SMTP Account Name
    '       StrVal_PassWord       : SMTP Account Password
    '       StrVal_FromAddress    : Mail From Address
    '       StrVal_ToAddress      : Mail To Address
    '       StrVal_Subject        : Subject
    '       StrVal_Text           : Mail Body
    '       StrVal_AttachmentFile : Attachment File(Directry = FilePath + FileName)
    '       IntVal_PortNo         : SMTP Port No
    '       BlnVal_SSL            : SSL(True:Use, false:Not Use)
    '       BlnVal_STARTTLS       : STARTTLS(True:Use, False:Not Use)
    '       IntVal_SendStyle      : SendMail Style (TCP Client, Client Class)
    '
    '
    '----------------------------------------------------------------
    Public Function EasySendMail( _
        ByVal StrVal_SmtpServer As String, _
        ByVal StrVal_AccountName As String, _
        ByVal StrVal_PassWord As String, _
        ByVal StrVal_FromAddress As String, _
        ByVal StrVal_ToAddress As String, _
        ByVal StrVal_Subject As String, _
        ByVal StrVal_Text As String, _
        ByVal StrVal_AttachmentFile As String, _
        Optional ByVal IntVal_PortNo As Integer = 25, _
        Optional ByVal BlnVal_SSL As Boolean = False, _
        Optional ByVal BlnVal_STARTTLS As Boolean = False, _
        Optional ByVal IntVal_SendStyle As MAIL_SEND_STYLE = NSDSmtp.MAIL_SEND_STYLE.TcpClient _
    ) As Boolean
        Dim ResultBO As Boolean = False
        Try
            Dim StrAryVal_Attachment As String() = Nothing

            ' Upper bound 0 gives a one-element array. A Nothing path still yields an array
            ' holding Nothing, unlike the first overload, which passes no array at all.
            ReDim StrAryVal_Attachment(1 - 1)

            StrAryVal_Attachment(0) = StrVal_AttachmentFile

            ResultBO = EasySendMail(StrVal_SmtpServer, _
                                    StrVal_AccountName, _
                                    StrVal_PassWord, _
                                    StrVal_FromAddress, _
                                    StrVal_ToAddress, _
                                    Nothing, _
                                    Nothing, _
                                    StrVal_Subject, _
                                    StrVal_Text, _
                                    StrAryVal_Attachment, _
                                    IntVal_PortNo, _
                                    BlnVal_SSL, _
                                    BlnVal_STARTTLS, _
                                    IntVal_SendStyle)

        Catch ex As Exception

        End Try
        Return (ResultBO)
    End Function

    '----------------------------------------------------------------
    'Description:EasySendMail()
    '
    '   Parameter
    '       StrVal_SmtpServer     : SMTP Server
    '       StrVal_AccountName    : SMTP Account Name
    '       StrVal_PassWord       : SMTP Account Password
    '       StrVal_FromAddress    : Mail From Address
    '       StrVal_ToAddress      : Mail To Address
    '       StrVal_Subject        : Subject
    '       StrVal_Text           : Mail Body
    '       StrVal_AttachmentFile : Attachment File(Directry = FilePath + FileName)
    '       IntVal_PortNo         : SMTP Port No
    '       BlnVal_SSL            : SSL(True:Use, false:Not Use)
    '       BlnVal_STARTTLS       : STARTTLS(True:Use, False:Not Use)
    '       IntVal_SendStyle      : SendMail Style (TCP Client, Client Class)
    '
    '
    '----------------------------------------------------------------
    Public Function EasySendMail( _
        ByVal StrVal_SmtpServer As String, _
        ByVal StrVal_AccountName As String, _
        ByVal StrVal_PassWord As String, _
        ByVal StrVal_FromAddress As String, _
        ByVal StrVal_ToAddress As String, _
        ByVal StrVal_Subject As String, _
        ByVal StrVal_Text As String, _
        ByVal StrVal_AttachmentFile() As String, _
        Optional ByVal IntVal_PortNo As Integer = 25, _
        Optional ByVal BlnVal_SSL As Boolean = False, _
        Optional ByVal BlnVal_STARTTLS As Boolean = False, _
        Optional ByVal IntVal_SendStyle As MAIL_SEND_STYLE = NSDSmtp.MAIL_SEND_STYLE.TcpClient _
    ) As Boolean
        Dim ResultBO As Boolean = False
        Try
            ResultBO = EasySendMail(StrVal_SmtpServer, _
                                    StrVal_AccountName, _
                                    StrVal_PassWord, _
                                    StrVal_FromAddress, _
                                    StrVal_ToAddress, _
                                    Nothing, _
                                    Nothing, _
                                    StrVal_Subject, _
                                    StrVal_Text, _
                                    StrVal_AttachmentFile, _
                                    IntVal_PortNo, _
                                    BlnVal_SSL, _
                                    BlnVal_STARTTLS, _
                                    IntVal_SendStyle)

        Catch ex As Exception

        End Try
        Return (ResultBO)
    End Function

    '----------------------------------------------------------------
    'Description:EasySendMail()
    '
    '   Parameter
    '       StrVal_SmtpServer     : SMTP Server
    '       StrVal_AccountName    : SMTP Account Name
    '       StrVal_PassWord       : SMTP Account Password
    '       StrVal_FromAddress    : Mail From Address
    '       StrVal_ToAddress      : Mail To Address
    '       StrVal_CcAddress      : Mail Cc Address
    '       StrVal_Subject        : Subject
    '       StrVal_Text           : Mail Body
    '       StrVal_AttachmentFile : Attachment File(Directry = FilePath + FileName)
    '       IntVal_PortNo         : SMTP Port No
    '       BlnVal_SSL            : SSL(True:Use, false:Not Use)
    '       BlnVal_STARTTLS       : STARTTLS(True:Use, False:Not Use)
    '       IntVal_SendStyle      : SendMail Style (TCP Client, Client Class)
    '
    '
    '----------------------------------------------------------------
    Public Function EasySendMail( _
        ByVal StrVal_SmtpServer As String, _
        ByVal StrVal_AccountName As String, _
        ByVal StrVal_PassWord As String, _
        ByVal StrVal_FromAddress As String, _
        ByVal StrVal_ToAddress As String, _
        ByVal StrVal_CcAddress As String, _
        ByVal StrVal_Subject As String, _
        ByVal StrVal_Text As String, _
        ByVal StrVal_AttachmentFile() As String, _
        Optional ByVal IntVal_PortNo As Integer = 25, _
        Optional ByVal BlnVal_SSL As Boolean = False, _
        Optional ByVal BlnVal_STARTTLS As Boolean = False, _
        Optional ByVal IntVal_SendStyle As MAIL_SEND_STYLE = NSDSmtp.MAIL_SEND_STYLE.TcpClient _
    ) As Boolean
        Dim ResultBO As Boolean = False
        Try
            ResultBO = EasySendMail(StrVal_SmtpServer, _
                                    StrVal_AccountName, _
                                    StrVal_PassWord, _
                                    StrVal_FromAddress, _
                                    StrVal_ToAddress, _
                                    StrVal_CcAddress, _
                                    Nothing, _
                                    StrVal_Subject, _
                                    StrVal_Text, _
                                    StrVal_AttachmentFile, _
                                    IntVal_PortNo, _
                                    BlnVal_SSL, _
                                    BlnVal_STARTTLS, _
                                    IntVal_SendStyle)

        Catch ex As Exception

        End Try
        Return (ResultBO)
    End Function

    '----------------------------------------------------------------
    'Description:EasySendMail()
    '
    '   Parameter
    '       StrVal_SmtpServer     : SMTP Server
    '       StrVal_AccountName    : SMTP Account Name
    '       StrVal_PassWord       : SMTP Account Password
    '       StrVal_FromAddress    : Mail From Address
    '       StrVal_ToAddress      : Mail To Address
    '       StrVal_CcAddress      : Mail Cc Address
    '       StrVal_BCcAddress     : Mail BCc Address
    '       StrVal_Subject        : Subject
    '       StrVal_Text           : Mail Body
    '       StrVal_AttachmentFile : Attachment File(Directry = FilePath + FileName)
    '       IntVal_PortNo         : SMTP Port No
    '       BlnVal_SSL            : SSL(True:Use, false:Not Use)
    '       BlnVal_STARTTLS       : STARTTLS(True:Use, False:Not Use)
    '       IntVal_SendStyle      : SendMail Style (TCP Client, Client Class)
    '
    '
    '----------------------------------------------------------------
    Public Function EasySendMail( _
        ByVal StrVal_SmtpServer As String, _
        ByVal StrVal_AccountName As String, _
        ByVal StrVal_PassWord As String, _
        ByVal StrVal_FromAddress As String, _
        ByVal StrVal_ToAddress As String, _
        ByVal StrVal_CcAddress As String, _
        ByVal StrVal_BCcAddress As String, _
        ByVal StrVal_Subject As String, _
        ByVal StrVal_Text As String, _
        ByVal StrVal_AttachmentFile() As String, _
        Optional ByVal IntVal_PortNo As Integer = 25, _
        Optional ByVal BlnVal_SSL As Boolean = False, _
        Optional ByVal BlnVal_STARTTLS As Boolean = False, _
        Optional ByVal IntVal_SendStyle As MAIL_SEND_STYLE = NSDSmtp.MAIL_SEND_STYLE.TcpClient _
    ) As Boolean
        Dim ResultBO As Boolean = False
        Try
            ' A new NSDSmtp is created and disposed on every call, so anything needed afterwards
            ' is read before End Using.
            Using SmtpObj As New NSDSmtp
                Dim StrAryVal_Address As String() = Nothing
                Dim StrAryVal_DisPlayName As String() = Nothing

                If ClsPrv_TcpResultInfo Is Nothing Then
                    ClsPrv_TcpResultInfo = New NSDSmtp_TcpResultInfo
                End If
                SmtpObj.SetMailerName(StrPrv_X_Mailer)

                '       ServerInfo 
                With ClsPrv_ServerInfo
                    .Host = StrVal_SmtpServer
                    .Port = IntVal_PortNo
                    ' Account authentication is always selected, and SetAccountInfo below always
                    ' receives the given name and password, even when they are Nothing.
                    .AttestationType = MAIL_ATTESTATION_TYPE.Attestation_Account
                    .SSL = BlnVal_SSL
                    .STARTTLS = BlnVal_STARTTLS
                End With
                SmtpObj.SetServerInfo(ClsPrv_ServerInfo)

                '       Send Info
                With ClsPrv_SendInfo
                    .Subject = StrVal_Subject
                    .Body = StrVal_Text
                    .SendStyle = IntVal_SendStyle
                End With
                SmtpObj.SetSendInfo(ClsPrv_SendInfo)

                SmtpObj.SetAccountInfo(StrVal_AccountName, StrVal_PassWord)

                '       From Address
                StrAryVal_Address = Nothing
                StrAryVal_DisPlayName = Nothing
                ' Clearing both arrays first means a split that yields no address leaves them
                ' Nothing, and From and Sender are then left unset.
                Call SmtpObj.GetDivisionAddress(StrVal_FromAddress, StrAryVal_Address, StrAryVal_DisPlayName)
                If StrAryVal_Address Is Nothing = False Then
                    ' Only the first address and display name are used, as both From and Sender.
                    ' Any further addresses in StrVal_FromAddress are ignored, and the
                    ' display-name array must have at least as many entries as the address array.
                    Call SmtpObj.SetFromAddress(StrAryVal_Address(0), StrAryVal_DisPlayName(0))
                    Call SmtpObj.SetSenderAddress(StrAryVal_Address(0), StrAryVal_DisPlayName(0))
                End If

                '       ToAddress, CcAddress, BccAddress
                For IntEnm_To_Cc_Bcc As MAIL_SMTP_RECIPIENTTYPE = MAIL_SMTP_RECIPIENTTYPE.SmtpTo To MAIL_SMTP_RECIPIENTTYPE.SmtpBcc
                    Dim StrLoc_RcptAddress As String = Nothing
                    'SmtpTo, SmtpCc, SmtpBCc
                    Select Case IntEnm_To_Cc_Bcc
                        Case MAIL_SMTP_RECIPIENTTYPE.SmtpTo
                            StrLoc_RcptAddress = StrVal_ToAddress
                        Case MAIL_SMTP_RECIPIENTTYPE.SmtpCc
                            StrLoc_RcptAddress = StrVal_CcAddress
                        Case MAIL_SMTP_RECIPIENTTYPE.SmtpBcc
                            StrLoc_RcptAddress = StrVal_BCcAddress
                    End Select
                    ' Only Nothing skips a recipient type; an empty string is still split and
                    ' passed to SetAddress.
                    If StrLoc_RcptAddress Is Nothing = False Then
                        ' Reuses the arrays from the From step. The SetAddress call receives
                        ' whatever GetDivisionAddress leaves in them.
                        Call SmtpObj.GetDivisionAddress(StrLoc_RcptAddress, StrAryVal_Address, StrAryVal_DisPlayName)
                        Call SmtpObj.SetAddress(StrAryVal_Address, StrAryVal_DisPlayName, IntEnm_To_Cc_Bcc)
                    End If
                Next

                Call SmtpObj.SetAttachment(StrVal_AttachmentFile)

                ResultBO = SmtpObj.SendMail(True)

                '       Error No,Error Msg
                IntPrv_ErrNo = SmtpObj.GetSendErrNo()
                StrPrv_ErrMsg = SmtpObj.GetSendErrMsg()

                ' The result info is refreshed only for TcpClient sends. After an SmtpClient send,
                ' GetTcpResultInfo returns whatever an earlier call left.
                Select Case ClsPrv_SendInfo.SendStyle
                    Case MAIL_SEND_STYLE.SmtpClient

                    Case MAIL_SEND_STYLE.TcpClient
                        '           TcpClient Result Infomation
                        ClsPrv_TcpResultInfo = SmtpObj.GetTcpResultInfo()
                End Select
            End Using
        Catch ex As Exception
            IntPrv_ErrNo = MAIL_SEND_ERR.SendErr
            StrPrv_ErrMsg = ex.Message
        Finally

        End Try
        Return (ResultBO)
    End Function

    '----------------------------------------------------------------
    'Description:GetErrNo()
    '
    '
    '
    '----------------------------------------------------------------
    Public Function GetErrNo() As MAIL_SEND_ERR
        ' Returns NoErr before any send has reached the error read-back or thrown, and otherwise
        ' the value from the last send that did.
        Return (IntPrv_ErrNo)
    End Function

    '----------------------------------------------------------------
    'Description:GetErrMsg()
    '
    '
    '
    '----------------------------------------------------------------
    Public Function GetErrMsg() As String
        ' Nothing before the first send that reaches the error read-back or throws.
        Return (StrPrv_ErrMsg)
    End Function

    '----------------------------------------------------------------
    'Description:GetTcpResultInfo()
    '
    '
    '
    '----------------------------------------------------------------
    Public Function GetTcpResultInfo() As NSDSmtp_TcpResultInfo
        ' Nothing before the first send on this instance, and empty until a TcpClient-style send
        ' has completed.
        Return (ClsPrv_TcpResultInfo)
    End Function

#Region "MailerName"
    Public Property MailerName() As String
        Get
            Return (StrPrv_X_Mailer)
        End Get
        Set(ByVal value As String)
            StrPrv_X_Mailer = value
        End Set
    End Property
#End Region

End Class
