Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' DDSender started as a user starts it, on settings, schedules and an account that AldaVel's own
''' code wrote, with aiosmtpd on 127.0.0.1 as the mail server.
''' </summary>
Public Class DDSenderTests

    Private Shared ReadOnly StrCls_Exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../002_DDSender/src/bin/Debug/net48/DDSender.exe"))

    <Fact>
    Public Sub SendsTheDueSchedulesOnceAndLogs()
        Dim Home As String = NewHome()
        Dim Port As Integer
        Using Smtp As Process = StartSmtp(Home, Port)
            Dim In2 As String = FirstStart(Home, Nothing)
            Dim Store As DDSenderStore = Nothing
            Dim Dom As AppDomain = OpenStore(Store)
            Try
                Dim Today As Date = Now.Date
                Dim LogFile As String = Path.Combine(Home, "log", "DDSender.LOG")
                Dim Ids() As Long = Store.Write(In2, LogFile, Port,
                    "1,10," & Ymd(Today.AddDays(-2)), "2,10," & Ymd(Today), "3,30," & Ymd(Today.AddDays(-1)), "4,10," & Ymd(Today.AddMonths(1)))

                Dim StrStart As String = Now.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture)
                RunDD(Home, Nothing)
                Dim StrEnd As String = Now.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture)
                Assert.Equal(2, MailCount(Home))
                Dim Log1 As String = File.ReadAllText(LogFile, Text.Encoding.Default)
                Assert.Contains("スケジュール№:1 送信しました。", Log1)
                Assert.Contains("スケジュール№:2 送信しました。", Log1)
                Assert.Equal(2, Log1.Split({"送信しました。"}, StringSplitOptions.None).Length - 1)
                Dim Recs() As String = Store.Read(In2, Ids)
                For Each Rec As String In Recs.Take(2)
                    Dim Parts() As String = Rec.Split("|"c)
                    Assert.InRange(Parts(1), StrStart, StrEnd)
                    Assert.True(String.CompareOrdinal(Parts(2), Ymd(Today)) > 0, Rec)
                Next
                Assert.Equal("3|9999/99/99|" & Ymd(Today.AddDays(-1)), Recs(2))
                Assert.Equal("4|9999/99/99|" & Ymd(Today.AddMonths(1)), Recs(3))

                ' The same day again: nothing is due, and the log was written today, so no "no schedule" note.
                RunDD(Home, Nothing)
                Assert.Equal(2, MailCount(Home))
                Assert.Equal(Log1, File.ReadAllText(LogFile, Text.Encoding.Default))

                ' A due schedule, but no account file.
                Store.Write(In2, Nothing, 0, "5,10," & Ymd(Today))
                File.Delete(Store.AccountFile(In2))
                RunDD(Home, Nothing)
                Assert.Equal(2, MailCount(Home))
                Assert.Contains("電子メールアカウントが設定されていません。", File.ReadAllText(LogFile, Text.Encoding.Default).Substring(Log1.Length))
            Finally
                AppDomain.Unload(Dom)
                Smtp.Kill() : Smtp.WaitForExit()
                Directory.Delete(Home, True)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' JOBS S2: monthly deadline on the 31st, clamped to 30 November, reminder 60 days before;
    ''' the first reminder after today falls in the next year, 2024/12/02. (With the slip the retries
    ''' stayed in 2024 until the date overflowed, and the next send day was left as it was.)
    ''' </summary>
    <Fact>
    Public Sub MonthlyReminderCrossingNewYearEnds()
        Dim Home As String = NewHome()
        Dim Port As Integer
        Const StrNow As String = "2024-11-05 09:00:00"
        Using Smtp As Process = StartSmtp(Home, Port)
            Dim In2 As String = FirstStart(Home, StrNow)
            Dim Store As DDSenderStore = Nothing
            Dim Dom As AppDomain = OpenStore(Store)
            Try
                Dim Ids() As Long = Store.Write(In2, Path.Combine(Home, "DD.LOG"), Port, "1,10,2024/11/01,31,60")
                RunDD(Home, StrNow)
                Assert.Equal(1, MailCount(Home))
                Assert.Equal("1|2024/11/05 09:00|2024/12/02", Store.Read(In2, Ids)(0))
            Finally
                AppDomain.Unload(Dom)
                Smtp.Kill() : Smtp.WaitForExit()
                Directory.Delete(Home, True)
            End Try
        End Using
    End Sub

    Private Shared Function Ymd(ByVal DtmVal As Date) As String
        Return DtmVal.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function NewHome() As String
        Dim Home As String = Path.Combine(Path.GetTempPath(), "dd-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Home)
        Return Home
    End Function

    ''' <summary>Runs DDSender once on an empty home and returns the program settings file it wrote.</summary>
    Private Shared Function FirstStart(ByVal Home As String, ByVal StrFakeNow As String) As String
        RunDD(Home, StrFakeNow)
        Return Directory.GetFiles(Home, "*.In2", SearchOption.AllDirectories).Single()
    End Function

    ''' <summary>The start command, with HOME at the prepared folder (and the clock set when given).</summary>
    Private Shared Sub RunDD(ByVal Home As String, ByVal StrFakeNow As String)
        Dim Psi As New ProcessStartInfo("mono", """" & StrCls_Exe & """") With {.UseShellExecute = False}
        If StrFakeNow IsNot Nothing Then
            Psi = New ProcessStartInfo("faketime", "-f ""@" & StrFakeNow & """ mono """ & StrCls_Exe & """") With {.UseShellExecute = False}
        End If
        Psi.EnvironmentVariables("HOME") = Home
        Psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Psi.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        Psi.EnvironmentVariables.Remove("XDG_DATA_HOME")
        Using P As Process = Process.Start(Psi)
            If Not P.WaitForExit(90000) Then
                P.Kill()
                Assert.True(False, "DDSender did not end")
            End If
        End Using
    End Sub

    Private Shared Function StartSmtp(ByVal Home As String, ByRef Port As Integer) As Process
        Dim L As New TcpListener(IPAddress.Loopback, 0)
        L.Start() : Port = CType(L.LocalEndpoint, IPEndPoint).Port : L.Stop()
        Dim P As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3",
            "-m aiosmtpd -n -l 127.0.0.1:" & Port & " -c aiosmtpd.handlers.Mailbox " & Path.Combine(Home, "mail")) With {.UseShellExecute = False})
        For IntTry As Integer = 1 To 100
            Try
                Using C As New TcpClient("127.0.0.1", Port)
                    Return P
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return P
    End Function

    Private Shared Function MailCount(ByVal Home As String) As Integer
        Dim Folder As String = Path.Combine(Home, "mail", "new")
        Return If(Directory.Exists(Folder), Directory.GetFiles(Folder).Length, 0)
    End Function

    ''' <summary>AldaVel's module state lives per AppDomain, so the store gets one of its own.</summary>
    Private Shared Function OpenStore(ByRef Store As DDSenderStore) As AppDomain
        Dim Dom As AppDomain = AppDomain.CreateDomain("DDSenderStore", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Store = CType(Dom.CreateInstanceAndUnwrap(GetType(DDSenderStore).Assembly.FullName, GetType(DDSenderStore).FullName), DDSenderStore)
        Return Dom
    End Function
End Class

''' <summary>Writes and reads DDSender's settings, schedules and account through AldaVel's code.</summary>
Public Class DDSenderStore
    Inherits MarshalByRefObject

    Private Function Open(ByVal In2 As String) As NSDDataFile.NSD_DataFileInfo
        StrPub_ProgramIniFileName = In2
        StrPub_SystemIniFileName = CstClsStr_SystemName & ".NSD"
        ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, ClsPub_PgInfo)
        ClsPub_Table = New NSDSystemTable
        Using ClsInit As New Cls_Main_Init
            ClsInit.InitDataFileInfo(ClsPub_PgInfo.Str_SystemDataFolder, ClsPub_PgInfo.Str_SystemClientDataFolder, Cls_Main_Init.NSD_Program_Style.PG_DataWrite)
        End Using
        Return ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo)
    End Function

    ''' <summary>
    ''' Turns the log on (LogFile), writes the account for 127.0.0.1:Port (Port > 0) and adds
    ''' schedules "No,UseKind,NextSendYMD[,Day,DaysBefore]" (monthly deadline); returns their record numbers.
    ''' </summary>
    Public Function Write(ByVal In2 As String, ByVal LogFile As String, ByVal Port As Integer, ByVal ParamArray Schedules() As String) As Long()
        Dim Info As NSDDataFile.NSD_DataFileInfo = Open(In2)
        Try
            If LogFile IsNot Nothing Then
                ClsPub_PgInfo.Cls_SystemInfo.Bln_LogFileName = True
                ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName = LogFile
                WriteProgramIni(ClsPub_PgInfo, StrPub_ProgramIniFileName, StrPub_SystemIniFileName, False)
            End If
            If Port > 0 Then
                Dim Account As New NSDSystemTable.NSDSTbl_Account With {.UserName = "Sender", .EMailAddress = "sender@localhost", .MailServer = "127.0.0.1", .PortNo = Port.ToString(), .AccountName = "sender", .PassWord = "pass",
                    .TimeOut = "10000", .SendStyle = "0", .TcpClientAttestationType = "0", .TcpClientSSL = "False", .TcpClientSTARTTLS = "False"}
                Using Cls_InfoF As New NSDInfoFile
                    Cls_InfoF.Cryptography = True
                    Check(Cls_InfoF.WriteInfo(GetServerAccountInfoFileName(), Account, GetType(NSDSystemTable.NSDSTbl_Account), Nothing))
                End Using
            End If
            Dim Ids As New List(Of Long)
            For Each StrSchedule As String In Schedules
                Dim P() As String = (StrSchedule & ",15,3").Split(","c)
                Dim Msg As New NSDSystemTable.NSDTbl_MessageInfo With {.Str_No = P(0), .Int_UseKind = CInt(P(1)), .Str_Next_SenderYMD = P(2),
                    .Int_DeadlineStyle = 2, .Int_Day02_Day = CInt(P(3)), .Bln_SenderDay01 = True, .Int_SenderDay01 = CInt(P(4)),
                    .Str_Subject = "Schedule " & P(0), .Str_Text = "Body" & vbCrLf & "of " & P(0), .Str_SenderAddress = "to" & P(0) & "@localhost"}
                Dim IdList() As Long = {0}
                Check(ClsPub_DataFile.Write_DataFile(New Object() {Msg}, New Integer() {0}, New NSDDataFile.NSD_FILE_NO() {Info.FileNo}, IdList, Nothing))
                Ids.Add(IdList(0))
            Next
            Return Ids.ToArray()
        Finally
            ClsPub_DataFile.Dispose()
        End Try
    End Function

    ''' <summary>Each record as "No|Str_Before_SenderYMD|Str_Next_SenderYMD".</summary>
    Public Function Read(ByVal In2 As String, ByVal Ids() As Long) As String()
        Dim Info As NSDDataFile.NSD_DataFileInfo = Open(In2)
        Try
            Return Ids.Select(Function(Id)
                                  Dim Obj As Object = Nothing
                                  Check(ClsPub_DataFile.Read_DataFile(Obj, 0, Info.FileNo, Id, Nothing))
                                  Dim Msg As NSDSystemTable.NSDTbl_MessageInfo = Obj
                                  Return Msg.Str_No & "|" & Msg.Str_Before_SenderYMD & "|" & Msg.Str_Next_SenderYMD
                              End Function).ToArray()
        Finally
            ClsPub_DataFile.Dispose()
        End Try
    End Function

    ' Assert's exceptions do not cross AppDomains.
    Private Shared Sub Check(ByVal BlnVal As Boolean)
        If Not BlnVal Then Throw New InvalidOperationException("store call failed")
    End Sub

    Public Function AccountFile(ByVal In2 As String) As String
        ReadProgramIni(In2, CstClsStr_SystemName & ".NSD", ClsPub_PgInfo)
        Return GetServerAccountInfoFileName()
    End Function
End Class
