Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>Helpers the test classes share.</summary>
Friend Module TestSupport

    Public Function NewTempFolder() As String
        Dim StrDir As String = Path.Combine(Path.GetTempPath(), "AldaVelTest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(StrDir)
        Return StrDir
    End Function

    ''' <summary>
    ''' The record store as the programs set it up (Cls_Main_Init.InitDataFileInfo) on the given
    ''' folders; returns the schedule table's info. (Throws rather than asserts: DDSenderStore
    ''' calls it in another AppDomain.)
    ''' </summary>
    Public Function OpenStore(ByVal DataFolder As String, ByVal ClientFolder As String) As NSDDataFile.NSD_DataFileInfo
        ClsPub_Table = New NSDSystemTable
        Using ClsInit As New Cls_Main_Init
            Check(ClsInit.InitDataFileInfo(DataFolder, ClientFolder, Cls_Main_Init.NSD_Program_Style.PG_DataWrite))
        End Using
        Return ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo)
    End Function

    ''' <summary>Writes one schedule; a new one (Id 0) gets its record number back in Id.</summary>
    Public Function WriteRecord(ByVal Info As NSDDataFile.NSD_DataFileInfo, ByVal Data As Object, ByRef Id As Long, Optional ByVal ChangeCount As Integer = 0) As Boolean
        Dim Ids() As Long = {Id}
        WriteRecord = ClsPub_DataFile.Write_DataFile(New Object() {Data}, New Integer() {ChangeCount}, New NSDDataFile.NSD_FILE_NO() {Info.FileNo}, Ids, Nothing)
        Id = Ids(0)
    End Function

    Public Function ReadRecord(ByVal Info As NSDDataFile.NSD_DataFileInfo, ByVal Id As Long) As NSDSystemTable.NSDTbl_MessageInfo
        Dim Obj As Object = Nothing
        Check(ClsPub_DataFile.Read_DataFile(Obj, 0, Info.FileNo, Id, Nothing))
        Return CType(Obj, NSDSystemTable.NSDTbl_MessageInfo)
    End Function

    ''' <summary>
    ''' Refuses to go on unless the program's settings and data folders lie in the temporary folder
    ''' (build-and-test.sh gives the suite a temporary HOME): the tests never touch the user's own.
    ''' </summary>
    Public Sub RequireTemporaryHome()
        For Each Folder As String In {GetMySystemFolder(), GetSystemServerDataFolder(), GetSystemClientDataFolder()}
            If Not Path.GetFullPath(Folder).StartsWith(Path.GetTempPath()) Then Throw New InvalidOperationException("run the tests with HOME in a temporary folder, as build-and-test.sh does: " & Folder)
        Next
    End Sub

    Public Sub Check(ByVal BlnVal As Boolean)
        If Not BlnVal Then Throw New InvalidOperationException("the program's call failed")
    End Sub

    Public Sub WriteAccount(ByVal StrFile As String, ByVal Acc As NSDSystemTable.NSDSTbl_Account)
        Using Inf As New NSDInfoFile
            Inf.Cryptography = True
            Check(Inf.WriteInfo(StrFile, Acc, GetType(NSDSystemTable.NSDSTbl_Account), Nothing))
        End Using
    End Sub

    Public Function ReadAccount(ByVal StrFile As String) As NSDSystemTable.NSDSTbl_Account
        Dim Acc As New NSDSystemTable.NSDSTbl_Account
        Using Inf As New NSDInfoFile
            Inf.FilePath = StrFile
            Inf.Cryptography = True
            Inf.ReadInfo(Acc, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)
        End Using
        Return Acc
    End Function

    ''' <summary>
    ''' Runs a user step; each modal window that opens meanwhile (nested ones too) is handed to
    ''' Answer, from a timer ticking inside its modal loop, and closed with the result Answer
    ''' returns (None: Answer closed it). Without Answer, message boxes are answered Yes and other
    ''' windows Cancel. Returns the text of each message box or the type name of each other window.
    ''' A failure inside Answer cancels that window and is thrown once the step has ended.
    ''' </summary>
    Public Function Run(ByVal Act As Action, Optional ByVal Answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Busy As New HashSet(Of Form)
        Dim Timers As New List(Of Timer)
        Dim Failure As Exception = Nothing
        Dim Arm As Action = Nothing
        Arm = Sub()
                  Dim T As New Timer With {.Interval = 30}
                  Timers.Add(T)
                  AddHandler T.Tick, Sub()
                                         Dim Dlg = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(X) X.Modal AndAlso X.Visible AndAlso Not Busy.Contains(X))
                                         If Dlg Is Nothing Then Exit Sub
                                         ' A tick does not come again while its handler runs: the next timer waits for nested windows.
                                         Busy.Add(Dlg) : T.Stop() : Arm()
                                         Dim Fld = Dlg.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         Seen.Add(If(Fld Is Nothing, Dlg.GetType().Name, CStr(Fld.GetValue(Dlg)).TrimEnd("　"c)))
                                         Dim R As DialogResult = If(Fld Is Nothing, DialogResult.Cancel, DialogResult.Yes)
                                         Try
                                             If Answer IsNot Nothing Then R = Answer(Dlg)
                                         Catch ex As Exception
                                             If Failure Is Nothing Then Failure = ex
                                             R = DialogResult.Cancel
                                         End Try
                                         If R <> DialogResult.None AndAlso Not Dlg.IsDisposed Then Dlg.DialogResult = R
                                     End Sub
                  T.Start()
              End Sub
        Arm()
        Try
            Act()
            Application.DoEvents()
        Finally
            Timers.ForEach(Sub(X) X.Dispose())
        End Try
        If Failure IsNot Nothing Then Throw New Exception("answering a modal window failed", Failure)
        Return Seen
    End Function

    Public Function IsMsg(ByVal D As Form) As Boolean
        Return D.GetType().Name = "MessageBoxForm"
    End Function

    Public Function Ctl(Of T As Control)(ByVal Frm As Form, ByVal Name As String) As T
        Return CType(Frm.Controls.Find(Name, True)(0), T)
    End Function

    Public Function Click(ByVal Frm As Form, ByVal Name As String) As DialogResult
        Ctl(Of Button)(Frm, Name).PerformClick()
        Return DialogResult.None
    End Function

    Public Function FreePort() As Integer
        Dim L As New TcpListener(IPAddress.Loopback, 0)
        L.Start()
        FreePort = CType(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
    End Function
End Module

''' <summary>
''' A temporary data folder the settings point at (client data in its Client folder); the
''' program's module state is kept and put back, and the record store closed, on Dispose.
''' </summary>
Friend Class TempData
    Implements IDisposable

    Public ReadOnly Folder As String = NewTempFolder()
    Private ReadOnly KeepPgInfo As ClsSystemMain.NSDPgInfo = ClsPub_PgInfo
    Private ReadOnly KeepTable As NSDSystemTable = ClsPub_Table
    Private ReadOnly KeepTableWrite As NSDSystemTableWrite = ClsPub_SystemTableWrite

    Public Sub New()
        ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo With {.Str_SystemDataFolder = Folder, .Str_SystemClientDataFolder = Path.Combine(Folder, "Client")}
        ClsPub_SystemTableWrite = Nothing
    End Sub

    Public Function OpenStore() As NSDDataFile.NSD_DataFileInfo
        Return TestSupport.OpenStore(Folder, Path.Combine(Folder, "Client"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If ClsPub_DataFile IsNot Nothing Then ClsPub_DataFile.Dispose()
        ClsPub_DataFile = Nothing
        ClsPub_PgInfo = KeepPgInfo : ClsPub_Table = KeepTable : ClsPub_SystemTableWrite = KeepTableWrite
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' aiosmtpd on 127.0.0.1 at a free port (STARTTLS with a self-signed certificate if asked),
''' storing the mails it takes. Its handler refuses RCPT for nobody@... and takes user/s3cret
''' by PLAIN, LOGIN, CRAM-MD5 and NTLMv2 (aiosmtpd offers AUTH only after STARTTLS).
''' </summary>
Friend Class SmtpPeer
    Implements IDisposable

    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly Dir As String = NewTempFolder()
    Private ReadOnly Server As Process

    Public Sub New(Optional ByVal Tls As Boolean = False)
        File.WriteAllText(Path.Combine(Dir, "smtptest_box.py"),
            "import base64, hmac, os, struct" & vbLf &
            "from aiosmtpd.handlers import Mailbox" & vbLf &
            "from aiosmtpd.smtp import AuthResult" & vbLf &
            "U, P, CH = b'user', b's3cret', b'<1896.697170952@127.0.0.1>'" & vbLf &
            "NT = bytes.fromhex('d4c619cb16d4632b275658316a7e657e')  # MD4 of s3cret in UTF-16LE" & vbLf &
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
            "    async def auth_NTLM(self, server, args):" & vbLf &
            "        ch, ti = os.urandom(8), b'\x02\x00\x0c\x00' + 'DOMAIN'.encode('utf-16le') + bytes(4)" & vbLf &
            "        await server.challenge_auth('')" & vbLf &
            "        t3 = await server.challenge_auth(struct.pack('<8sIHHII8s8sHHI', b'NTLMSSP', 2, 0, 0, 48, 0x88205, ch, bytes(8), len(ti), len(ti), 48) + ti)" & vbLf &
            "        f = lambda o: t3[struct.unpack_from('<I', t3, o + 4)[0]:][:struct.unpack_from('<H', t3, o)[0]]" & vbLf &
            "        k = hmac.new(NT, (f(36).decode('utf-16le').upper() + f(28).decode('utf-16le')).encode('utf-16le'), 'md5').digest()" & vbLf &
            "        return AuthResult(success=f(36) == U.decode().encode('utf-16le') and f(20)[:16] == hmac.new(k, ch + f(20)[16:], 'md5').digest() and ti in f(20), handled=False)" & vbLf &
            "    async def handle_RCPT(self, server, session, envelope, address, rcpt_options):" & vbLf &
            "        if address.startswith('nobody@'):" & vbLf &
            "            return '550 5.1.1 No such user'" & vbLf &
            "        envelope.rcpt_tos.append(address)" & vbLf &
            "        return '250 OK'" & vbLf)
        Dim Opt As String = ""
        If Tls Then
            Start("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout key.pem -out cert.pem -days 1 -subj /CN=127.0.0.1 -addext subjectAltName=IP:127.0.0.1").WaitForExit(30000)
            Opt = " --tlscert cert.pem --tlskey key.pem"
        End If
        Server = Start("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" & Port & Opt & " -c smtptest_box.Box " & Path.Combine(Dir, "mail"))
        For i As Integer = 1 To 100
            Try
                Using C As New TcpClient("127.0.0.1", Port)
                    Exit Sub
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("aiosmtpd did not start")
    End Sub

    Private Function Start(ByVal StrFile As String, ByVal StrArgs As String) As Process
        Dim Psi As New ProcessStartInfo(StrFile, StrArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True,
            .StandardOutputEncoding = Text.Encoding.UTF8, .WorkingDirectory = Dir}
        Psi.EnvironmentVariables("PYTHONPATH") = Dir
        Psi.EnvironmentVariables("PYTHONIOENCODING") = "utf-8"
        Return Process.Start(Psi)
    End Function

    ''' <summary>The stored mails decoded by Python: header lines, then "BODY:" and the text.</summary>
    Public Function Mails() As List(Of String)
        File.WriteAllText(Path.Combine(Dir, "read.py"),
            "import sys,mailbox,email,email.policy" & vbLf &
            "for k in mailbox.Maildir(sys.argv[1], factory=None).keys():" & vbLf &
            "  m = email.message_from_bytes(mailbox.Maildir(sys.argv[1], factory=None).get_bytes(k), policy=email.policy.default)" & vbLf &
            "  print('\n'.join(h + ': ' + str(m[h]) for h in ('Subject','From','Sender','To','Cc','Bcc','X-Mailer','X-RcptTo')))" & vbLf &
            "  print('BODY:' + m.get_body().get_content().replace('\r\n','\n').replace('\n','|') + '\x00')")
        Dim P As Process = Start("/usr/bin/python3", "read.py " & Path.Combine(Dir, "mail"))
        Dim StrOut As String = P.StandardOutput.ReadToEnd()
        P.WaitForExit()
        Return StrOut.Split({ChrW(0)}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try : Server.Kill() : Server.WaitForExit(5000) : Catch : End Try
        Try : Directory.Delete(Dir, True) : Catch : End Try
    End Sub
End Class
