Imports NSDFileNo = NSDDataFile.NSD_FILE_NO

''' <summary>
''' The record store as the programs set it up (Cls_Main_Init.InitDataFileInfo) with the schedule
''' table class.
''' </summary>
Public Class DataFileTests
    Implements IDisposable

    Private ReadOnly Data As New TempData
    Private ReadOnly StrToday As String = Now.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
    Private Info As NSDDataFile.NSD_DataFileInfo

    Public Sub New()
        Info = Data.OpenStore()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Data.Dispose()
    End Sub

    Private Function Schedule(ByVal No As String, ByVal NextYMD As String, ByVal UseKind As Integer) As NSDSystemTable.NSDTbl_MessageInfo
        Schedule = New NSDSystemTable.NSDTbl_MessageInfo
        Schedule.Str_No = No
        Schedule.Str_Subject = "件名" & No
        Schedule.Str_Next_SenderYMD = NextYMD
        Schedule.Int_UseKind = UseKind
    End Function

    <Fact>
    Public Sub DuplicateNumberAndStaleWriteRefused()
        Dim Id As Long = 0
        Assert.True(WriteRecord(Info, Schedule("00001", StrToday, 10), Id))
        Dim Other As Long = 0
        Assert.False(WriteRecord(Info, Schedule("00001", StrToday, 10), Other))
        Assert.Equal(NSDDataFile.NSD_DATAFILE_ERROR_NO.ERR_DUPLICATION_DATA, ClsPub_DataFile.ErrNo)
        Assert.Equal("スケジュール№", ClsPub_DataFile.ErrItemInfo)

        ' Read as the main form reads (one object per table file); a second write with the same change count is refused.
        Dim Datas() As Object = {New NSDSystemTable.NSDTbl_MessageInfo}
        Dim Counts() As Integer = Nothing, DenpyoNos() As Long = Nothing, ReadIds() As Long = Nothing
        Assert.True(ClsPub_DataFile.Read_DataFile(Datas, Counts, New NSDFileNo() {Info.FileNo}, Id, DenpyoNos, ReadIds, Nothing))
        Assert.Equal(New Long() {Id}, ReadIds)
        Assert.True(WriteRecord(Info, Datas(0), Id, Counts(0)))
        Assert.False(WriteRecord(Info, Datas(0), Id, Counts(0)))
        Assert.Equal(NSDDataFile.NSD_DATAFILE_ERROR_NO.ERR_CHANGE_DATA, ClsPub_DataFile.ErrNo)

        ' A deleted schedule keeps its number: neither it nor its record number is given again.
        Assert.True(ClsPub_DataFile.Delete_DataFile(Info.FileNo, Id))
        Other = 0
        Assert.False(WriteRecord(Info, Schedule("00001", StrToday, 10), Other))
        Assert.True(WriteRecord(Info, Schedule("00002", StrToday, 10), Other))
        Assert.Equal(2L, Other)
    End Sub

    <Fact>
    Public Sub InputLayoutsBuiltPerRegisteredTable()
        ' NSDSystemTableWrite walks UseTableName by table number: 0/1 management, 2 zip code, 3 schedules.
        Assert.Equal(New Integer() {0, 1, 2, 3}, ClsPub_DataFile.UseTableName.Cast(Of NSDDataFile.NSD_DataFileInfoName).Select(Function(x) x.TableNo).ToArray)
        Dim Layout As New NSDSystemTableWrite
        Assert.True(Layout.Init_InputInfo(Nothing, -1, -1))
        Assert.True(File.Exists(Path.Combine(Data.Folder, "InputInfo", "MessageInfo01_InputInfo_0.NSD")))
        Assert.Equal("郵便番号(7桁)", Layout(NSDSystemTable.TableNo.Tbl_ZipCode, 0).Items(0).Str_Name)
        Assert.Equal("Str_ZipCode", Layout(NSDSystemTable.TableNo.Tbl_ZipCode, 0).Items(0).Str_InsideName)
        Dim Reread As New NSDSystemTableWrite
        Assert.True(Reread.Init_InputInfo(Nothing, -1, -1))
        Assert.Equal("Str_No", Reread(NSDSystemTable.TableNo.Tbl_MessageInfo, 0).Items(1).Str_InsideName)
    End Sub
End Class
