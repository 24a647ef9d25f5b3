''' <summary>
''' The dialogs' own rules, each dialog run modally the way its caller runs it and driven from the
''' modal loop (TestSupport.Run). Their jobs from the main window are in MainFormTests.
''' </summary>
Public Class DialogTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own temporary folder,
    ''' deleted in Dispose.
    ''' </summary>
    Private ReadOnly StrDir As String = NewTempFolder()

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(StrDir, "Mail"))
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub Account_RefusesMissingAndMalformedAddress()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "Account.NSD")
        Using Frm As New Account
            Frm.FileName = StrFile
            Dim Result As DialogResult
            ' Run drives the modal loop: each window that appears is passed as D, and the strings
            ' collected are returned, starting with the dialog's own entry followed by each
            ' message's text.
            Dim Msgs = Run(Sub() Result = Frm.ShowDialog(), Function(D)
                                                                 ' Any window other than the dialog is a message box,
                                                                 ' answered Yes.
                                                                 If D IsNot Frm Then Return DialogResult.Yes
                                                                 Frm.Txt_UserName.Text = "a"
                                                                 Frm.OK_Button.PerformClick()
                                                                 ' With a user name but no address, the first OK is
                                                                 ' refused for the missing address; this address has
                                                                 ' no dot after the @, so the second OK is refused as
                                                                 ' malformed.
                                                                 Frm.Txt_UserAddress.Text = "taro@example"
                                                                 Frm.OK_Button.PerformClick()
                                                                 Return Click(Frm, "Cancel_Button")
                                                             End Function)
            Assert.Equal(DialogResult.Cancel, Result)
            Assert.Equal({"Account", "電子メールアドレスが入力されていません。", "電子メールアドレスが正しく入力されていません。"}, Msgs)
        End Using
        ' Cancel after refused input leaves no account file behind.
        Assert.False(File.Exists(StrFile))
    End Sub

    ''' <summary>A failed save is shown, and OK does not close the dialog as saved.</summary>
    <Fact>
    Public Sub Account_SaveFailureIsShown()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "Account.NSD")
        ' A directory at the file's path makes the save fail.
        Directory.CreateDirectory(StrFile)
        Dim OkResult As DialogResult
        Using Frm As New Account
            Frm.FileName = StrFile
            Dim Msgs = Run(Sub() Frm.ShowDialog(), Function(D)
                                                       If D IsNot Frm Then Return DialogResult.Yes
                                                       Frm.Txt_UserName.Text = "a" : Frm.Txt_UserAddress.Text = "taro@example.com" : Frm.Txt_SmtpServer.Text = "127.0.0.1"
                                                       Frm.Txt_AccountName.Text = "taro" : Frm.Txt_Password.Text = "x"
                                                       Frm.OK_Button.PerformClick()
                                                       ' Read straight after OK: it stays None, so the
                                                       ' failed save does not close the dialog as accepted.
                                                       OkResult = Frm.DialogResult
                                                       Return Click(Frm, "Cancel_Button")
                                                   End Function)
            Assert.Equal({"Account", "電子メールアカウントの保存に失敗しました。"}, Msgs)
        End Using
        Assert.Equal(DialogResult.None, OkResult)
    End Sub

    ''' <summary>
    ''' Server settings: a file that cannot be read is reported and the dialog closes, leaving the
    ''' file as it was; a failed save is reported and OK does not close the dialog as saved.
    ''' </summary>
    <Fact>
    Public Sub AccountServer_ReadAndSaveFailuresAreShown()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "Account.NSD")
        Dim Garbage As Byte() = Text.Encoding.ASCII.GetBytes("not an account file")
        File.WriteAllBytes(StrFile, Garbage)
        Using Frm As New Account_Server
            Frm.FileName = StrFile
            Dim Msgs = Run(Sub() Frm.ShowDialog(), Function(D)
                                                       If D IsNot Frm Then Return DialogResult.Yes
                                                       ' Both combo boxes are given a selection before OK.
                                                       Ctl(Of ComboBox)(Frm, "Cmb_SendStyle").SelectedIndex = 0
                                                       Ctl(Of ComboBox)(Frm, "Cmb_AttestationType").SelectedIndex = 0
                                                       Frm.OK_Button.PerformClick()
                                                       ' Returning Cancel for the dialog ends the run, and
                                                       ' the single message is the read failure.
                                                       Return DialogResult.Cancel
                                                   End Function)
            Assert.StartsWith("アカウント設定の読込に失敗しました。", Assert.Single(Msgs))
        End Using
        ' The unreadable file is left byte for byte as written.
        Assert.Equal(Garbage, File.ReadAllBytes(StrFile))

        WriteAccount(StrFile, New NSDSystemTable.NSDSTbl_Account With {.SendStyle = "0", .TcpClientSSL = "False", .TcpClientSTARTTLS = "False", .TcpClientAttestationType = "0"})
        Dim OkResult As DialogResult
        Using Frm As New Account_Server
            Frm.FileName = StrFile
            Dim Msgs = Run(Sub() Frm.ShowDialog(), Function(D)
                                                       If D IsNot Frm Then Return DialogResult.Yes
                                                       ' The file loads, then is swapped for a directory
                                                       ' while the dialog is open, so only the save fails.
                                                       File.Delete(StrFile) : Directory.CreateDirectory(StrFile)
                                                       Frm.OK_Button.PerformClick()
                                                       OkResult = Frm.DialogResult
                                                       Return Click(Frm, "Cancel_Button")
                                                   End Function)
            Assert.Equal({"Account_Server", "サーバー設定の保存に失敗しました。"}, Msgs)
        End Using
        Assert.Equal(DialogResult.None, OkResult)
    End Sub

    ''' <summary>
    ''' An address file that cannot be read is reported and the dialog closes without touching it;
    ''' a list that cannot be written is reported.
    ''' </summary>
    <Fact>
    Public Sub AddressBook_ReadAndSaveFailuresAreShown()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "EAddress.NSD")
        Dim Garbage As Byte() = Text.Encoding.ASCII.GetBytes("not an address file")
        File.WriteAllBytes(StrFile, Garbage)
        ' Clicks Add once in the address dialog, fills an address in the details dialog that opens
        ' and confirms it, and answers OK to every message box.
        Dim AddOne = Function(Frm As Dialog_Address) Run(Sub() Frm.ShowDialog(), Function(D)
                                                                                    If IsMsg(D) Then Return DialogResult.OK
                                                                                    If D Is Frm Then Frm.Btn_Add.PerformClick() : Return DialogResult.Cancel
                                                                                    Ctl(Of TextBox)(D, "Txt_EMailAddress").Text = "ichi@example.com"
                                                                                    Return Click(D, "OK_Button")
                                                                                End Function)
        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            ' The read failure is the only message, so no details dialog opened.
            Assert.StartsWith("メールアドレスの読込に失敗しました。", Assert.Single(AddOne(Frm)))
        End Using
        Assert.Equal(Garbage, File.ReadAllBytes(StrFile))

        ' A directory at the file's path: the list opens, the details dialog is confirmed, and the
        ' save then fails.
        File.Delete(StrFile) : Directory.CreateDirectory(StrFile)
        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            Dim Msgs = AddOne(Frm)
            Assert.Equal({"Dialog_Address", "Dialog_AddressDetails"}, Msgs.Take(2))
            Assert.StartsWith("メールアドレスの保存に失敗しました。", Msgs(2))
        End Using
    End Sub

    ''' <summary>A code of spaces alone is refused as empty, as the number change's input.</summary>
    <Fact>
    Public Sub InputCode_RefusesBlankCode()
        Using Store As New TempData, Frm As New Dialog_InputCode
            Dim Info = Store.OpenStore()
            ' The title comes from the store's count field, so the refusal message quotes that
            ' name.
            Frm.TitleName = Info.CountSpecifyFieldDispName
            Frm.TableNo = NSDSystemTable.TableNo.Tbl_MessageInfo
            Frm.FileInfo = Info
            Dim Msgs = Run(Sub() Frm.ShowDialog(), Function(D)
                                                       If D IsNot Frm Then Return DialogResult.Yes
                                                       ' Three spaces count as empty, and CodeNo stays
                                                       ' Nothing after cancel.
                                                       Frm.Txt_Code.Text = "   "
                                                       Frm.OK_Button.PerformClick()
                                                       Return Click(Frm, "Cancel_Button")
                                                   End Function)
            Assert.Equal({"Dialog_InputCode", "「スケジュール№」が入力されていません。"}, Msgs)
            Assert.Null(Frm.CodeNo)
        End Using
    End Sub

    ''' <summary>
    ''' New, edit, up, delete in the address book, each saved at once; a fresh dialog on the same
    ''' file shows the result.
    ''' </summary>
    <Fact>
    Public Sub AddressBook_AddEditMoveDelete_AfterReopening()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "EAddress.NSD")
        ' One entry per details dialog, taken in the order they open: three adds, then the edit,
        ' whose Nothing keeps the existing address and renames the first entry only.
        Dim Details As New Queue(Of String())({({"一郎", "ichi@example.com"}), ({"二郎", "ji@example.com"}), ({"三郎", "sabu@example.com"}), ({"一郎X", Nothing})})
        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            ' Selection is cleared before one row is picked, so each button acts on that row
            ' alone.
            Dim Pick = Sub(Row As Integer, Btn As Button)
                           Frm.LV_Address.SelectedItems.Clear()
                           Frm.LV_Address.Items(Row).Selected = True
                           Btn.PerformClick()
                       End Sub
            Dim Msgs = Run(Sub() Frm.ShowDialog(), Function(D)
                                                       If IsMsg(D) Then Return DialogResult.Yes
                                                       If D Is Frm Then
                                                           For i As Integer = 1 To 3 : Frm.Btn_Add.PerformClick() : Next
                                                           Pick(0, Frm.Btn_Edit)
                                                           ' Rows after the edit are 一郎X, 二郎, 三郎; Up on row 2
                                                           ' gives 一郎X, 三郎, 二郎, and the delete of row 0 below
                                                           ' leaves 三郎, 二郎.
                                                           Pick(2, Frm.Btn_Up)
                                                           Pick(0, Frm.Btn_Delete)
                                                           Return Click(Frm, "Cancel_Button")
                                                       End If
                                                       Dim P As String() = Details.Dequeue()
                                                       Ctl(Of TextBox)(D, "Txt_Name").Text = P(0)
                                                       If P(1) IsNot Nothing Then Ctl(Of TextBox)(D, "Txt_EMailAddress").Text = P(1)
                                                       Return Click(D, "OK_Button")
                                                   End Function)
            ' The delete confirmation quotes the edited name, so the edit was applied before the
            ' delete.
            Assert.Equal("「一郎X」を削除します。" & vbCrLf & "よろしいですか？", Msgs.Last())
        End Using
        ' Saving left a .BK file beside the list.
        Assert.True(File.Exists(StrFile & ".BK"))

        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            Dim Rows As New List(Of String)
            Run(Sub() Frm.ShowDialog(), Function(D)
                                            For Each Itm As ListViewItem In Frm.LV_Address.Items
                                                Rows.Add(String.Join("|", Itm.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text)))
                                            Next
                                            Return DialogResult.Cancel
                                        End Function)
            ' The reopened list is numbered from 1 in its saved order, matching the trace above.
            Assert.Equal({"1|三郎|sabu@example.com", "2|二郎|ji@example.com"}, Rows)
        End Using
    End Sub

    <Fact>
    Public Sub AddressDetails_RefusesEmptyAndDuplicateAddress()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "EAddress.NSD")
        ' Counts details dialogs, so the first gets a new address and the second is tried with bad
        ' input.
        Dim IntDetails As Integer = 0
        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            Dim Msgs = Run(Sub() Frm.ShowDialog(), Function(D)
                                                       If IsMsg(D) Then Return DialogResult.Yes
                                                       If D Is Frm Then
                                                           Frm.Btn_Add.PerformClick()
                                                           Frm.Btn_Add.PerformClick()
                                                           ' Two Adds leave one row because the second details
                                                           ' dialog is cancelled.
                                                           Assert.Equal(1, Frm.LV_Address.Items.Count)
                                                           Return Click(Frm, "Cancel_Button")
                                                       End If
                                                       IntDetails += 1
                                                       If IntDetails = 1 Then
                                                           Ctl(Of TextBox)(D, "Txt_EMailAddress").Text = "ichi@example.com"
                                                           Return Click(D, "OK_Button")
                                                       End If
                                                       ' the second: left empty, then given the first one's address in capitals
                                                       Click(D, "OK_Button")
                                                       ' The same address in capitals is still refused as a
                                                       ' duplicate, so the comparison ignores letter case.
                                                       Ctl(Of TextBox)(D, "Txt_EMailAddress").Text = "ICHI@example.com"
                                                       Click(D, "OK_Button")
                                                       Return DialogResult.Cancel
                                                   End Function)
            ' The expected order is the list, each details dialog, then the empty-address and
            ' duplicate messages from the second one.
            Assert.Equal({"Dialog_Address", "Dialog_AddressDetails", "Dialog_AddressDetails", "メールアドレスを入力してください。", "既に、同一のメールアドレスが入力されています。"}, Msgs)
        End Using
    End Sub

    ''' <summary>
    ''' 送信テスト: after the confirmation the account is saved and a test mail goes to the
    ''' account's own address through the SMTP server given in the dialog.
    ''' </summary>
    <Fact>
    Public Sub Account_SendTest_ArrivesAtOwnAddress()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "Account.NSD")
        ' The account file as the program's start leaves it (SetInit_MailAccountInfo).
        WriteAccount(StrFile, New NSDSystemTable.NSDSTbl_Account With {
            .PortNo = "587", .TimeOut = "60000", .TcpClientReceiveTimeout = "60000", .TcpClientSendTimeout = "60000",
            .SendStyle = "0", .SmtpClientAttestationType = "0", .SmtpClientSSL = "False", .SmtpClientSTARTTLS = "False",
            .TcpClientAttestationType = "0", .TcpClientSSL = "False", .TcpClientSTARTTLS = "False",
            .TcpClientReceiveBufferSize = "8192", .TcpClientSendBufferSize = "8192"})
        Using Peer As New SmtpPeer, Frm As New Account
            Frm.FileName = StrFile
            Dim Msgs = Run(Sub() Frm.ShowDialog(), Function(D)
                                                       If D IsNot Frm Then Return DialogResult.Yes
                                                       Frm.Txt_UserName.Text = "テスト"
                                                       Frm.Txt_UserAddress.Text = "taro@example.com"
                                                       Frm.Txt_SmtpServer.Text = "127.0.0.1"
                                                       Frm.Txt_Port.Text = Peer.Port.ToString()
                                                       Frm.Txt_AccountName.Text = "taro"
                                                       Frm.Txt_Password.Text = "x"
                                                       ' The message boxes, including the confirmation
                                                       ' before sending, are answered Yes by the branch
                                                       ' above.
                                                       Frm.Btn_SendTest.PerformClick()
                                                       Return DialogResult.Cancel
                                                   End Function)
            Assert.Equal("テストメールを送信しました。", Msgs.Last())
            ' The peer received one mail, and its recipient line shows it went to the account's
            ' own address.
            Assert.Contains("X-RcptTo: taro@example.com", Assert.Single(Peer.Mails()))
            ' The server typed in the dialog was saved to the file before the test mail was sent.
            Assert.Equal("127.0.0.1", ReadAccount(StrFile).MailServer)
        End Using
    End Sub
End Class
