Imports System.Reflection

''' <summary>
''' Runs a dialog modally, the way its caller does, and drives it from a timer inside the modal
''' loop: one queued step per tick. Message boxes that open meanwhile are answered with MsgAnswer
''' and their text is kept in Messages.
''' </summary>
Friend Class ModalScript
    Public ReadOnly Messages As New List(Of String)
    Public MsgAnswer As DialogResult = DialogResult.Yes
    Private ReadOnly Steps As New Queue(Of Action)
    Private Failure As Exception = Nothing
    Private BlnDone As Boolean = False

    Public Sub Add(ByVal StepAction As Action)
        Steps.Enqueue(StepAction)
    End Sub

    Public Function Run(ByVal Frm As Form, Optional ByVal Owner As IWin32Window = Nothing) As DialogResult
        Call StartTimer()
        Dim Rtn As DialogResult = Frm.ShowDialog(Owner)
        BlnDone = True
        If Failure IsNot Nothing Then
            Throw New Exception("a step failed", Failure)
        End If
        Return Rtn
    End Function

    ''' <summary>
    ''' A timer does not tick again while its own Tick handler runs (a step may be blocked in a
    ''' nested dialog), so every tick hands over to a fresh timer first.
    ''' </summary>
    Private Sub StartTimer()
        Dim Tmr As New Timer With {.Interval = 150}
        AddHandler Tmr.Tick, AddressOf Tick
        Tmr.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, Timer).Stop()
        CType(sender, Timer).Dispose()
        Dim Forms As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        If Forms.Count = 0 OrElse BlnDone Then
            Return
        End If
        Call StartTimer()
        For Each Frm As Form In Forms
            Dim Fld As FieldInfo = Frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If Fld IsNot Nothing AndAlso Frm.Visible Then
                Messages.Add(CStr(Fld.GetValue(Frm)).TrimEnd("　"c))
                Frm.DialogResult = MsgAnswer
                Return
            End If
        Next
        If Steps.Count > 0 AndAlso Failure Is Nothing Then
            Try
                Steps.Dequeue()()
            Catch ex As Exception
                Failure = ex
            End Try
        Else
            ' A script that ran out of steps closes whatever is still open, so a test never hangs.
            Forms(Forms.Count - 1).Close()
        End If
    End Sub

    Public Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function
End Class

Public Class DialogTests
    Implements IDisposable
    Private ReadOnly StrDir As String = Path.Combine(Path.GetTempPath(), "dlg" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(StrDir, "Mail"))
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(StrDir, True)
    End Sub

    Private Shared Function ReadAccount(ByVal StrFile As String) As NSDSystemTable.NSDSTbl_Account
        Dim Acc As New NSDSystemTable.NSDSTbl_Account
        Using Inf As New NSDInfoFile
            Inf.FilePath = StrFile
            Inf.Cryptography = True
            Inf.ReadInfo(Acc, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)
        End Using
        Return Acc
    End Function

    ''' <summary>The account file as the program's start leaves it (SetInit_MailAccountInfo).</summary>
    Private Sub WriteDefaultAccount()
        Using Inf As New NSDInfoFile
            Inf.Cryptography = True
            Inf.WriteInfo(Path.Combine(StrDir, "Mail", "Account.NSD"), New NSDSystemTable.NSDSTbl_Account With {
                .PortNo = "587", .TimeOut = "60000", .TcpClientReceiveTimeout = "60000", .TcpClientSendTimeout = "60000",
                .SendStyle = "0", .SmtpClientAttestationType = "0", .SmtpClientSSL = "False", .SmtpClientSTARTTLS = "False",
                .TcpClientAttestationType = "0", .TcpClientSSL = "False", .TcpClientSTARTTLS = "False",
                .TcpClientReceiveBufferSize = "8192", .TcpClientSendBufferSize = "8192"}, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)
        End Using
    End Sub

    <Fact>
    Public Sub Account_SavesTheSixFieldsEncrypted()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "Account.NSD")
        Using Frm As New Account
            Frm.FileName = StrFile
            Dim Scr As New ModalScript
            Scr.Add(Sub()
                        Frm.Txt_UserName.Text = "山田 太郎"
                        Frm.Txt_UserAddress.Text = "taro@example.com"
                        Frm.Txt_SmtpServer.Text = "127.0.0.1"
                        Frm.Txt_Port.Text = "2525"
                        Frm.Txt_AccountName.Text = "taro"
                        Frm.Txt_Password.Text = "pa ss"
                        Frm.OK_Button.PerformClick()
                    End Sub)
            Assert.Equal(DialogResult.OK, Scr.Run(Frm))
            Assert.Empty(Scr.Messages)
        End Using
        Dim Acc As NSDSystemTable.NSDSTbl_Account = ReadAccount(StrFile)
        Assert.Equal({"山田 太郎", "taro@example.com", "127.0.0.1", "2525", "taro", "pa ss"},
                     {Acc.UserName, Acc.EMailAddress, Acc.MailServer, Acc.PortNo, Acc.AccountName, Acc.PassWord})
        Assert.DoesNotContain("taro@example.com", File.ReadAllText(StrFile))
    End Sub

    <Fact>
    Public Sub Account_RefusesMissingAndMalformedAddress()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "Account.NSD")
        Using Frm As New Account
            Frm.FileName = StrFile
            Dim Scr As New ModalScript
            Scr.Add(Sub()
                        Frm.Txt_UserName.Text = "a"
                        Frm.OK_Button.PerformClick()
                    End Sub)
            Scr.Add(Sub()
                        Frm.Txt_UserAddress.Text = "taro@example"
                        Frm.OK_Button.PerformClick()
                    End Sub)
            Scr.Add(Sub() Frm.Cancel_Button.PerformClick())
            Assert.Equal(DialogResult.Cancel, Scr.Run(Frm))
            Assert.Equal({"電子メールアドレスが入力されていません。", "電子メールアドレスが正しく入力されていません。"}, Scr.Messages)
        End Using
        Assert.False(File.Exists(StrFile))
    End Sub

    ''' <summary>
    ''' New, edit, up, delete in the address book, each saved at once; a fresh dialog on the same
    ''' file shows the result.
    ''' </summary>
    <Fact>
    Public Sub AddressBook_AddEditMoveDelete_AfterReopening()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "EAddress.NSD")
        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            Dim Scr As New ModalScript
            For Each Pair As String() In {({"一郎", "ichi@example.com"}), ({"二郎", "ji@example.com"}), ({"三郎", "sabu@example.com"})}
                Dim P As String() = Pair
                Scr.Add(Sub() Frm.Btn_Add.PerformClick())
                Scr.Add(Sub()
                            Dim Det As Dialog_AddressDetails = ModalScript.Open(Of Dialog_AddressDetails)()
                            Det.Txt_Name.Text = P(0)
                            Det.Txt_EMailAddress.Text = P(1)
                            Det.OK_Button.PerformClick()
                        End Sub)
            Next
            Scr.Add(Sub()
                        Frm.LV_Address.SelectedItems.Clear()
                        Frm.LV_Address.Items(0).Selected = True
                        Frm.Btn_Edit.PerformClick()
                    End Sub)
            Scr.Add(Sub()
                        Dim Det As Dialog_AddressDetails = ModalScript.Open(Of Dialog_AddressDetails)()
                        Det.Txt_Name.Text = "一郎X"
                        Det.OK_Button.PerformClick()
                    End Sub)
            Scr.Add(Sub()
                        Frm.LV_Address.SelectedItems.Clear()
                        Frm.LV_Address.Items(2).Selected = True
                        Frm.Btn_Up.PerformClick()
                    End Sub)
            Scr.Add(Sub()
                        Frm.LV_Address.SelectedItems.Clear()
                        Frm.LV_Address.Items(0).Selected = True
                        Frm.Btn_Delete.PerformClick()
                    End Sub)
            Scr.Add(Sub() Frm.Cancel_Button.PerformClick())
            Scr.Run(Frm)
            Assert.Equal({"「一郎X」を削除します。" & vbCrLf & "よろしいですか？"}, Scr.Messages)
        End Using
        Assert.True(File.Exists(StrFile & ".BK"))

        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            Dim Rows As New List(Of String)
            Dim Scr As New ModalScript
            Scr.Add(Sub()
                        For Each Itm As ListViewItem In Frm.LV_Address.Items
                            Rows.Add(String.Join("|", Itm.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text)))
                        Next
                        Frm.Cancel_Button.PerformClick()
                    End Sub)
            Scr.Run(Frm)
            Assert.Equal({"1|三郎|sabu@example.com", "2|二郎|ji@example.com"}, Rows)
        End Using
    End Sub

    <Fact>
    Public Sub AddressDetails_RefusesEmptyAndDuplicateAddress()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "EAddress.NSD")
        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            Dim Scr As New ModalScript
            Scr.Add(Sub() Frm.Btn_Add.PerformClick())
            Scr.Add(Sub()
                        Dim Det As Dialog_AddressDetails = ModalScript.Open(Of Dialog_AddressDetails)()
                        Det.Txt_EMailAddress.Text = "ichi@example.com"
                        Det.OK_Button.PerformClick()
                    End Sub)
            Scr.Add(Sub() Frm.Btn_Add.PerformClick())
            Scr.Add(Sub() ModalScript.Open(Of Dialog_AddressDetails)().OK_Button.PerformClick())
            Scr.Add(Sub()
                        Dim Det As Dialog_AddressDetails = ModalScript.Open(Of Dialog_AddressDetails)()
                        Det.Txt_EMailAddress.Text = "ICHI@example.com"
                        Det.OK_Button.PerformClick()
                    End Sub)
            Scr.Add(Sub() ModalScript.Open(Of Dialog_AddressDetails)().Cancel_Button.PerformClick())
            Scr.Add(Sub()
                        Assert.Equal(1, Frm.LV_Address.Items.Count)
                        Frm.Cancel_Button.PerformClick()
                    End Sub)
            Scr.Run(Frm)
            Assert.Equal({"メールアドレスを入力してください。", "既に、同一のメールアドレスが入力されています。"}, Scr.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' The date button of a date box opens the calendar at the box's date; OK writes the chosen
    ''' date back and counts as a change when the box is left.
    ''' </summary>
    <Fact>
    Public Sub DateBox_CalendarButtonWritesChosenDate()
        Using Host As New Form, Txt As New TextBox, Btn As New Button, Other As New TextBox, Box As New NSDTextBox
            Host.Controls.AddRange({Txt, Btn, Other})
            Box.MyParentForm = Host
            Box.SetTextBox = Txt
            Box.SetButton = Btn
            Box.SetDialogForm = New Dialog_Calender With {.MyParentForm = Host}
            Box.LostFocusDataChange = True
            Box.InputString = NSDTextBox.INPUT_STRING.DateNo
            Txt.Text = "2026/3/9"
            Dim Scr As New ModalScript
            Scr.Add(Sub()
                        Txt.Focus()
                        Other.Focus()
                        Btn.PerformClick()
                    End Sub)
            Scr.Add(Sub()
                        Dim Cal As Dialog_Calender = ModalScript.Open(Of Dialog_Calender)()
                        Assert.Equal(New Date(2026, 3, 9), Cal.Month_Calender.SelectionStart)
                        Cal.Month_Calender.SetDate(New Date(2026, 4, 1))
                        Cal.OK_Button.PerformClick()
                    End Sub)
            Scr.Add(Sub()
                        Other.Focus()
                        Host.Close()
                    End Sub)
            Scr.Run(Host)
            Assert.Equal("2026/04/01", Txt.Text)
            Assert.True(Box.GotLostTextChange)
        End Using
    End Sub

    ''' <summary>
    ''' Options as the menu opens them: OK re-reads the settings, sets the log switch and file and
    ''' writes the settings files, where a fresh read finds them.
    ''' </summary>
    <Fact>
    Public Sub Option_LogSettingsAreInTheSettingsFileAfterOk()
        Dim ClsKeep As ClsSystemMain.NSDPgInfo = Mdl_Common.ClsPub_PgInfo
        Dim StrKeepIni As String = Mdl_Common.StrPub_ProgramIniFileName
        Dim StrKeepSys As String = Mdl_Common.StrPub_SystemIniFileName
        Try
            Dim ClsPg As New ClsSystemMain.NSDPgInfo
            ClsPg.Str_SystemDataFolder = Path.Combine(StrDir, "data")
            ClsPg.Str_SystemClientDataFolder = Path.Combine(StrDir, "client")
            ClsPg.Str_SystemPrinterInfoFolder = Path.Combine(StrDir, "printer")
            Mdl_Common.StrPub_ProgramIniFileName = Path.Combine(StrDir, "user", "App.In2")
            Mdl_Common.StrPub_SystemIniFileName = "App.NSD"
            Mdl_SystemMain.WriteProgramIni(ClsPg, Mdl_Common.StrPub_ProgramIniFileName, Mdl_Common.StrPub_SystemIniFileName, False)
            Mdl_Common.ClsPub_PgInfo = ClsPg
            Dim StrLog As String = Path.Combine(StrDir, "送信.LOG")
            Using Frm As New Dialog_Option
                Dim Scr As New ModalScript
                Scr.Add(Sub()
                            Assert.False(Frm.Txt_Log.Enabled)
                            Frm.Chk_Log.Checked = True
                            Frm.Txt_Log.Text = StrLog
                            Frm.OK_Button.PerformClick()
                        End Sub)
                Assert.Equal(DialogResult.OK, Scr.Run(Frm))
            End Using
            Dim ClsRead As New ClsSystemMain.NSDPgInfo
            Mdl_SystemMain.ReadProgramIni(Mdl_Common.StrPub_ProgramIniFileName, Mdl_Common.StrPub_SystemIniFileName, ClsRead)
            Assert.True(ClsRead.Cls_SystemInfo.Bln_LogFileName)
            Assert.Equal(StrLog, ClsRead.Cls_SystemInfo.Str_LogFileName)
        Finally
            Mdl_Common.ClsPub_PgInfo = ClsKeep
            Mdl_Common.StrPub_ProgramIniFileName = StrKeepIni
            Mdl_Common.StrPub_SystemIniFileName = StrKeepSys
        End Try
    End Sub

    ''' <summary>
    ''' The body editor hands back its text trimmed at the end; the line-colour dialog opens on the
    ''' current colour and hands back the chosen one.
    ''' </summary>
    <Fact>
    Public Sub MemoAndLineColour_HandBackTheirResult()
        Using Frm As New Dialog_Memo With {.Title = "本文", .MemoText = "本文です"}
            Dim Scr As New ModalScript
            Scr.Add(Sub()
                        Assert.Equal("本文", Frm.Text)
                        Frm.Txt_Memo.AppendText("。" & vbCrLf & "  ")
                        Frm.OK_Button.PerformClick()
                    End Sub)
            Assert.Equal(DialogResult.OK, Scr.Run(Frm))
            Assert.Equal("本文です。", Frm.MemoText)
        End Using
        Using Frm As New Dialog_HelpListColor With {.SelectStrColor = "LightBlue"}
            Dim Scr As New ModalScript
            Scr.Add(Sub()
                        Assert.Equal("LightBlue", Frm.Cmb_ListColor.Text)
                        Frm.Cmb_ListColor.SelectedItem = Frm.Cmb_ListColor.Items.Cast(Of Object)().First(Function(o) o.ToString() = "Red")
                        Frm.OK_Button.PerformClick()
                    End Sub)
            Assert.Equal(DialogResult.OK, Scr.Run(Frm))
            Assert.Equal("Red", Frm.SelectStrColor)
            Assert.Equal(Color.Red.ToArgb(), Frm.SelectColor.ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' 送信テスト: after the confirmation the account is saved and a test mail goes to the
    ''' account's own address through the SMTP server given in the dialog.
    ''' </summary>
    <Fact>
    Public Sub Account_SendTest_ArrivesAtOwnAddress()
        Dim Lsn As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Lsn.Start()
        Dim IntPort As Integer = CType(Lsn.LocalEndpoint, Net.IPEndPoint).Port
        Lsn.Stop()
        Dim StrBox As String = Path.Combine(StrDir, "box")
        Using Srv As Process = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" & IntPort & " -c aiosmtpd.handlers.Mailbox " & StrBox) With {.UseShellExecute = False})
            Try
                Threading.Thread.Sleep(1500)
                WriteDefaultAccount()
                Using Frm As New Account
                    Frm.FileName = Path.Combine(StrDir, "Mail", "Account.NSD")
                    Dim Scr As New ModalScript
                    Scr.Add(Sub()
                                Frm.Txt_UserName.Text = "テスト"
                                Frm.Txt_UserAddress.Text = "taro@example.com"
                                Frm.Txt_SmtpServer.Text = "127.0.0.1"
                                Frm.Txt_Port.Text = IntPort.ToString()
                                Frm.Txt_AccountName.Text = "taro"
                                Frm.Txt_Password.Text = "x"
                                Frm.Btn_SendTest.PerformClick()
                            End Sub)
                    Scr.Run(Frm)
                    Assert.Equal("テストメールを送信しました。", Scr.Messages.Last())
                End Using
                Dim StrMail As String = File.ReadAllText(Directory.GetFiles(Path.Combine(StrBox, "new")).Single())
                Assert.Contains("X-RcptTo: taro@example.com", StrMail)
                Assert.Equal("127.0.0.1", ReadAccount(Path.Combine(StrDir, "Mail", "Account.NSD")).MailServer)
            Finally
                Srv.Kill()
                Srv.WaitForExit(5000)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The number input pads the typed number to the table's length on leaving the box, refuses
    ''' a number the record store already has and hands back a free one.
    ''' </summary>
    <Fact>
    Public Sub InputCode_PadsAndRefusesTakenNumber()
        Dim ClsKeep As ClsSystemMain.NSDPgInfo = Mdl_Common.ClsPub_PgInfo
        Mdl_Common.ClsPub_Table = New NSDSystemTable
        Try
            Using ClsInit As New Cls_Main_Init
                Assert.True(ClsInit.InitDataFileInfo(Path.Combine(StrDir, "data"), Path.Combine(StrDir, "client"), Cls_Main_Init.NSD_Program_Style.PG_DataWrite))
            End Using
            Dim Info As NSDDataFile.NSD_DataFileInfo = ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo)
            Assert.True(ClsPub_DataFile.Write_DataFile(New Object() {New NSDSystemTable.NSDTbl_MessageInfo With {.Str_No = "00001", .Int_UseKind = 10}},
                                                       {0}, {Info.FileNo}, {0L}, Nothing))
            Dim IntTable As Integer = NSDSystemTable.TableNo.Tbl_MessageInfo
            Mdl_Common.ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo
            With Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo
                .Bln_MasterTable_MasterCountNo = New Boolean(IntTable) {}
                .Int_MasterTable_MasterCountNo = New Integer(IntTable) {}
                .Bln_MasterTable_MasterCountNo(IntTable) = True
                .Int_MasterTable_MasterCountNo(IntTable) = 5
            End With
            Using Frm As New Dialog_InputCode With {.TitleName = "スケジュール№", .TableNo = IntTable, .FileInfo = Info}
                Dim Scr As New ModalScript
                For Each StrNo As String In {"1", "2"}
                    Dim S As String = StrNo
                    Scr.Add(Sub()
                                Frm.Txt_Code.Focus()
                                Frm.Txt_Code.Text = S
                                Frm.OK_Button.Focus()
                                Frm.OK_Button.PerformClick()
                            End Sub)
                Next
                Assert.Equal(DialogResult.OK, Scr.Run(Frm))
                Assert.Equal({"既に同一内容のスケジュール№が存在します。"}, Scr.Messages)
                Assert.Equal("00002", Frm.CodeNo)
            End Using
        Finally
            Mdl_Common.ClsPub_PgInfo = ClsKeep
            ClsPub_DataFile.Dispose()
            ClsPub_DataFile = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' 詳細 in the account dialog: the server settings are written to the same account file.
    ''' </summary>
    <Fact>
    Public Sub AccountDetails_ServerSettingsSavedToTheAccountFile()
        WriteDefaultAccount()
        Using Frm As New Account
            Frm.FileName = Path.Combine(StrDir, "Mail", "Account.NSD")
            Dim Scr As New ModalScript
            Scr.Add(Sub() Frm.Btn_Details.PerformClick())
            Scr.Add(Sub()
                        Dim Srv As Account_Server = ModalScript.Open(Of Account_Server)()
                        Srv.Txt_TimeOut.Text = "30"
                        Srv.Chk_SSL.Checked = True
                        Srv.OK_Button.PerformClick()
                    End Sub)
            Scr.Add(Sub() Frm.Cancel_Button.PerformClick())
            Scr.Run(Frm)
        End Using
        Dim Acc As NSDSystemTable.NSDSTbl_Account = ReadAccount(Path.Combine(StrDir, "Mail", "Account.NSD"))
        Assert.Equal({"30000", "30000", "True", "587"}, {Acc.TimeOut, Acc.TcpClientSendTimeout, CStr(Acc.TcpClientSSL), Acc.PortNo})
    End Sub
End Class
