Imports System.Reflection

' The main window driven through its own handlers, one job (JOBS.md J1-J27) per test. The form
' runs its real start-up (Load) on the settings and data folders under $HOME; each test starts on
' an empty data folder. Modal windows (message boxes, dialogs) are answered by a timer that ticks
' inside their modal loop.
Public Class MainFormTests
    Implements IDisposable

    Private F As SFrm_MessageMain
    ' Text of every message box (or type name of every other modal window) seen by Run.
    Private ReadOnly Seen As New List(Of String)

    Public Sub New()
        ' no settings, no data and the module state of a fresh process
        For Each Folder In {GetMySystemFolder(), GetSystemServerDataFolder(), GetSystemClientDataFolder()}
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Next
        Start()
    End Sub

    ' A start as the program's: the module state of a fresh process, then Load and activation.
    Private Function Start() As List(Of String)
        ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo
        ClsPub_DataFile = Nothing : ClsPub_Table = Nothing : ClsPub_SystemTableWrite = Nothing
        F = New SFrm_MessageMain
        Dim Msgs = Run(Sub()
                           F.Show()
                           ' activation as a window manager gives it (Xvfb has none)
                           GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {EventArgs.Empty})
                           For I = 1 To 10 : Application.DoEvents() : Threading.Thread.Sleep(30) : Next
                       End Sub)
        Assert.True(F.Visible, String.Join("|", Msgs))
        ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = False
        Return Msgs
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If F.IsDisposed Then Exit Sub
        ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = False
        Run(Sub() F.Close())
    End Sub

    ' Runs a user step; each modal window that opens meanwhile (nested ones too) is handed to
    ' Answer and closed with the result it returns (None: Answer closed it). By default message
    ' boxes are answered Yes and other windows Cancel.
    Private Function Run(Act As Action, Optional Answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim N0 As Integer = Seen.Count
        Dim Busy As New HashSet(Of Form)
        Dim Timers As New List(Of Timer)
        Dim Arm As Action = Nothing
        Arm = Sub()
                  Dim T As New Timer With {.Interval = 30}
                  Timers.Add(T)
                  AddHandler T.Tick, Sub()
                                         Dim Dlg = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(X) X IsNot F AndAlso X.Modal AndAlso X.Visible AndAlso Not Busy.Contains(X))
                                         If Dlg Is Nothing Then Exit Sub
                                         Busy.Add(Dlg) : T.Stop() : Arm()
                                         Dim Fld = Dlg.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         Seen.Add(If(Fld Is Nothing, Dlg.GetType().Name, CStr(Fld.GetValue(Dlg)).TrimEnd("　"c)))
                                         Dim R = If(Fld IsNot Nothing, If(Answer Is Nothing, DialogResult.Yes, Answer(Dlg)), If(Answer Is Nothing, DialogResult.Cancel, Answer(Dlg)))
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
        Return Seen.Skip(N0).ToList()
    End Function

    Private Shared Function IsMsg(D As Form) As Boolean
        Return D.GetType().Name = "MessageBoxForm"
    End Function

    Private Shared Function Ctl(Of T As Control)(Frm As Form, Name As String) As T
        Return CType(Frm.Controls.Find(Name, True)(0), T)
    End Function

    Private Shared Function Click(Frm As Form, Name As String) As DialogResult
        Ctl(Of Button)(Frm, Name).PerformClick()
        Return DialogResult.None
    End Function

    ' Types into a box as a user does: focus in, text, focus out.
    Private Sub Type(Box As Control, Text As String)
        Box.Focus()
        Box.Text = Text
        If Box Is F.Txt_Text Then F.Txt_Subject.Focus() Else F.Txt_Text.Focus()
        Application.DoEvents()
    End Sub

    Private Function Key(K As Keys) As Boolean
        Dim M As New Message
        Return CBool(GetType(SFrm_MessageMain).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, New Object() {M, K}))
    End Function

    ' A key pressed in a box reaches its PreviewKeyDown first, as in the running program.
    Private Sub Press(Box As Control, Key As Keys)
        GetType(Control).GetMethod("OnPreviewKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Box, New Object() {New PreviewKeyDownEventArgs(Key)})
    End Sub

    Private ReadOnly Property K As Object
        Get
            Return ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo
        End Get
    End Property

    ' A schedule as the user fills it: fixed-date deadline, send 1 day before, status ON/OFF.
    Private Sub Fill(Subject As String, Optional Deadline As Date = Nothing, Optional StatusOn As Boolean = True)
        If Deadline = Nothing Then Deadline = Today.AddDays(10)
        Type(F.Txt_Subject, Subject)
        Type(F.Txt_SenderAddress, "to@127.0.0.1")
        F.Cmb_DeadlineStyle.SelectedIndex = 0
        Type(F.Txt_Day01, Deadline.ToString("yyyy/MM/dd"))
        F.Chk_SenderDay01.Checked = True
        F.NUD_SenderDay01.Value = 1
        F.Cmb_UseKind.SelectedIndex = If(StatusOn, 0, 1)
    End Sub

    Private Function Write() As String
        Return String.Join("|", Run(Sub() F.TSMI_Write.PerformClick()))
    End Function

    Private Function Count() As Integer
        Return CInt(ClsPub_DataFile.GetDataCount(ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo), NSDDataFile.NSD_DATA_USE_KIND.USE_UNKNOWN))
    End Function

    ' Two stored schedules, 00001 shown.
    Private Sub TwoStoredFirstShown()
        Fill("一件目") : Write()
        Run(Sub() F.TSMI_New.PerformClick())
        Fill("二件目") : Write()
        Run(Sub() Type(F.Txt_No, "1"))
    End Sub

    <Fact>
    Public Sub J1_StartShowsEmptyNewScheduleInTrial()
        Assert.False(BlnPub_SampleProgram)
        Assert.True(File.Exists(StrPub_ProgramIniFileName), StrPub_ProgramIniFileName & " " & String.Join(" ", Directory.GetFileSystemEntries(GetMySystemFolder())))
        Assert.True(File.Exists(Path.Combine(ClsPub_PgInfo.Str_SystemDataFolder, StrPub_SystemIniFileName)), String.Join(" ", Directory.GetFileSystemEntries(ClsPub_PgInfo.Str_SystemDataFolder)) & StrPub_SystemIniFileName)
        Assert.True(File.Exists(GetServerAccountInfoFileName()))
        Assert.NotEmpty(Directory.GetFiles(ClsPub_PgInfo.Str_SystemDataFolder, "MessageInfo01*", SearchOption.AllDirectories))
        Dim Names As String = String.Join(" ", F.P_KeyInfo.Controls.Cast(Of Control).Select(Function(C) C.Text))
        For Each Name In {"支援", "新規", "登録", "コピー", "終了"}
            Assert.Contains(Name, Names)
        Next
        Assert.Equal("00001", F.Txt_No.Text)
        Assert.Equal("", F.Txt_Subject.Text)
        Assert.Equal("新規", F.Lbl_EditKind.Text)
        ' what the designer hides stays hidden
        Assert.False(F.GB_Search.Visible OrElse F.Btn_Memo.Visible OrElse F.TSMI_EAddress.Visible OrElse F.TSMI_InputTxtSize.Visible OrElse F.TSMI_DispSize.Visible)
    End Sub

    <Fact>
    Public Sub J2_J5_J16_J17_WriteNewReopenByNumberKeepsEdits()
        Fill("月次報告", Today.AddDays(10))
        Assert.Equal(Color.LightBlue, F.BackColor)
        Assert.Contains(Today.AddDays(9).ToString("yyyy/MM/dd"), F.Lbl_Next_SenderYMD_Value.Text)
        Assert.Contains("登録しました。", Write())
        Run(Sub() F.TSMI_New.PerformClick())
        Assert.Equal("00002", F.Txt_No.Text)
        Assert.Equal("", F.Txt_Subject.Text)
        Fill("停止中", Today.AddDays(5), False)
        Assert.Equal(SystemColors.Control, F.BackColor)
        Assert.Equal("", F.Lbl_Next_SenderYMD_Value.Text.Trim())
        Write()
        Run(Sub() F.TSMI_New.PerformClick())
        ' J5: a number typed and left opens the stored schedule
        Run(Sub() Type(F.Txt_No, "1"))
        Assert.Equal("00001", F.Txt_No.Text)
        Assert.Equal("月次報告", F.Txt_Subject.Text)
        Assert.Equal("編集", F.Lbl_EditKind.Text)
        ' S1: passing through the number box keeps an unsaved edit
        Type(F.Txt_Subject, "変更中")
        Run(Sub() Type(F.Txt_No, F.Txt_No.Text))
        Assert.Equal("変更中", F.Txt_Subject.Text)
    End Sub

    <Fact>
    Public Sub J4_WriteRefusesMissingFieldsDuplicateNumberAndFourthScheduleInTrial()
        Assert.False(F.TSMI_Write.Enabled)
        Type(F.Txt_SenderAddress, "to@127.0.0.1")
        Assert.Contains("「件名」を入力してください。", Write())
        Type(F.Txt_Subject, "件名")
        Type(F.Txt_SenderAddress, "")
        Assert.Contains("「送信先」を入力してください。", Write())
        Type(F.Txt_SenderAddress, "to@127.0.0.1")
        Assert.Contains("期日が指定されていません。", Write())
        F.Chk_SenderDay01.Checked = True
        Assert.Contains("登録しました。", Write())
        ' the number of a stored schedule, written without leaving the box
        Run(Sub() F.TSMI_New.PerformClick())
        Fill("重複")
        F.Txt_No.Text = "00001"
        Assert.Contains("同一", Write())
        For I = 2 To 3
            Run(Sub() F.TSMI_New.PerformClick())
            Fill("予定" & I)
            Write()
        Next
        Assert.Equal(3, Count())
        Run(Sub() F.TSMI_New.PerformClick())
        Fill("四件目")
        Assert.Contains("試用状態ではスケジュールは3件まで", Write())
        Assert.Equal(3, Count())
    End Sub

    <Fact>
    Public Sub J3_J27_CopyKeyAndFunctionKeys()
        Fill("元の予定")
        Run(Sub() Key(K.Int_Key_Write))
        Run(Sub() Type(F.Txt_No, "1"))
        Assert.Contains("表示中のデータを元に、新しいデータを作成しまか？", Run(Sub() Key(K.Int_Key_LookFolder)))
        Assert.Equal("新規", F.Lbl_EditKind.Text)
        Assert.Equal("00002", F.Txt_No.Text)
        Assert.Equal("元の予定", F.Txt_Subject.Text)
        Run(Sub() Key(K.Int_Key_Write))
        Assert.Equal(2, Count())
        Run(Sub() Key(K.Int_Key_NEWData))
        Assert.Equal("00003", F.Txt_No.Text)
        ' the help key in the number box opens the help list
        Assert.Contains("SFrm_HelpList", Run(Sub() Press(F.Txt_No, K.Int_Key_HELPList)))
        ' END asks (J26) and No keeps the window
        ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = True
        Assert.Contains("プログラムを終了します。" & vbCrLf & "よろしいですか？", Run(Sub() Key(K.Int_Key_END), Function(D) DialogResult.No))
        Assert.False(F.IsDisposed)
    End Sub

    <Fact>
    Public Sub J6_J9_HelpListChoiceAndDeleteMovesOn()
        TwoStoredFirstShown()
        ' J6: both rows chosen in the help list; the first is shown (S3 below)
        Assert.Contains("SFrm_HelpList", Run(Sub() F.Btn_HelpList.PerformClick(), AddressOf PickAll))
        Assert.Equal("一件目", F.Txt_Subject.Text)
        ' J9: delete is offered while the number box has focus
        F.Txt_No.Focus()
        F.TSMI_File.PerformClick()
        Assert.True(F.TSMI_Delete.Enabled)
        Dim Msgs = Run(Sub() F.TSMI_Delete.PerformClick())
        Assert.Contains("スケジュール№：00001", String.Join("|", Msgs))
        Assert.Contains("削除しました。", Msgs)
        Assert.Equal(1, Count())
        ' S3: the deleted schedule has left the screen, the other one of the choice is shown
        Assert.Equal("二件目", F.Txt_Subject.Text)
        Run(Sub() F.TSMI_Delete.PerformClick())
        Assert.Equal("新規", F.Lbl_EditKind.Text)
        Assert.Equal(0, Count())
    End Sub

    ' Help list: every row chosen, OK.
    Private Function PickAll(D As Form) As DialogResult
        If IsMsg(D) Then Return DialogResult.Yes
        For Each LV In D.Controls.Find("LV_List", True).OfType(Of ListView)()
            For Each It As ListViewItem In LV.Items : It.Selected = True : Next
        Next
        Return Click(D, "OK_Button")
    End Function

    <Fact>
    Public Sub J10_NumberChangeRenumbersShownSchedule()
        Fill("番号変更") : Write()
        Run(Sub() Type(F.Txt_No, "1"))
        Assert.True(F.TSMI_ChangeNo.Enabled)
        Dim Msgs = Run(Sub() F.TSMI_ChangeNo.PerformClick(), Function(D)
                                                                 Select Case D.GetType().Name
                                                                     Case "Dialog_ChangeNo"
                                                                         Return Click(D, "OK_Button")
                                                                     Case "Dialog_InputCode"
                                                                         Ctl(Of TextBox)(D, "Txt_Code").Text = "00050"
                                                                         Return Click(D, "OK_Button")
                                                                 End Select
                                                                 Return DialogResult.Yes
                                                             End Function)
        Assert.Equal({"Dialog_ChangeNo", "Dialog_InputCode", "スケジュール№を変更しました。"}, Msgs)
        Assert.Equal("00050", F.Txt_No.Text)
        Run(Sub() F.TSMI_New.PerformClick())
        Run(Sub() Type(F.Txt_No, "50"))
        Assert.Equal("番号変更", F.Txt_Subject.Text)
    End Sub

    <Fact>
    Public Sub J11_J13_J14_J18_BodyAddressBookAndLineColour()
        ' J11: 編集 opens the body editor; its text comes back to 本文
        Run(Sub() F.Btn_Text.PerformClick(), Function(D)
                                                  Ctl(Of TextBox)(D, "Txt_Memo").Text = "本文一行目" & vbCrLf & "二行目"
                                                  Return Click(D, "OK_Button")
                                              End Function)
        Assert.Equal("本文一行目" & vbCrLf & "二行目", F.Txt_Text.Text)
        ' J14 then J13: an address is added to the book and picked
        Type(F.Txt_SenderAddress, "first@127.0.0.1")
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
        Assert.Equal("first@127.0.0.1;宛先 <book@127.0.0.1>", F.Txt_SenderAddress.Text)
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(GetServerAccountInfoFileName()), "EAddress.NSD")))
        ' J18: a line colour is chosen
        Run(Sub() F.Btn_LineColor.PerformClick(), Function(D)
                                                       Dim Cmb = Ctl(Of ComboBox)(D, "Cmb_ListColor")
                                                       Cmb.SelectedIndex = Cmb.Items.Count - 1
                                                       Return Click(D, "OK_Button")
                                                   End Function)
        Assert.NotEqual(Color.White.ToArgb(), F.Btn_LineColor.BackColor.ToArgb())
        Type(F.Txt_Subject, "色付き")
        F.Chk_SenderDay01.Checked = True
        Type(F.Txt_Day01, Today.AddDays(3).ToString("yyyy/MM/dd"))
        Assert.Contains("登録しました。", Write())
        Run(Sub() Type(F.Txt_No, "1"))
        Assert.Equal("本文一行目" & vbCrLf & "二行目", F.Txt_Text.Text)
        Assert.NotEqual(Color.White.ToArgb(), F.Btn_LineColor.BackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub J15_J16_DeadlineStylesCalendarAndNextSendDay()
        F.Cmb_DeadlineStyle.SelectedIndex = 2
        Assert.True(F.P_Day02.Visible)
        Assert.False(F.P_Day01.Visible)
        Dim Day As Date = Today.AddDays(20)
        Type(F.Txt_Day02_Day, Day.Day.ToString())
        F.Chk_SenderDay01.Checked = True
        F.NUD_SenderDay01.Value = 20
        F.Cmb_UseKind.SelectedIndex = 0
        ' monthly on Day's day, 20 days before: the next send day is today at the latest in a month
        Dim Shown As Date = CDate(F.Lbl_Next_SenderYMD_Value.Text)
        Assert.InRange(Shown, Today, Today.AddMonths(1).AddDays(1))
        ' fixed date picked with the calendar button
        F.Cmb_DeadlineStyle.SelectedIndex = 0
        Assert.True(F.P_Day01.Visible)
        Run(Sub() F.Btn_Day01_Help.PerformClick(), Function(D)
                                                        Ctl(Of MonthCalendar)(D, "MC_1").SetDate(Today.AddDays(30))
                                                        Return Click(D, "OK_Button")
                                                    End Function)
        F.Txt_Day01.Focus() : F.Txt_Text.Focus()
        Assert.Equal(Today.AddDays(30), CDate(F.Txt_Day01.Text))
        F.Chk_SenderDay02.Checked = True
        F.NUD_SenderDay02.Value = 5
        Assert.Equal(Today.AddDays(10), CDate(F.Lbl_Next_SenderYMD_Value.Text))
    End Sub

    <Fact>
    Public Sub J19_J20_J21_AccountAndOptionDialogsSave()
        Dim Opened = Run(Sub() F.TSMI_Account.PerformClick(), Function(D)
                                                      If IsMsg(D) Then Return DialogResult.Yes
                                                      If D.GetType().Name = "Account_Server" Then
                                                          Ctl(Of TextBox)(D, "Txt_TimeOut").Text = "30"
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
        Assert.Equal({"Account", "Account_Server"}, Opened)
        ' reopened, the dialog shows what was saved
        Dim Got As String = Nothing
        Run(Sub() F.TSMI_Account.PerformClick(), Function(D)
                                                      Got = Ctl(Of TextBox)(D, "Txt_SmtpServer").Text & ":" & Ctl(Of TextBox)(D, "Txt_Port").Text
                                                      Return DialogResult.Cancel
                                                  End Function)
        Assert.Equal("127.0.0.1:2525", Got)
        ' J21: the send log setting
        Dim LogFile As String = Path.Combine(ClsPub_PgInfo.Str_SystemDataFolder, "send.LOG")
        Run(Sub() F.TSMI_Option.PerformClick(), Function(D)
                                                     Ctl(Of CheckBox)(D, "Chk_Log").Checked = True
                                                     Ctl(Of TextBox)(D, "Txt_Log").Text = LogFile
                                                     Return Click(D, "OK_Button")
                                                 End Function)
        ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, ClsPub_PgInfo)
        Assert.Equal(LogFile, ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName)
        ' J22: 送信ログ表示 is offered once the log file exists
        F.TSMI_Tool.PerformClick()
        Assert.False(F.TSMI_OpenLogFile.Enabled)
        File.WriteAllText(LogFile, "")
        F.TSMI_Tool.PerformClick()
        Assert.True(F.TSMI_OpenLogFile.Enabled)
    End Sub

    <Fact>
    Public Sub J23_J24_J25_J26_ToolsDisplayHelpAndEnd()
        Assert.Contains("Dialog_KeyRefresh", Run(Sub() F.SearchKeyRefresh_TSMI.PerformClick()))
        ' J23 automatic: a spoilt key file is rebuilt when the next start activates the window
        Run(Sub() F.Close())
        Dim Key0 As String = Directory.GetFiles(GetSystemServerDataFolder(), "MessageInfo01_Key0*", SearchOption.AllDirectories).Single()
        File.WriteAllText(Key0, "x")
        Start()
        Assert.NotEqual("x", File.ReadAllText(Key0))
        F.TSMI_Visible.PerformClick()
        Assert.Contains("Dialog_Color", Run(Sub() F.TSMI_DispColor.PerformClick()))
        Assert.Contains("SFrm_About", Run(Sub() F.TSMI_HELP_Version.PerformClick()))
        F.TSMI_HELP_Contents.PerformClick()
        ' J26: END with confirmation; the settings are written at close
        Dim Client As String = Directory.GetFiles(ClsPub_PgInfo.Str_SystemClientDataFolder, "ClientInfo.NSD", SearchOption.AllDirectories).Single()
        File.Delete(Client)
        ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = True
        Assert.Contains("プログラムを終了します。" & vbCrLf & "よろしいですか？", Run(Sub() F.TSMI_End.PerformClick()))
        Assert.True(F.IsDisposed OrElse Not F.Visible)
        Assert.True(File.Exists(Client))
    End Sub
End Class
