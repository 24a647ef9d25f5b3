Imports System.Reflection

' The main window driven through its own handlers, one user task per test. The form runs its
' real start-up (Load) on the settings and data folders under the temporary $HOME; each test starts
' on an empty data folder. Modal windows (message boxes, dialogs) are answered by a timer that ticks
' inside their modal loop.
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' The form under test; each Start replaces it with a new instance.
    ''' </summary>
    Private F As SFrm_MessageMain

    ''' <summary>
    ''' RequireTemporaryHome comes first, so the folder paths below resolve under the temporary home
    ''' before anything is deleted.
    ''' </summary>
    Public Sub New()
        ' no settings, no data and the module state of a fresh process, never in the user's real folders
        RequireTemporaryHome()
        ' Recursive deletes, so Load in Start has to create settings and data afresh.
        For Each Folder In {GetMySystemFolder(), GetSystemServerDataFolder(), GetSystemClientDataFolder()}
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Next
        Start()
    End Sub

    ' A start as the program's: the module state of a fresh process, then Load and activation.
    Private Function Start() As List(Of String)
        ' Replacing the module-wide objects makes Load rebuild them as in a new process; a second
        ' Start in one test would otherwise reuse the old ones.
        ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo
        ClsPub_DataFile = Nothing : ClsPub_Table = Nothing : ClsPub_SystemTableWrite = Nothing
        ' Tests close the previous form before calling Start again.
        F = New SFrm_MessageMain
        ' Msgs holds what appeared during start-up; a clean start returns it empty.
        Dim Msgs = Run(Sub()
                           F.Show()
                           ' activation as a window manager gives it (Xvfb has none)
                           GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {EventArgs.Empty})
                           ' About 300 ms of DoEvents lets work posted during Load and activation
                           ' finish.
                           For I = 1 To 10 : Application.DoEvents() : Threading.Thread.Sleep(30) : Next
                       End Sub)
        ' On failure the message lists whatever appeared, for example an error box that stopped
        ' start-up.
        Assert.True(F.Visible, String.Join("|", Msgs))
        ' Turns off the end confirmation so that Dispose and restarts close without a question;
        ' tests that check END set it back to True.
        ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = False
        Return Msgs
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test may already have closed the form.
        If F.IsDisposed Then Exit Sub
        ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = False
        ' Close runs inside Run so any window shown while closing is answered.
        Run(Sub() F.Close())
    End Sub

    ' Types into a box as a user does: focus in, text, focus out.
    Private Sub Type(Box As Control, Text As String)
        Box.Focus()
        Box.Text = Text
        If Box Is F.Txt_Text Then F.Txt_Subject.Focus() Else F.Txt_Text.Focus()
        ' Processes the focus messages queued above.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Invokes the protected ProcessCmdKey directly with an empty Message; the result says whether
    ''' the form handled the key. The key codes come from the settings through K.
    ''' </summary>
    Private Function Key(K As Keys) As Boolean
        Dim M As New Message
        Return CBool(GetType(SFrm_MessageMain).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, New Object() {M, K}))
    End Function

    ' A key pressed in a box reaches its PreviewKeyDown first, as in the running program.
    Private Sub Press(Box As Control, Key As Keys)
        ' OnPreviewKeyDown raises the box's PreviewKeyDown event, where the program handles the
        ' key.
        GetType(Control).GetMethod("OnPreviewKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Box, New Object() {New PreviewKeyDownEventArgs(Key)})
    End Sub

    ''' <summary>
    ''' Declared As Object, so member access such as K.Int_Key_Write is late-bound and resolved at
    ''' run time.
    ''' </summary>
    Private ReadOnly Property K As Object
        Get
            Return ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo
        End Get
    End Property

    ' A schedule as the user fills it: fixed-date deadline, send 1 day before, status ON/OFF.
    Private Sub Fill(Subject As String, Optional Deadline As Date = Nothing, Optional StatusOn As Boolean = True)
        ' A Date compared with Nothing is its default value, so an omitted deadline becomes today
        ' plus 10 days.
        If Deadline = Nothing Then Deadline = Today.AddDays(10)
        Type(F.Txt_Subject, Subject)
        Type(F.Txt_SenderAddress, "to@127.0.0.1")
        ' Index 0 is the fixed-date style, which shows P_Day01.
        F.Cmb_DeadlineStyle.SelectedIndex = 0
        Type(F.Txt_Day01, Deadline.ToString("yyyy/MM/dd"))
        ' With the default deadline of today + 10 and send one day before, the next send date
        ' shown is today + 9.
        F.Chk_SenderDay01.Checked = True
        F.NUD_SenderDay01.Value = 1
        ' Index 0 is ON, 1 is OFF; ON turns the form LightBlue, OFF leaves SystemColors.Control.
        F.Cmb_UseKind.SelectedIndex = If(StatusOn, 0, 1)
    End Sub

    ''' <summary>
    ''' Joins everything that appeared, so tests can look for a message text with Contains.
    ''' </summary>
    Private Function Write() As String
        Return String.Join("|", Run(Sub() F.TSMI_Write.PerformClick()))
    End Function

    Private Function Count() As Integer
        ' Stored schedules counted with USE_UNKNOWN, which the help-list tests show counts records
        ' of every kind.
        Return CInt(ClsPub_DataFile.GetDataCount(ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo), NSDDataFile.NSD_DATA_USE_KIND.USE_UNKNOWN))
    End Function

    ' Two stored schedules, 00001 shown.
    Private Sub TwoStoredFirstShown()
        ' On the empty store the first write gets 00001 and, after New, the second gets 00002.
        Fill("一件目") : Write()
        Run(Sub() F.TSMI_New.PerformClick())
        Fill("二件目") : Write()
        ' Typing inside Run, because opening a number on leaving the box may show a window.
        Run(Sub() Type(F.Txt_No, "1"))
    End Sub

    <Fact>
    Public Sub StartShowsEmptyNewScheduleInTrial()
        Assert.False(BlnPub_SampleProgram)
        Assert.True(File.Exists(StrPub_ProgramIniFileName), StrPub_ProgramIniFileName & " " & String.Join(" ", Directory.GetFileSystemEntries(GetMySystemFolder())))
        Assert.True(File.Exists(Path.Combine(ClsPub_PgInfo.Str_SystemDataFolder, StrPub_SystemIniFileName)), String.Join(" ", Directory.GetFileSystemEntries(ClsPub_PgInfo.Str_SystemDataFolder)) & StrPub_SystemIniFileName)
        Assert.True(File.Exists(GetServerAccountInfoFileName()))
        ' Load created the schedule data file in the data folder.
        Assert.NotEmpty(Directory.GetFiles(ClsPub_PgInfo.Str_SystemDataFolder, "MessageInfo01*", SearchOption.AllDirectories))
        ' Captions of the function-key panel.
        Dim Names As String = String.Join(" ", F.P_KeyInfo.Controls.Cast(Of Control).Select(Function(C) C.Text))
        For Each Name In {"支援", "新規", "登録", "コピー", "終了"}
            Assert.Contains(Name, Names)
        Next
        ' An empty store gives 00001 as the next number, in new mode.
        Assert.Equal("00001", F.Txt_No.Text)
        Assert.Equal("", F.Txt_Subject.Text)
        Assert.Equal("新規", F.Lbl_EditKind.Text)
        ' what the designer hides stays hidden
        Assert.False(F.GB_Search.Visible OrElse F.Btn_Memo.Visible OrElse F.TSMI_EAddress.Visible OrElse F.TSMI_InputTxtSize.Visible OrElse F.TSMI_DispSize.Visible)
        ' a saved search-key number the key list no longer has: the start still sets everything up
        Dim Client As String = Directory.GetFiles(ClsPub_PgInfo.Str_SystemClientDataFolder, "ClientInfo.NSD", SearchOption.AllDirectories).Single()
        Run(Sub() F.Close())
        File.WriteAllText(Client, Text.RegularExpressions.Regex.Replace(File.ReadAllText(Client), "<int>\d+</int>", "<int>99</int>"))
        ' An empty list means the restart with the unknown key number showed no message.
        Assert.Empty(Start())
        ' The search-key combo falls back to index 0.
        Assert.Equal({"00001", "新規", "0"}, {F.Txt_No.Text, F.Lbl_EditKind.Text, CStr(F.Cmb_SearchKeyName.SelectedIndex)})
    End Sub

    <Fact>
    Public Sub WriteNewReopenByNumberKeepsEdits()
        Fill("月次報告", Today.AddDays(10))
        ' LightBlue because the status is ON.
        Assert.Equal(Color.LightBlue, F.BackColor)
        ' Deadline today + 10, sent one day before, so today + 9.
        Assert.Contains(Today.AddDays(9).ToString("yyyy/MM/dd"), F.Lbl_Next_SenderYMD_Value.Text)
        Assert.Contains("登録しました。", Write())
        Run(Sub() F.TSMI_New.PerformClick())
        Assert.Equal("00002", F.Txt_No.Text)
        Assert.Equal("", F.Txt_Subject.Text)
        ' Status OFF: default colour and no next send date.
        Fill("停止中", Today.AddDays(5), False)
        Assert.Equal(SystemColors.Control, F.BackColor)
        Assert.Equal("", F.Lbl_Next_SenderYMD_Value.Text.Trim())
        Write()
        Run(Sub() F.TSMI_New.PerformClick())
        ' a number typed and left opens the stored schedule
        Run(Sub() Type(F.Txt_No, "1"))
        Assert.Equal("00001", F.Txt_No.Text)
        Assert.Equal("月次報告", F.Txt_Subject.Text)
        Assert.Equal("編集", F.Lbl_EditKind.Text)
        ' passing through the number box keeps an unsaved edit
        Type(F.Txt_Subject, "変更中")
        ' Leaving the box with the number unchanged does not reload, so the unsaved subject stays.
        Run(Sub() Type(F.Txt_No, F.Txt_No.Text))
        Assert.Equal("変更中", F.Txt_Subject.Text)
    End Sub

    <Fact>
    Public Sub WriteRefusesMissingFieldsDuplicateNumberAndFourthScheduleInTrial()
        Assert.False(F.TSMI_Write.Enabled)
        Type(F.Txt_SenderAddress, "to@127.0.0.1")
        ' Checks run in order (subject, then recipient, then deadline); each step fixes one field
        ' so the next check is reached.
        Assert.Contains("「件名」を入力してください。", Write())
        Type(F.Txt_Subject, "件名")
        Type(F.Txt_SenderAddress, "")
        Assert.Contains("「送信先」を入力してください。", Write())
        Type(F.Txt_SenderAddress, "to@127.0.0.1")
        Assert.Contains("期日が指定されていません。", Write())
        ' Ticking the first send-day box alone lets the write through.
        F.Chk_SenderDay01.Checked = True
        Assert.Contains("登録しました。", Write())
        ' the number of a stored schedule, written without leaving the box
        Run(Sub() F.TSMI_New.PerformClick())
        Fill("重複")
        ' Set directly without leaving the box, so the duplicate is caught by the write and does
        ' not load 00001.
        F.Txt_No.Text = "00001"
        Assert.Contains("同一", Write())
        ' Two more schedules, bringing the store to the trial limit of three.
        For I = 2 To 3
            Run(Sub() F.TSMI_New.PerformClick())
            Fill("予定" & I)
            Write()
        Next
        Assert.Equal(3, Count())
        Run(Sub() F.TSMI_New.PerformClick())
        Fill("四件目")
        ' The fourth write is refused and nothing is stored.
        Assert.Contains("試用状態ではスケジュールは3件まで", Write())
        Assert.Equal(3, Count())
    End Sub

    <Fact>
    Public Sub CopyKeyAndFunctionKeys()
        Fill("元の予定")
        ' The write function key stores the filled schedule as 00001.
        Run(Sub() Key(K.Int_Key_Write))
        Run(Sub() Type(F.Txt_No, "1"))
        ' This key asks whether to copy the shown schedule; the confirmed answer leaves the copy
        ' in new mode under the next number with the same subject.
        Assert.Contains("表示中のデータを元に、新しいデータを作成しまか？", Run(Sub() Key(K.Int_Key_LookFolder)))
        Assert.Equal("新規", F.Lbl_EditKind.Text)
        Assert.Equal("00002", F.Txt_No.Text)
        Assert.Equal("元の予定", F.Txt_Subject.Text)
        Run(Sub() Key(K.Int_Key_Write))
        Assert.Equal(2, Count())
        ' With two stored, the new-data key gives 00003.
        Run(Sub() Key(K.Int_Key_NEWData))
        Assert.Equal("00003", F.Txt_No.Text)
        ' the help key in the number box opens the help list
        Assert.Contains("SFrm_HelpList", Run(Sub() Press(F.Txt_No, K.Int_Key_HELPList)))
        ' END asks, and No keeps the window
        ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = True
        ' Answering No keeps the form open.
        Assert.Contains("プログラムを終了します。" & vbCrLf & "よろしいですか？", Run(Sub() Key(K.Int_Key_END), Function(D) DialogResult.No))
        Assert.False(F.IsDisposed)
    End Sub

    <Fact>
    Public Sub HelpListChoiceAndDeleteMovesOn()
        TwoStoredFirstShown()
        ' both rows chosen in the help list; the first is shown
        Assert.Contains("SFrm_HelpList", Run(Sub() F.Btn_HelpList.PerformClick(), AddressOf PickAll))
        Assert.Equal("一件目", F.Txt_Subject.Text)
        ' delete is offered while the number box has focus
        F.Txt_No.Focus()
        ' Opening the File menu lets it update its items before Enabled is read.
        F.TSMI_File.PerformClick()
        Assert.True(F.TSMI_Delete.Enabled)
        Dim Msgs = Run(Sub() F.TSMI_Delete.PerformClick())
        ' The confirmation names the schedule number being deleted.
        Assert.Contains("スケジュール№：00001", String.Join("|", Msgs))
        Assert.Contains("削除しました。", Msgs)
        Assert.Equal(1, Count())
        ' the deleted schedule has left the screen, the other one of the choice is shown
        Assert.Equal("二件目", F.Txt_Subject.Text)
        ' The last delete empties the store and returns to new mode.
        Run(Sub() F.TSMI_Delete.PerformClick())
        Assert.Equal("新規", F.Lbl_EditKind.Text)
        Assert.Equal(0, Count())
    End Sub

    ' Help list: every row chosen, OK.
    Private Function PickAll(D As Form) As DialogResult
        ' Message boxes are answered Yes.
        If IsMsg(D) Then Return DialogResult.Yes
        ' Find with True searches all nested controls.
        For Each LV In D.Controls.Find("LV_List", True).OfType(Of ListView)()
            For Each It As ListViewItem In LV.Items : It.Selected = True : Next
        Next
        Return Click(D, "OK_Button")
    End Function

    <Fact>
    Public Sub NumberChangeRenumbersShownSchedule()
        TwoStoredFirstShown()
        Assert.True(F.TSMI_ChangeNo.Enabled)
        ' the number typed is padded on leaving the box; a stored one is refused
        Dim Msgs = Run(Sub() F.TSMI_ChangeNo.PerformClick(), Function(D)
                                                                 Select Case D.GetType().Name
                                                                     Case "Dialog_ChangeNo"
                                                                         Assert.Equal("00001", Ctl(Of TextBox)(D, "Txt_NowNo").Text)
                                                                         Return Click(D, "OK_Button")
                                                                     Case "Dialog_InputCode"
                                                                         For Each No In {"2", "50"}
                                                                             Ctl(Of TextBox)(D, "Txt_Code").Focus()
                                                                             Ctl(Of TextBox)(D, "Txt_Code").Text = No
                                                                             Ctl(Of Button)(D, "OK_Button").Focus()
                                                                             Click(D, "OK_Button")
                                                                         Next
                                                                         Return DialogResult.None
                                                                 End Select
                                                                 ' Messages are answered Yes.
                                                                 Return DialogResult.Yes
                                                             End Function)
        ' The order of the windows and messages is checked as a whole.
        Assert.Equal({"Dialog_ChangeNo", "Dialog_InputCode", "既に同一内容のスケジュール№が存在します。", "スケジュール№を変更しました。"}, Msgs)
        ' "50" was padded to 00050, and the shown schedule keeps its content.
        Assert.Equal("00050", F.Txt_No.Text)
        Assert.Equal("一件目", F.Txt_Subject.Text)
        Run(Sub() F.TSMI_New.PerformClick())
        Run(Sub() Type(F.Txt_No, "2"))
        Assert.Equal("二件目", F.Txt_Subject.Text)
        ' The old 00001 content is now found under 50.
        Run(Sub() Type(F.Txt_No, "50"))
        Assert.Equal("一件目", F.Txt_Subject.Text)
    End Sub

    <Fact>
    Public Sub BodyAddressBookAndLineColour()
        ' 編集 opens the body editor; its text comes back to 本文
        ' (its title is the box's; the text comes back trimmed at the end)
        Run(Sub() F.Btn_Text.PerformClick(), Function(D)
                                                  Assert.Equal("本文", D.Text)
                                                  ' A trailing line of spaces is sent back to check
                                                  ' the end trimming.
                                                  Ctl(Of TextBox)(D, "Txt_Memo").Text = "本文一行目" & vbCrLf & "二行目" & vbCrLf & "  "
                                                  Return Click(D, "OK_Button")
                                              End Function)
        Assert.Equal("本文一行目" & vbCrLf & "二行目", F.Txt_Text.Text)
        ' an address is added to the book and picked
        Type(F.Txt_SenderAddress, "first@127.0.0.1")
        ' Btn_Add opens Dialog_AddressDetails inside Dialog_Address, and this function answers
        ' both. After the details are filled, the list holds the one new entry, which is chosen.
        Run(Sub() F.Btn_SenderAddress_Help.PerformClick(), Function(D)
                                                                Select Case D.GetType().Name
                                                                    Case "Dialog_Address"
                                                                        Click(D, "Btn_Add")
                                                                        Dim LV = Ctl(Of ListView)(D, "LV_Address")
                                                                        Assert.Equal(1, LV.Items.Count)
                                                                        LV.Items(0).Selected = True
                                                                        Return Click(D, "OK_Button")
                                                                    Case "Dialog_AddressDetails"
                                                                        Ctl(Of TextBox)(D, "Txt_Name").Text = "宛先"
                                                                        Ctl(Of TextBox)(D, "Txt_EMailAddress").Text = "book@127.0.0.1"
                                                                        Return Click(D, "OK_Button")
                                                                End Select
                                                                Return DialogResult.Yes
                                                            End Function)
        ' The chosen entry is appended after the typed address with ";" in the form Name
        ' <address>.
        Assert.Equal("first@127.0.0.1;宛先 <book@127.0.0.1>", F.Txt_SenderAddress.Text)
        ' The address book file sits in the same folder as the account file.
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(GetServerAccountInfoFileName()), "EAddress.NSD")))
        ' a line colour is chosen; the dialog opens on the current one
        Run(Sub() F.Btn_LineColor.PerformClick(), Function(D)
                                                       Dim Cmb = Ctl(Of ComboBox)(D, "Cmb_ListColor")
                                                       Assert.Equal("White", Cmb.Text)
                                                       ' The items are objects, so the match is on
                                                       ' ToString.
                                                       Cmb.SelectedItem = Cmb.Items.Cast(Of Object)().First(Function(O) O.ToString() = "Red")
                                                       Return Click(D, "OK_Button")
                                                   End Function)
        ' ToArgb compares the colour value only, as in the other colour checks.
        Assert.Equal(Color.Red.ToArgb(), F.Btn_LineColor.BackColor.ToArgb())
        Type(F.Txt_Subject, "色付き")
        ' The recipient and body are already filled, so the subject, a send day and a date are all
        ' the write needs.
        F.Chk_SenderDay01.Checked = True
        Type(F.Txt_Day01, Today.AddDays(3).ToString("yyyy/MM/dd"))
        Assert.Contains("登録しました。", Write())
        ' Reopening 00001 shows that the body and line colour were stored.
        Run(Sub() Type(F.Txt_No, "1"))
        Assert.Equal("本文一行目" & vbCrLf & "二行目", F.Txt_Text.Text)
        Assert.Equal(Color.Red.ToArgb(), F.Btn_LineColor.BackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub DeadlineStylesCalendarAndNextSendDay()
        ' Index 2 is the monthly style, shown in P_Day02.
        F.Cmb_DeadlineStyle.SelectedIndex = 2
        Assert.True(F.P_Day02.Visible)
        Assert.False(F.P_Day01.Visible)
        Dim Day As Date = Today.AddDays(20)
        ' Day of the month of today + 20.
        Type(F.Txt_Day02_Day, Day.Day.ToString())
        F.Chk_SenderDay01.Checked = True
        F.NUD_SenderDay01.Value = 20
        F.Cmb_UseKind.SelectedIndex = 0
        ' monthly on Day's day, 20 days before: the next send day is today at the latest in a month
        Dim Shown As Date = CDate(F.Lbl_Next_SenderYMD_Value.Text)
        Assert.InRange(Shown, Today, Today.AddMonths(1).AddDays(1))
        ' fixed date picked with the calendar button, which opens at the box's date; leaving the
        ' box counts the picked date as a change
        F.Cmb_DeadlineStyle.SelectedIndex = 0
        Assert.True(F.P_Day01.Visible)
        Type(F.Txt_Day01, Today.AddDays(40).ToString("yyyy/MM/dd"))
        ' Deadline today + 40 and 20 days before gives today + 20.
        Assert.Equal(Today.AddDays(20), CDate(F.Lbl_Next_SenderYMD_Value.Text))
        Run(Sub() F.Btn_Day01_Help.PerformClick(), Function(D)
                                                        ' The calendar opens on the date in the box.
                                                        Assert.Equal(Today.AddDays(40), Ctl(Of MonthCalendar)(D, "MC_1").SelectionStart)
                                                        Ctl(Of MonthCalendar)(D, "MC_1").SetDate(Today.AddDays(30))
                                                        Return Click(D, "OK_Button")
                                                    End Function)
        ' Entering and leaving the box makes its leave handler count the picked date as a change.
        F.Txt_Day01.Focus() : F.Txt_Text.Focus()
        Assert.Equal(Today.AddDays(30), CDate(F.Txt_Day01.Text))
        ' Cls_Day01_TextBox is private, so it is read by reflection.
        Assert.True(CType(GetType(SFrm_MessageMain).GetField("Cls_Day01_TextBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), NSDTextBox).GotLostTextChange)
        ' The new deadline today + 30 minus 20 days gives today + 10.
        Assert.Equal(Today.AddDays(10), CDate(F.Lbl_Next_SenderYMD_Value.Text))
        F.Chk_SenderDay02.Checked = True
        F.NUD_SenderDay02.Value = 5
        ' The second send day falls on today + 25, later than today + 10, so the earlier date
        ' stays shown.
        Assert.Equal(Today.AddDays(10), CDate(F.Lbl_Next_SenderYMD_Value.Text))
    End Sub

    <Fact>
    Public Sub AccountAndOptionDialogsSave()
        ' The Account dialog opens first; Btn_Details opens Account_Server inside it, and that
        ' window sets a 30 timeout and SSL.
        Dim Opened = Run(Sub() F.TSMI_Account.PerformClick(), Function(D)
                                                      If IsMsg(D) Then Return DialogResult.Yes
                                                      If D.GetType().Name = "Account_Server" Then
                                                          Ctl(Of TextBox)(D, "Txt_TimeOut").Text = "30"
                                                          Ctl(Of CheckBox)(D, "Chk_SSL").Checked = True
                                                          Return Click(D, "OK_Button")
                                                      End If
                                                      Ctl(Of TextBox)(D, "Txt_UserName").Text = "送信者"
                                                      Ctl(Of TextBox)(D, "Txt_UserAddress").Text = "me@127.0.0.1"
                                                      Ctl(Of TextBox)(D, "Txt_SmtpServer").Text = "127.0.0.1"
                                                      Ctl(Of TextBox)(D, "Txt_Port").Text = "2525"
                                                      Ctl(Of TextBox)(D, "Txt_AccountName").Text = "me"
                                                      Ctl(Of TextBox)(D, "Txt_Password").Text = "pw"
                                                      Click(D, "Btn_Details")
                                                      Return Click(D, "OK_Button")
                                                  End Function)
        ' Only these two windows appeared, in that order.
        Assert.Equal({"Account", "Account_Server"}, Opened)
        ' the six fields and the server settings, in the encrypted account file
        Dim Acc = ReadAccount(GetServerAccountInfoFileName())
        ' The timeout typed as 30 is stored as 30000 in both timeout fields.
        Assert.Equal({"送信者", "me@127.0.0.1", "127.0.0.1", "2525", "me", "pw", "30000", "30000", "True"},
                     {Acc.UserName, Acc.EMailAddress, Acc.MailServer, Acc.PortNo, Acc.AccountName, Acc.PassWord, Acc.TimeOut, Acc.TcpClientSendTimeout, CStr(Acc.TcpClientSSL)})
        ' The address does not appear as plain text in the account file.
        Assert.DoesNotContain("me@127.0.0.1", File.ReadAllText(GetServerAccountInfoFileName()))
        ' reopened, the dialog shows what was saved
        Dim Got As String = Nothing
        ' Cancel, so reopening writes nothing.
        Run(Sub() F.TSMI_Account.PerformClick(), Function(D)
                                                      Got = Ctl(Of TextBox)(D, "Txt_SmtpServer").Text & ":" & Ctl(Of TextBox)(D, "Txt_Port").Text
                                                      Return DialogResult.Cancel
                                                  End Function)
        Assert.Equal("127.0.0.1:2525", Got)
        ' the send log setting
        Dim LogFile As String = Path.Combine(ClsPub_PgInfo.Str_SystemDataFolder, "send.LOG")
        Run(Sub() F.TSMI_Option.PerformClick(), Function(D)
                                                     ' The log path box stays disabled until the check
                                                     ' box is ticked.
                                                     Assert.False(Ctl(Of TextBox)(D, "Txt_Log").Enabled)
                                                     Ctl(Of CheckBox)(D, "Chk_Log").Checked = True
                                                     Ctl(Of TextBox)(D, "Txt_Log").Text = LogFile
                                                     Return Click(D, "OK_Button")
                                                 End Function)
        Dim Saved As New ClsSystemMain.NSDPgInfo
        ' Read into a fresh object, so this checks what reached disk and not the form's memory.
        ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, Saved)
        Assert.True(Saved.Cls_SystemInfo.Bln_LogFileName)
        Assert.Equal(LogFile, Saved.Cls_SystemInfo.Str_LogFileName)
        ' 送信ログ表示 is offered once the log file exists
        F.TSMI_Tool.PerformClick()
        Assert.False(F.TSMI_OpenLogFile.Enabled)
        File.WriteAllText(LogFile, "")
        F.TSMI_Tool.PerformClick()
        Assert.True(F.TSMI_OpenLogFile.Enabled)
    End Sub

    <Fact>
    Public Sub SearchKeysRebuiltFromMenuAndAtStart()
        Fill("鍵") : Write()
        ' menu: deleted key files are reported and rebuilt, and the schedule is found again
        Dim Info = ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo)
        ' A function, so each call lists the key files anew.
        Dim KeyFiles = Function() Directory.GetFiles(GetSystemServerDataFolder(), "MessageInfo01_Key*.CYRIBEX", SearchOption.AllDirectories)
        For Each StrFile In KeyFiles() : File.Delete(StrFile) : Next
        ' With the key files gone, the key check fails.
        Assert.False(ClsPub_DataFile.Is_CheckSearchKeyFile(Info))
        Run(Sub() F.TSMI_New.PerformClick())
        Run(Sub() Type(F.Txt_No, "1"))
        ' Without keys, 00001 is not found.
        Assert.Equal("", F.Txt_Subject.Text)
        Dim Msgs = Run(Sub() F.SearchKeyRefresh_TSMI.PerformClick(), Function(D)
                                                                     ' Messages are answered OK; the rebuild dialog lists
                                                                     ' the schedule table.
                                                                     If IsMsg(D) Then Return DialogResult.OK
                                                                     Assert.Contains("スケジュール台帳", Ctl(Of CheckedListBox)(D, "CLB_Table").Items.Cast(Of String))
                                                                     Return Click(D, "OK_Button")
                                                                 End Function)
        Assert.Equal("Dialog_KeyRefresh", Msgs(0))
        Assert.True(ClsPub_DataFile.Is_CheckSearchKeyFile(Info))
        ' The rebuild recreates nine key files.
        Assert.Equal(9, KeyFiles().Length)
        Run(Sub() F.TSMI_New.PerformClick())
        Run(Sub() Type(F.Txt_No, "1"))
        Assert.Equal("鍵", F.Txt_Subject.Text)
        ' automatic: a spoilt key file is rebuilt when the next start activates the window
        Run(Sub() F.Close())
        Dim Key0 As String = KeyFiles().Single(Function(X) Path.GetFileName(X).StartsWith("MessageInfo01_Key0"))
        ' Spoils key 0 while the program is closed.
        File.WriteAllText(Key0, "x")
        ' Activation during Start rebuilds the spoilt file.
        Start()
        Assert.NotEqual("x", File.ReadAllText(Key0))
        Assert.True(ClsPub_DataFile.Is_CheckSearchKeyFile(ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo)))
    End Sub

    <Fact>
    Public Sub DisplayHelpAndEnd()
        ' the version box: 1.0.0 without Version.xml, else what the next start reads from it
        Assert.Equal("スケジュール自動メール送信ツール バージョン 1.0.0", About())
        ' Version.xml is read at start, so it is written before the restart. Finally removes it so
        ' it does not affect later tests.
        Dim StrVersion As String = Path.Combine(New NSDFile().GetMyPath(), "Version.xml")
        Try
            File.WriteAllText(StrVersion, "<?xml version=""1.0""?><NSDSystemCommon><VersionMajorNo>2</VersionMajorNo><VersionMinorNo>3</VersionMinorNo><VersionRevisionNo>4</VersionRevisionNo></NSDSystemCommon>")
            Run(Sub() F.Close())
            Start()
            Assert.Equal("スケジュール自動メール送信ツール バージョン 2.3.4", About())
        Finally
            File.Delete(StrVersion)
        End Try
        ' the display menu, and the colours chosen are written to ClientInfo.NSD
        F.TSMI_Visible.PerformClick()
        Dim Client As String = Directory.GetFiles(ClsPub_PgInfo.Str_SystemClientDataFolder, "ClientInfo.NSD", SearchOption.AllDirectories).Single()
        Assert.Equal({"Dialog_Color"}, Run(Sub() F.TSMI_DispColor.PerformClick(), Function(D)
                                                                                      Ctl(Of ComboBox)(D, "Cmb_TitleForColor").SelectedItem = "Red"
                                                                                      Ctl(Of ComboBox)(D, "Cmb_ChangeBackColor").SelectedItem = "LightYellow"
                                                                                      Return Click(D, "OK_Button")
                                                                                  End Function))
        Assert.Equal(Color.Red.ToArgb(), ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor.ToArgb())
        Assert.Contains("Red", File.ReadAllText(Client))
        Dim Saved As New ClsSystemMain.NSDPgInfo
        ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, Saved)
        With Saved.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo
            Assert.Equal({"Red", "LightYellow"}, {.Str_TitleForColor, .Str_ChangeBackColor})
        End With
        ' the help page that ヘルプ opens is in the program folder
        Assert.True(File.Exists(Path.Combine(GetAppPath(), "HELP", "HELP.HTM")), GetAppPath())
        F.TSMI_HELP_Contents.PerformClick()
        ' END with confirmation; the settings are written at close
        File.Delete(Client)
        ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = True
        Assert.Contains("プログラムを終了します。" & vbCrLf & "よろしいですか？", Run(Sub() F.TSMI_End.PerformClick()))
        ' Either state counts as the window having ended.
        Assert.True(F.IsDisposed OrElse Not F.Visible)
        Assert.True(File.Exists(Client))
    End Sub

    ' The version box from the help menu: product name and version.
    Private Function About() As String
        Dim Got As String = Nothing
        Assert.Equal({"SFrm_About"}, Run(Sub() F.TSMI_HELP_Version.PerformClick(), Function(D)
                                                                                       Got = Ctl(Of Label)(D, "Lbl_ProductName").Text & " " & Ctl(Of Label)(D, "Lbl_Version").Text
                                                                                       Return DialogResult.Cancel
                                                                                   End Function))
        Return Got
    End Function
End Class
