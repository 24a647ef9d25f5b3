''' <summary>起動・設定レイヤー：設定ファイル・データフォルダー</summary>
<Collection("ProgramSettings")>
Public Class SettingsTests

    ''' <summary>
    ''' Serializes the object with an XmlSerializer for its runtime type, so one string comparison
    ''' covers every public read-write field and array element; a setting that the write or the read
    ''' drops or changes shows up as a difference in the text.
    ''' </summary>
    Private Shared Function ToXml(ByVal Obj As Object) As String
        Using ClsSw As New StringWriter
            Call New Xml.Serialization.XmlSerializer(Obj.GetType()).Serialize(ClsSw, Obj)
            Return ClsSw.ToString()
        End Using
    End Function

    <Fact>
    Public Sub WriteProgramIni_ThenReadProgramIni_GivesBackEverySetting()
        ' TempData saves the shared module settings, points them at a fresh temporary folder, and
        ' puts them back and deletes the folder when disposed.
        Using Data As New TempData
            Dim StrDir As String = Data.Folder
            Dim ClsPg As New ClsSystemMain.NSDPgInfo
            Mdl_Common.ClsPub_PgInfo = ClsPg
            ClsPg.Str_SystemDataFolder = Path.Combine(StrDir, "data")
            ClsPg.Str_SystemClientDataFolder = Path.Combine(StrDir, "client")
            ClsPg.Str_SystemPrinterInfoFolder = Path.Combine(StrDir, "printer")
            With ClsPg.Cls_SystemInfo
                ' Each array mixes default and non-default values so that a value moved to the
                ' wrong index, or reset, changes the XML.
                .Int_MasterTable_MasterCountNo = {0, 0, 5, 7}
                .Bln_MasterTable_MasterCountNo = {False, True, True, False}
                .Bln_LogFileName = True
                .Str_LogFileName = Path.Combine(StrDir, "ログ", "送信.LOG")
                .Str_BeforeLogFileWriteYMD = "2024/05/01"
                .Bln_PgEndMsg = False
                .Bln_LastDataInputWrite = True
                .Cls_SystemKeyInfo.Int_Key_Write = Keys.F9
                With .Cls_SystemCliantInfo
                    .Int_Help_SearchKeyNo = {2, 0, 1, 3}
                    ' The Nothing element checks that a null entry inside an array reads back as
                    ' Nothing and not as an empty string.
                    .Str_Help_SearchStringNo = {"4", "x", Nothing, "6"}
                    .Bln_Help_AutoStringCheck = {True, False, True, True}
                    .Str_Help_ColumnsWidth = {"40;200", ";", ";", ";"}
                    .Str_Help_FormSize = {"1,2,3", ",,", ",,", ",,"}
                    .Int_DispMonthCount = 2
                    ' Non-default enum values, so a field that falls back to its default on
                    ' reading is caught.
                    .Cls_DispSize.Int_DispSize = NSDClass.NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE.STATE_LARGE
                    .Cls_DispSize.Int_InputTextSize = NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_03
                    .Cls_SystemColorInfo.Str_TitleForColor = "Red"
                End With
            End With
            ' The snapshot is taken before the write, so the test also fails if writing changes
            ' the object it was given.
            Dim StrBefore As String = ToXml(ClsPg)
            ' Nothing in the test creates the user folder, so the write has to create it for the
            ' read below to find the file.
            Dim StrIni As String = Path.Combine(StrDir, "user", "App.In2")

            ' The file checks below show that one write splits the settings over three files: this
            ' one, the named file in the data folder and ClientInfo.NSD in the client folder.
            Mdl_SystemMain.WriteProgramIni(ClsPg, StrIni, "App.NSD", False)

            ' Read as the program does: into the shared object, passed ByRef.
            Mdl_Common.ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo
            ' A fresh object is passed, so every value that matches afterwards must have come from
            ' the files.
            Mdl_SystemMain.ReadProgramIni(StrIni, "App.NSD", Mdl_Common.ClsPub_PgInfo)
            Dim ClsRead As ClsSystemMain.NSDPgInfo = Mdl_Common.ClsPub_PgInfo

            Assert.True(File.Exists(Path.Combine(StrDir, "data", "App.NSD")))
            Assert.True(File.Exists(Path.Combine(StrDir, "client", "ClientInfo.NSD")))
            Assert.Equal(StrBefore, ToXml(ClsRead))
            ' Color's properties are read-only, so XmlSerializer writes no content for it; the
            ' colour derived from "Red" has to be checked on its own.
            Assert.Equal(Color.Red.ToArgb(), ClsRead.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub SecondStart_FindsTheDataFolderTheFirstStartChose()
        ' This test writes real per-user files, so it stops unless HOME points into the temporary
        ' folder.
        RequireTemporaryHome()
        ' The shared settings and the program name are saved here and put back in Finally, because
        ' later tests in the collection read them.
        Dim ClsKeep As ClsSystemMain.NSDPgInfo = Mdl_Common.ClsPub_PgInfo
        Dim StrKeepName As String = Mdl_NSDSystemCommonInformation.StrPub_LicenseFileName
        ' A name of its own keeps the settings files apart from any other run under this HOME.
        Dim StrName As String = "SettingsTest_" & Guid.NewGuid().ToString("N")
        Try
            ' First start: no settings yet, so the default per-user data folder is chosen,
            ' created and saved.
            SetSystemLProgramName(StrName)
            Mdl_Common.ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo
            ' With no saved settings yet, this succeeds but leaves the data folder empty, which is
            ' what makes the check below choose the default.
            Assert.True(SetDefaultPgInfo(Mdl_Common.ClsPub_PgInfo))
            Assert.True(String.IsNullOrEmpty(Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder))
            Assert.True(IsSetOkMainDataFolder(Mdl_Common.ClsPub_PgInfo, False, NSDPGName.NSD_ANY_CLIENT.NSD_OK_CLIENT_STYLE.STYLE_NoCheck))
            Dim StrData As String = Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder
            Dim StrClient As String = Mdl_Common.ClsPub_PgInfo.Str_SystemClientDataFolder
            Assert.Equal(GetSystemServerDataFolder(), StrData)
            Assert.True(Directory.Exists(StrData))
            ' The exact string match shows that GetMySystemFolder() already ends in a separator.
            Assert.Equal(GetMySystemFolder() & StrName & ".In2", StrPub_ProgramIniFileName)
            Assert.True(File.Exists(StrPub_ProgramIniFileName))
            Assert.True(File.Exists(Path.Combine(StrData, StrName & ".NSD")))

            ' Second start (either program): the saved folders are read before the check.
            Mdl_Common.ClsPub_PgInfo = New ClsSystemMain.NSDPgInfo
            Assert.True(SetDefaultPgInfo(Mdl_Common.ClsPub_PgInfo))
            Assert.Equal(StrData, Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder)
            Assert.Equal(StrClient, Mdl_Common.ClsPub_PgInfo.Str_SystemClientDataFolder)
            ' On the second start, the check has to keep the folder that was read back, not pick a
            ' new one.
            Assert.True(IsSetOkMainDataFolder(Mdl_Common.ClsPub_PgInfo, False, NSDPGName.NSD_ANY_CLIENT.NSD_OK_CLIENT_STYLE.STYLE_NoCheck))
            Assert.Equal(StrData, Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder)
        Finally
            ' If() turns a Nothing data folder into an empty string, because Path.Combine throws
            ' on a Nothing argument when the test fails before the folder is set.
            For Each StrFile As String In {StrPub_ProgramIniFileName, Path.Combine(If(Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder, ""), StrName & ".NSD")}
                If File.Exists(StrFile) Then File.Delete(StrFile)
            Next
            SetSystemLProgramName(StrKeepName)
            Mdl_Common.ClsPub_PgInfo = ClsKeep
        End Try
    End Sub
End Class
