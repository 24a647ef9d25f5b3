Imports UseKind = NSDDataFile.NSD_DATA_USE_KIND

''' <summary>
''' The forms the main window opens (help list, number change, key rebuild, colours, version, splash),
''' each set up as its caller sets it up, shown on the virtual display and driven through its handlers.
''' Modal steps (Dialog_InputCode, message boxes) are answered by ModalScript from the modal loop.
''' </summary>
Public Class FormTests
    Implements IDisposable

    Private ReadOnly StrFolder As String = Path.Combine(Path.GetTempPath(), "FormTests_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly ClsKeepPgInfo As ClsSystemMain.NSDPgInfo = Mdl_Common.ClsPub_PgInfo
    Private ReadOnly ClsKeepTableWrite As NSDSystemTableWrite = Mdl_Common.ClsPub_SystemTableWrite
    Private Info As NSDDataFile.NSD_DataFileInfo
    Private Ids(2) As Long

    Public Sub New()
        Mdl_Common.ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo
        Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder = StrFolder
        Mdl_Common.ClsPub_PgInfo.Str_SystemClientDataFolder = Path.Combine(StrFolder, "Client")
        Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo = {0, 0, 5, 5}
        Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Bln_MasterTable_MasterCountNo = {False, False, True, True}
        Mdl_Common.ClsPub_SystemTableWrite = Nothing
        ' As SFrm_Main_Load: the status names, then the record store.
        Mdl_Common.ClsPub_Table = New NSDSystemTable
        Mdl_Common.ClsPub_Table.SetUsedDispName(True, UseKind.KIND_INCOME, "ON")
        Mdl_Common.ClsPub_Table.SetUsedDispName(True, UseKind.KIND_PAY, "OFF")
        Using ClsInit As New Cls_Main_Init
            Assert.True(ClsInit.InitDataFileInfo(StrFolder, Path.Combine(StrFolder, "Client"), Cls_Main_Init.NSD_Program_Style.PG_DataWrite))
        End Using
        Info = ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo)
        Dim StrColors() As String = {"White", "Red", "Yellow"}
        For i As Integer = 0 To 2
            Dim ClsData As New NSDSystemTable.NSDTbl_MessageInfo
            ClsData.Str_No = "0000" & (i + 1)
            ClsData.Str_Subject = "件名" & (i + 1)
            ClsData.Str_ListColor = StrColors(i)
            ClsData.Int_UseKind = If(i = 2, 30, 10)
            Dim LngIds() As Long = {0}
            Assert.True(ClsPub_DataFile.Write_DataFile(New Object() {ClsData}, New Integer() {0}, New NSDDataFile.NSD_FILE_NO() {Info.FileNo}, LngIds, Nothing))
            Ids(i) = LngIds(0)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClsPub_DataFile.Dispose()
        ClsPub_DataFile = Nothing
        Mdl_Common.ClsPub_PgInfo = ClsKeepPgInfo
        Mdl_Common.ClsPub_SystemTableWrite = ClsKeepTableWrite
        Directory.Delete(StrFolder, True)
    End Sub

    Private Function ReadNo(ByVal LngId As Long) As NSDSystemTable.NSDTbl_MessageInfo
        Dim ObjData As Object = Nothing
        Assert.True(ClsPub_DataFile.Read_DataFile(ObjData, 0, Info.FileNo, LngId, Nothing))
        Return CType(ObjData, NSDSystemTable.NSDTbl_MessageInfo)
    End Function

    ''' <summary>Answers modal forms in turn: each step waits for a visible form of its type name.</summary>
    Private Class ModalScript
        Implements IDisposable
        Private ReadOnly ClsSteps As New Queue(Of Tuple(Of String, Action(Of Form)))
        Private WithEvents Tmr As New Windows.Forms.Timer With {.Interval = 100}
        Private ReadOnly ClsWatch As Stopwatch = Stopwatch.StartNew()

        Public Function Expect(ByVal StrFormType As String, ByVal ClsStep As Action(Of Form)) As ModalScript
            ClsSteps.Enqueue(Tuple.Create(StrFormType, ClsStep))
            Tmr.Start()
            Return Me
        End Function

        Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
            If ClsSteps.Count = 0 Then Tmr.Stop() : Exit Sub
            If ClsWatch.Elapsed.TotalSeconds > 20 Then
                ' A step that never comes: cancel what is open so the test fails instead of hanging.
                For Each ClsForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If ClsForm.Modal Then ClsForm.DialogResult = DialogResult.Cancel
                Next
                Exit Sub
            End If
            For Each ClsForm As Form In Application.OpenForms
                If ClsForm.Visible AndAlso ClsForm.GetType().Name = ClsSteps.Peek().Item1 Then
                    ' Run after the tick returns: a step that opens a modal form must not hold the timer.
                    Dim ClsStep As Action(Of Form) = ClsSteps.Dequeue().Item2
                    ClsForm.BeginInvoke(ClsStep, ClsForm)
                    Exit Sub
                End If
            Next
        End Sub

        Public ReadOnly Property Done As Boolean
            Get
                Return ClsSteps.Count = 0
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Tmr.Dispose()
        End Sub
    End Class

    Private Shared Sub Answer(ByVal ClsForm As Form, ByVal IntResult As DialogResult)
        ClsForm.DialogResult = IntResult
    End Sub

    Private Shared Sub EnterCode(ByVal ClsForm As Form, ByVal StrCode As String)
        CType(ClsForm, Dialog_InputCode).Txt_Code.Text = StrCode
        CType(ClsForm, Dialog_InputCode).OK_Button.PerformClick()
    End Sub

    Private Shared Function RowTexts(ByVal ClsList As ListView) As String()
        Return ClsList.Items.Cast(Of ListViewItem).Select(Function(x) x.Text).ToArray()
    End Function

    <Fact>
    Public Sub HelpList_ShowsColouredSchedules_FiltersToOff_ReturnsChosen_DeletesOne()
        ' Set up as Btn_HelpList_Click_Sub does.
        Dim IntResults As New List(Of SFrm_HelpList.NSD_HELPLIST_RESULT_STYLE)
        Using ClsFrm As New SFrm_HelpList
            With ClsFrm
                .Title = "スケジュール一覧" : .FileInfo = Info : .SearchInfoNo = 0 : .UseKind = True : .MultiSelect = True
                .UsedKindStyle = SFrm_HelpList.NSD_HELP_USEDKIND_STYLE.STYLE_OK_STOP
                .UsedDispName_Title = "状態"
                Dim UseDisp As String = Nothing
                ClsPub_Table.SetUsedDispName(False, UseKind.USE_OK, UseDisp) : .UsedDispName_Ok = UseDisp
                ClsPub_Table.SetUsedDispName(False, UseKind.USE_STOP, UseDisp) : .UsedDispName_STOP = UseDisp
                .UsedAddAll = True : .UsedChangeSearch = True : .AutoSearch = True : .AutoSearchChangeSearchKind = True
                .SetDeleteButton = True : .SetColorButton = True : .SetLineBackColor = True : .DataColorFieldName = "Str_ListColor"
                .CallReadID = Ids(0)
                AddHandler .Event_HelpListResult, Sub(s, e) IntResults.Add(e)
                .Show()
                Application.DoEvents()

                Assert.Equal({"00001", "00002", "00003"}, RowTexts(.LV_List))
                Assert.Equal({"White", "Red", "Yellow"}, .LV_List.Items.Cast(Of ListViewItem).Select(Function(x) x.BackColor.Name).ToArray())
                Assert.Equal({"全て", "ON", "OFF"}, .Cmb_UsedKind.Items.Cast(Of String).ToArray())

                .Cmb_UsedKind.SelectedIndex = 2
                Assert.Equal({"00003"}, RowTexts(.LV_List))
                Assert.Equal("OFF", .LV_List.Items(0).SubItems(.LV_List.Columns.Count - 1).Text)
                .Cmb_UsedKind.SelectedIndex = 0
                .Txt_Search.Text = "00002"
                Assert.Equal({"00002"}, RowTexts(.LV_List))
                .Txt_Search.Text = ""

                ' The record shown by the caller is deleted inside the list.
                .LV_List.SelectedItems.Clear()
                .LV_List.Items(0).Selected = True
                Assert.True(.DeleteSelectedData())
                Assert.Equal({"00002", "00003"}, RowTexts(.LV_List))
                Assert.Equal(2, ClsPub_DataFile.GetDataCount(Info, UseKind.USE_UNKNOWN))
                Assert.Equal(SFrm_HelpList.NSD_CALLS_DATACHANGE_STYLE.Style_DataDelete, .CallChangeDataStyle)

                ' Both rows chosen: OK returns their keys in list order.
                .LV_List.Items(0).Selected = True
                .LV_List.Items(1).Selected = True
                .OK_Button.PerformClick()
                Assert.Equal(DialogResult.OK, .DialogResult)
                Assert.Equal({Ids(1), Ids(2)}, .SearchKeyList.Select(Function(x) x.Int64_RecodeNo).ToArray())
            End With
        End Using
        Assert.Equal({SFrm_HelpList.NSD_HELPLIST_RESULT_STYLE.Style_OK}, IntResults.ToArray())
    End Sub

    <Fact>
    Public Sub HelpList_ColourButton_WritesTheColourAndReportsTheChange()
        Using ClsFrm As New SFrm_HelpList
            With ClsFrm
                .Title = "スケジュール一覧" : .FileInfo = Info : .SetColorButton = True : .SetLineBackColor = True
                .DataColorFieldName = "Str_ListColor" : .CallReadID = Ids(1)
                .Show()
                Application.DoEvents()
                ' The default used-kind style lists ON schedules only.
                Assert.Equal({"00001", "00002"}, RowTexts(.LV_List))
                .LV_List.SelectedItems.Clear()
                .LV_List.Items(1).Selected = True
                Using ClsScript As ModalScript = New ModalScript().Expect("Dialog_HelpListColor", Sub(f)
                                                                               CType(f, Dialog_HelpListColor).Cmb_ListColor.SelectedItem = "Blue"
                                                                               CType(f, Dialog_HelpListColor).OK_Button.PerformClick()
                                                                           End Sub)
                    .Btn_Color.PerformClick()
                    Assert.True(ClsScript.Done)
                End Using
                Assert.Equal("Blue", ReadNo(Ids(1)).Str_ListColor)
                Assert.Equal(Color.Blue.ToArgb(), .LV_List.Items(1).BackColor.ToArgb())
                Assert.Equal(SFrm_HelpList.NSD_CALLS_DATACHANGE_STYLE.Style_DataChange, .CallChangeDataStyle)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ChangeNo_RenamesTheSchedule_AndRefusesAnExistingNumber()
        ' Set up as TSMI_ChangeNo_Click does.
        Using ClsFrm As New Dialog_ChangeNo
            With ClsFrm
                .TitleName = "スケジュール№の変更"
                .RecodeNoS = {Ids(0), 0}
                .RecodeNo = Ids(0)
                .TableNo = NSDSystemTable.TableNo.Tbl_MessageInfo
                .FileNoS = {Info.FileNo}
                .FileInfo = Info
                .ChangeDataStyle = Dialog_ChangeNo.NSD_ChangeDataStyle.Style_OneTableData
                .Show()
                Application.DoEvents()
                Assert.Equal("00001", .Txt_NowNo.Text)

                ' An existing number: Dialog_InputCode refuses it and stays open for another.
                Using ClsScript As ModalScript = New ModalScript().
                        Expect("Dialog_InputCode", Sub(f) EnterCode(f, "00002")).
                        Expect("MessageBoxForm", Sub(f) Answer(f, DialogResult.OK)).
                        Expect("Dialog_InputCode", Sub(f) EnterCode(f, "00007")).
                        Expect("MessageBoxForm", Sub(f) Answer(f, DialogResult.OK))
                    .OK_Button.PerformClick()
                    Assert.True(ClsScript.Done)
                End Using
                Assert.Equal(DialogResult.OK, .DialogResult)
            End With
        End Using
        Assert.Equal("00007", ReadNo(Ids(0)).Str_No)
        Assert.Equal("件名1", ReadNo(Ids(0)).Str_Subject)
        Assert.Equal("00002", ReadNo(Ids(1)).Str_No)
    End Sub

    <Fact>
    Public Sub KeyRefresh_RecreatesDeletedKeyFiles_AutomaticAndFromTheMenu()
        Dim StrMessage As String = Path.Combine(StrFolder, "Message")
        For Each StrRun As String In {"auto", "menu"}
            For Each StrFile In Directory.GetFiles(StrMessage, "MessageInfo01_Key*.CYRIBEX")
                File.Delete(StrFile)
            Next
            Assert.False(ClsPub_DataFile.Is_CheckSearchKeyFile(Info))
            Using ClsFrm As New Dialog_KeyRefresh
                If StrRun = "auto" Then
                    ' As Timer_AutoSearchKeyRefresh_Tick: it rebuilds and closes by itself.
                    ClsFrm.AutoRefresh = True
                    ClsFrm.AutoRefreshFileInfo = Info
                    Assert.Equal(DialogResult.OK, ClsFrm.ShowDialog())
                Else
                    Using ClsScript As ModalScript = New ModalScript().
                            Expect("Dialog_KeyRefresh", Sub(f) CType(f, Dialog_KeyRefresh).OK_Button.PerformClick()).
                            Expect("MessageBoxForm", Sub(f) Answer(f, DialogResult.OK))
                        Assert.Equal(DialogResult.OK, ClsFrm.ShowDialog())
                    End Using
                    Assert.Contains("スケジュール台帳", ClsFrm.CLB_Table.Items.Cast(Of String))
                End If
            End Using
            Assert.True(ClsPub_DataFile.Is_CheckSearchKeyFile(Info))
            Assert.Equal(9, Directory.GetFiles(StrMessage, "MessageInfo01_Key*.CYRIBEX").Length)
        Next
    End Sub

    <Fact>
    Public Sub ColourDialog_WritesTheChoiceToClientInfo()
        Dim StrKeepProgram As String = StrPub_ProgramIniFileName
        Dim StrKeepSystem As String = StrPub_SystemIniFileName
        Try
            StrPub_ProgramIniFileName = Path.Combine(StrFolder, "App.In2")
            StrPub_SystemIniFileName = "App.NSD"
            Mdl_SystemMain.WriteProgramIni(ClsPub_PgInfo, StrPub_ProgramIniFileName, StrPub_SystemIniFileName, False)
            Using ClsFrm As New Dialog_Color
                ClsFrm.Show()
                Application.DoEvents()
                ClsFrm.Cmb_TitleForColor.SelectedItem = "Red"
                ClsFrm.Cmb_ChangeBackColor.SelectedItem = "LightYellow"
                ClsFrm.OK_Button.PerformClick()
                Assert.Equal(DialogResult.OK, ClsFrm.DialogResult)
            End Using
            Assert.Equal(Color.Red.ToArgb(), ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor.ToArgb())

            ' A fresh read of the settings (the next start) finds them in ClientInfo.NSD.
            Dim StrClient As String = File.ReadAllText(Path.Combine(StrFolder, "Client", "ClientInfo.NSD"))
            Assert.Contains("Red", StrClient)
            Mdl_Common.ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo
            Mdl_SystemMain.ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, Mdl_Common.ClsPub_PgInfo)
            With Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo
                Assert.Equal("Red", .Str_TitleForColor)
                Assert.Equal("LightYellow", .Str_ChangeBackColor)
            End With
        Finally
            StrPub_ProgramIniFileName = StrKeepProgram
            StrPub_SystemIniFileName = StrKeepSystem
        End Try
    End Sub

    <Fact>
    Public Sub About_ShowsTheVersionOfVersionXml_Or100()
        Dim StrVersion As String
        Using ClsFile As New NSDFile
            StrVersion = Path.Combine(ClsFile.GetMyPath(), "Version.xml")
        End Using
        Try
            File.WriteAllText(StrVersion, "<?xml version=""1.0""?><NSDSystemCommon><VersionMajorNo>2</VersionMajorNo><VersionMinorNo>3</VersionMinorNo><VersionRevisionNo>4</VersionRevisionNo></NSDSystemCommon>")
            For Each StrExpected As String In {"バージョン 2.3.4", "バージョン 1.0.0"}
                ' As SFrm_Main_Load reads it at start, then TSMI_HELP_Version_Click.
                System_Initialize(CstClsStr_SystemName, True)
                Using ClsFrm As New SFrm_About
                    ClsFrm.Show()
                    Application.DoEvents()
                    Assert.Equal("スケジュール自動メール送信ツール", ClsFrm.Lbl_ProductName.Text)
                    Assert.Equal(StrExpected, ClsFrm.Lbl_Version.Text)
                End Using
                File.Delete(StrVersion)
            Next
        Finally
            If File.Exists(StrVersion) Then File.Delete(StrVersion)
        End Try
    End Sub

    <Fact>
    Public Sub Splash_TakesMessagesFromAnotherThread()
        ' My.Application runs the splash on a thread of its own; the main form's Load calls it.
        Dim ClsSplash As New SplashScreen1
        Dim ClsThread As New Threading.Thread(Sub() Application.Run(ClsSplash))
        ClsThread.SetApartmentState(Threading.ApartmentState.STA)
        ClsThread.Start()
        For i As Integer = 0 To 100
            If ClsSplash.IsHandleCreated AndAlso ClsSplash.Visible Then Exit For
            Threading.Thread.Sleep(50)
        Next
        ClsSplash.SetInitMessage("IMAGE OFF")
        ClsSplash.SetInitMessage("プログラムの初期データを読み込み中。")
        Assert.False(ClsSplash.P_Image.Visible)
        Assert.Equal("プログラムの初期データを読み込み中。", ClsSplash.Lbl_Message.Text)
        ClsSplash.SetInitMessage("IMAGE ON")
        Assert.True(ClsSplash.P_Image.Visible)
        ClsSplash.Invoke(New Action(AddressOf ClsSplash.Close))
        Assert.True(ClsThread.Join(5000))
    End Sub
End Class
