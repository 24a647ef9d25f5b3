''' <summary>
''' DDSender started as a user starts it, on settings, schedules and an account that AldaVel's own
''' code wrote, with aiosmtpd on 127.0.0.1 as the mail server.
''' </summary>
Public Class DDSenderTests

    ''' <summary>
    ''' Resolved five folders up from the test's base directory into the AldaVel build output and
    ''' made absolute, because the logon test below compares this exact path with the registry
    ''' value.
    ''' </summary>
    Private Shared ReadOnly StrCls_Exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../AldaVel/src/bin/Debug/net48/DDSender.exe"))

    <Fact>
    Public Sub SendsTheDueSchedulesOnceAndLogs()
        Prepared(Nothing, Sub(Home, In2, Store, Peer)
                              Dim Today As Date = Now.Date
                              Dim LogFile As String = Path.Combine(Home, "log", "DDSender.LOG")
                              ' Schedule 1 is two days overdue and 2 due today, both with use kind
                              ' 10; 3 has use kind 30 and 4 is a month ahead, and the asserts
                              ' below expect only 1 and 2 sent.
                              Dim Ids() As Long = Store.Write(In2, LogFile, Peer.Port,
                                  "1,10," & Ymd(Today.AddDays(-2)), "2,10," & Ymd(Today), "3,30," & Ymd(Today.AddDays(-1)), "4,10," & Ymd(Today.AddMonths(1)))

                              ' Minute-precision stamps taken around the run bracket the sent
                              ' records' before-send stamp; the fixed-width format keeps the
                              ' string comparison in date order.
                              Dim StrStart As String = Now.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture)
                              RunDD(Home, Nothing)
                              Dim StrEnd As String = Now.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture)
                              Assert.Equal(2, Peer.Mails().Count)
                              Dim Log1 As String = File.ReadAllText(LogFile, Text.Encoding.Default)
                              Assert.Contains("スケジュール№:1 送信しました。", Log1)
                              Assert.Contains("スケジュール№:2 送信しました。", Log1)
                              ' Splitting on the phrase gives one more piece than it occurs, so
                              ' minus one counts the sent lines: 3 pieces give 2.
                              Assert.Equal(2, Log1.Split({"送信しました。"}, StringSplitOptions.None).Length - 1)
                              Dim Recs() As String = Store.Read(In2, Ids)
                              For Each Rec As String In Recs.Take(2)
                                  Dim Parts() As String = Rec.Split("|"c)
                                  Assert.InRange(Parts(1), StrStart, StrEnd)
                                  ' After sending, each next send day has moved past today.
                                  Assert.True(String.CompareOrdinal(Parts(2), Ymd(Today)) > 0, Rec)
                              Next
                              ' An unsent record keeps the all-nines before-send value and its
                              ' next day unchanged.
                              Assert.Equal("3|9999/99/99|" & Ymd(Today.AddDays(-1)), Recs(2))
                              Assert.Equal("4|9999/99/99|" & Ymd(Today.AddMonths(1)), Recs(3))

                              ' The same day again: nothing is due, and the log was written today, so no "no schedule" note.
                              RunDD(Home, Nothing)
                              Assert.Equal(2, Peer.Mails().Count)
                              Assert.Equal(Log1, File.ReadAllText(LogFile, Text.Encoding.Default))

                              ' A due schedule, but the encrypted account file is damaged: read as no account.
                              Store.Write(In2, Nothing, 0, "5,10," & Ymd(Today))
                              Dim StrAccount As String = Store.AccountFile(In2)
                              Dim Bytes() As Byte = File.ReadAllBytes(StrAccount)
                              ' Inverting every bit of the last byte damages the encrypted account
                              ' file without changing its length.
                              Bytes(Bytes.Length - 1) = Bytes(Bytes.Length - 1) Xor CByte(&HFF)
                              File.WriteAllBytes(StrAccount, Bytes)
                              RunDD(Home, Nothing)
                              Assert.Equal(2, Peer.Mails().Count)
                              ' Only the text appended after the first run is searched.
                              Assert.Contains("電子メールアカウントが設定されていません。", File.ReadAllText(LogFile, Text.Encoding.Default).Substring(Log1.Length))
                          End Sub)
    End Sub

    ''' <summary>
    ''' Monthly deadline on the 31st, clamped to 30 November, reminder 60 days before: the first
    ''' reminder after today falls in the next year, 2024/12/02, and becomes the next send day.
    ''' </summary>
    <Fact>
    Public Sub MonthlyReminderCrossingNewYearEnds()
        Const StrNow As String = "2024-11-05 09:00:00"
        Prepared(StrNow, Sub(Home, In2, Store, Peer)
                             ' Day 31 and 60 days before are given, so Write's default padding is
                             ' not used.
                             Dim Ids() As Long = Store.Write(In2, Path.Combine(Home, "DD.LOG"), Peer.Port, "1,10,2024/11/01,31,60")
                             RunDD(Home, StrNow)
                             Assert.Equal(1, Peer.Mails().Count)
                             Assert.Equal("1|2024/11/05 09:00|2024/12/02", Store.Read(In2, Ids)(0))
                         End Sub)
    End Sub

    ''' <summary>
    ''' AldaVel started from the program folder registers DDSender.exe beside it to run at logon
    ''' (Mono keeps the registry under ~/.mono/registry, where the Run key exists once created).
    ''' </summary>
    <Fact>
    Public Sub AldaVelStartRegistersDDSenderToRunAtLogon()
        Dim Home As String = NewTempFolder()
        Dim RunKey As String = Path.Combine(Home, ".mono", "registry", "CurrentUser", "software", "microsoft", "windows", "currentversion", "run")
        Directory.CreateDirectory(RunKey)
        Try
            ' AldaVel.exe is started from the same folder as DDSender.exe, so the path it
            ' registers should equal StrCls_Exe.
            Using P As Process = Process.Start(StartInfo(Home, "mono", """" & Path.Combine(Path.GetDirectoryName(StrCls_Exe), "AldaVel.exe") & """"))
                Try
                    Dim StrValues As String = Path.Combine(RunKey, "values.xml")
                    ' Polls up to 600 times at 100 ms, about a minute in all.
                    For i As Integer = 1 To 600
                        ' The value is kept as element text in values.xml, hence the match between
                        ' '>' and '<'; Exit Sub still runs both Finally blocks, killing AldaVel
                        ' and deleting the home.
                        If File.Exists(StrValues) AndAlso File.ReadAllText(StrValues).Contains(">" & StrCls_Exe & "<") Then Exit Sub
                        Threading.Thread.Sleep(100)
                    Next
                    Assert.True(False, "no Run value: " & String.Join(" ", Directory.GetFiles(RunKey)))
                Finally
                    ' AldaVel is killed whether or not the value appeared, and the exit wait is
                    ' capped at 10 seconds before the folder is deleted.
                    P.Kill()
                    P.WaitForExit(10000)
                End Try
            End Using
        Finally
            Directory.Delete(Home, True)
        End Try
    End Sub

    ''' <summary>
    ''' A home where DDSender has run once (so its settings exist), an SMTP peer, and the store
    ''' opened in an AppDomain of its own (AldaVel's module state lives per AppDomain).
    ''' </summary>
    Private Shared Sub Prepared(ByVal StrFakeNow As String, ByVal Body As Action(Of String, String, DDSenderStore, SmtpPeer))
        Dim Home As String = NewTempFolder()
        ' The new domain reuses this domain's setup so it can load the test assembly, and the
        ' store's module-level settings set by DDSenderStore stay out of the test domain.
        Dim Dom As AppDomain = AppDomain.CreateDomain("DDSenderStore", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Using Peer As New SmtpPeer
                ' One run of DDSender writes its settings under the new home; Single then needs
                ' exactly one .In2 file and throws on none or several.
                RunDD(Home, StrFakeNow)
                Dim In2 As String = Directory.GetFiles(Home, "*.In2", SearchOption.AllDirectories).Single()
                ' DDSenderStore derives from MarshalByRefObject, so this returns a proxy and every
                ' Write, Read and AccountFile call runs inside the new domain.
                Body(Home, In2, CType(Dom.CreateInstanceAndUnwrap(GetType(DDSenderStore).Assembly.FullName, GetType(DDSenderStore).FullName), DDSenderStore), Peer)
            End Using
        Finally
            ' The domain is unloaded even when the body fails, before the home folder is deleted.
            AppDomain.Unload(Dom)
            Directory.Delete(Home, True)
        End Try
    End Sub

    Private Shared Function Ymd(ByVal DtmVal As Date) As String
        ' With the invariant culture the '/' in the format stays a slash, as the stored dates
        ' need.
        Return DtmVal.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function StartInfo(ByVal Home As String, ByVal StrFile As String, ByVal StrArgs As String) As ProcessStartInfo
        ' UseShellExecute has to be False for EnvironmentVariables to be applied to the child.
        StartInfo = New ProcessStartInfo(StrFile, StrArgs) With {.UseShellExecute = False}
        StartInfo.EnvironmentVariables("HOME") = Home
        ' MONO_IOMAP=all lets Mono map Windows-style paths and letter case; the XDG variables are
        ' removed so config and data folders follow HOME.
        StartInfo.EnvironmentVariables("MONO_IOMAP") = "all"
        StartInfo.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        StartInfo.EnvironmentVariables.Remove("XDG_DATA_HOME")
    End Function

    ''' <summary>The start command, with HOME at the prepared folder (and the clock set when given).</summary>
    Private Shared Sub RunDD(ByVal Home As String, ByVal StrFakeNow As String)
        Dim Psi As ProcessStartInfo = StartInfo(Home, "mono", """" & StrCls_Exe & """")
        If StrFakeNow IsNot Nothing Then
            ' With a fake time the same mono command is run under faketime with "-f @time", so
            ' DDSender sees that clock.
            Psi = StartInfo(Home, "faketime", "-f ""@" & StrFakeNow & """ mono """ & StrCls_Exe & """")
        End If
        Using P As Process = Process.Start(Psi)
            ' A run longer than 90 seconds is killed and fails the test.
            If Not P.WaitForExit(90000) Then
                P.Kill()
                Assert.True(False, "DDSender did not end")
            End If
        End Using
    End Sub
End Class

''' <summary>Writes and reads DDSender's settings, schedules and account through AldaVel's code.</summary>
Public Class DDSenderStore
    Inherits MarshalByRefObject

    Private Function Open(ByVal In2 As String) As NSDDataFile.NSD_DataFileInfo
        ' These module-level globals are what ReadProgramIni and the later store calls work from,
        ' which is why the store lives in its own AppDomain.
        StrPub_ProgramIniFileName = In2
        StrPub_SystemIniFileName = CstClsStr_SystemName & ".NSD"
        ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, ClsPub_PgInfo)
        Return OpenStore(ClsPub_PgInfo.Str_SystemDataFolder, ClsPub_PgInfo.Str_SystemClientDataFolder)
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
                ' Writes the settings back so DDSender reads the log setting on its next run.
                WriteProgramIni(ClsPub_PgInfo, StrPub_ProgramIniFileName, StrPub_SystemIniFileName, False)
            End If
            If Port > 0 Then
                Dim Account As New NSDSystemTable.NSDSTbl_Account With {.UserName = "Sender", .EMailAddress = "sender@localhost", .MailServer = "127.0.0.1", .PortNo = Port.ToString(), .AccountName = "sender", .PassWord = "pass",
                    .TimeOut = "10000", .SendStyle = "0", .TcpClientAttestationType = "0", .TcpClientSSL = "False", .TcpClientSTARTTLS = "False"}
                WriteAccount(GetServerAccountInfoFileName(), Account)
            End If
            Dim Ids As New List(Of Long)
            For Each StrSchedule As String In Schedules
                ' Appending ",15,3" supplies defaults: "2,10,Ymd" becomes five parts with Day 15
                ' and 3 days before, while a schedule that gives both keeps its own values and
                ' leaves the padding unused at parts 5 and 6.
                Dim P() As String = (StrSchedule & ",15,3").Split(","c)
                Dim Msg As New NSDSystemTable.NSDTbl_MessageInfo With {.Str_No = P(0), .Int_UseKind = CInt(P(1)), .Str_Next_SenderYMD = P(2),
                    .Int_DeadlineStyle = 2, .Int_Day02_Day = CInt(P(3)), .Bln_SenderDay01 = True, .Int_SenderDay01 = CInt(P(4)),
                    .Str_Subject = "Schedule " & P(0), .Str_Text = "Body" & vbCrLf & "of " & P(0), .Str_SenderAddress = "to" & P(0) & "@localhost"}
                Dim Id As Long = 0
                ' WriteRecord fills Id by reference, and Check stops the write of the remaining
                ' schedules when it reports failure.
                Check(WriteRecord(Info, Msg, Id))
                Ids.Add(Id)
            Next
            Return Ids.ToArray()
        Finally
            ' The data file is disposed in Finally even on failure, so each call opens it afresh
            ' through Open.
            ClsPub_DataFile.Dispose()
        End Try
    End Function

    ''' <summary>Each record as "No|Str_Before_SenderYMD|Str_Next_SenderYMD".</summary>
    Public Function Read(ByVal In2 As String, ByVal Ids() As Long) As String()
        Dim Info As NSDDataFile.NSD_DataFileInfo = Open(In2)
        Try
            ' One ReadRecord per record number, returned in the order of Ids.
            Return Ids.Select(Function(Id)
                                  Dim Msg As NSDSystemTable.NSDTbl_MessageInfo = ReadRecord(Info, Id)
                                  Return Msg.Str_No & "|" & Msg.Str_Before_SenderYMD & "|" & Msg.Str_Next_SenderYMD
                              End Function).ToArray()
        Finally
            ClsPub_DataFile.Dispose()
        End Try
    End Function

    Public Function AccountFile(ByVal In2 As String) As String
        ' Only the program settings are read to find the account file's path; the record store is
        ' not opened.
        ReadProgramIni(In2, CstClsStr_SystemName & ".NSD", ClsPub_PgInfo)
        Return GetServerAccountInfoFileName()
    End Function
End Class
