''' <summary>
''' The dialogs' own rules, each dialog run modally the way its caller runs it and driven from the
''' modal loop (TestSupport.Run). Their jobs from the main window are in MainFormTests.
''' </summary>
Public Class DialogTests
    Implements IDisposable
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
            Dim Msgs = Run(Sub() Result = Frm.ShowDialog(), Function(D)
                                                                 If D IsNot Frm Then Return DialogResult.Yes
                                                                 Frm.Txt_UserName.Text = "a"
                                                                 Frm.OK_Button.PerformClick()
                                                                 Frm.Txt_UserAddress.Text = "taro@example"
                                                                 Frm.OK_Button.PerformClick()
                                                                 Return Click(Frm, "Cancel_Button")
                                                             End Function)
            Assert.Equal(DialogResult.Cancel, Result)
            Assert.Equal({"Account", "電子メールアドレスが入力されていません。", "電子メールアドレスが正しく入力されていません。"}, Msgs)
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
        Dim Details As New Queue(Of String())({({"一郎", "ichi@example.com"}), ({"二郎", "ji@example.com"}), ({"三郎", "sabu@example.com"}), ({"一郎X", Nothing})})
        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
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
                                                           Pick(2, Frm.Btn_Up)
                                                           Pick(0, Frm.Btn_Delete)
                                                           Return Click(Frm, "Cancel_Button")
                                                       End If
                                                       Dim P As String() = Details.Dequeue()
                                                       Ctl(Of TextBox)(D, "Txt_Name").Text = P(0)
                                                       If P(1) IsNot Nothing Then Ctl(Of TextBox)(D, "Txt_EMailAddress").Text = P(1)
                                                       Return Click(D, "OK_Button")
                                                   End Function)
            Assert.Equal("「一郎X」を削除します。" & vbCrLf & "よろしいですか？", Msgs.Last())
        End Using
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
            Assert.Equal({"1|三郎|sabu@example.com", "2|二郎|ji@example.com"}, Rows)
        End Using
    End Sub

    <Fact>
    Public Sub AddressDetails_RefusesEmptyAndDuplicateAddress()
        Dim StrFile As String = Path.Combine(StrDir, "Mail", "EAddress.NSD")
        Dim IntDetails As Integer = 0
        Using Frm As New Dialog_Address
            Frm.FileName = StrFile
            Dim Msgs = Run(Sub() Frm.ShowDialog(), Function(D)
                                                       If IsMsg(D) Then Return DialogResult.Yes
                                                       If D Is Frm Then
                                                           Frm.Btn_Add.PerformClick()
                                                           Frm.Btn_Add.PerformClick()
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
                                                       Ctl(Of TextBox)(D, "Txt_EMailAddress").Text = "ICHI@example.com"
                                                       Click(D, "OK_Button")
                                                       Return DialogResult.Cancel
                                                   End Function)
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
                                                       Frm.Btn_SendTest.PerformClick()
                                                       Return DialogResult.Cancel
                                                   End Function)
            Assert.Equal("テストメールを送信しました。", Msgs.Last())
            Assert.Contains("X-RcptTo: taro@example.com", Assert.Single(Peer.Mails()))
            Assert.Equal("127.0.0.1", ReadAccount(StrFile).MailServer)
        End Using
    End Sub
End Class
