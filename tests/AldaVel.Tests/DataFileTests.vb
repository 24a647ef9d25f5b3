Imports NSDFileNo = NSDDataFile.NSD_FILE_NO
Imports GetStyle = NSDDataFile.NSD_SEARCH_GET_STYLE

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

    ''' <summary>DDSender's search: key 5, ("10"+"0000/00/00", "10"+today], no limit.</summary>
    Private Function DueRecords() As Long()
        Dim Keys(1) As NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
        For i As Integer = 0 To 1
            Keys(i) = New NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
            Keys(i).Item = {New NSDDataFile.NSD_SEARCH_KEY_FIELD_INFO With {.FieldName = "Str_Next_SenderYMD", .SearchData = New Object() {"10" & If(i = 0, "0000/00/00", StrToday)}}}
        Next
        Dim Arg = ClsPub_DataFile.GetArgumentInfo(Info, 5, 0, ClsPub_DataFile.SetDataClassSearchKeyData(Info, Keys(0)), Info.SearchInfo(5), ClsPub_DataFile.SetDataClassSearchKeyData(Info, Keys(1)), -1)
        Dim List() As NSDDataFile.NSD_DATA_SearchKeyInfo = Nothing
        If Not ClsPub_DataFile.GetInputSearchKeyData(Arg, {GetStyle.GET_GT}, {GetStyle.GET_LT_EQUAL}, Info.SearchInfo(5), 5, List, 0, NSDDataFile.NSD_SEARCH_GET_STYLE_LARGE_SAMLL.STYLE_SMALL, False) Then Return New Long() {}
        Return Array.ConvertAll(List, Function(x) x.Int64_RecodeNo)
    End Function

    <Fact>
    Public Sub SchedulesWrittenReadAndFoundWhenDue()
        Dim Yesterday As String = Now.AddDays(-1).ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
        Dim First As NSDSystemTable.NSDTbl_MessageInfo = Schedule("00001", StrToday, 10)
        First.Str_Text = "1行目" & vbCrLf & "2行目" & vbLf & "end"
        First.Date_Day01 = New Date(2024, 5, 1)
        Dim Ids(3) As Long
        Assert.True(WriteRecord(Info, First, Ids(0)))
        Assert.True(WriteRecord(Info, Schedule("00002", Now.AddDays(1).ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture), 10), Ids(1)))
        Assert.True(WriteRecord(Info, Schedule("00003", Yesterday, 30), Ids(2)))
        Assert.True(WriteRecord(Info, Schedule("00004", Yesterday, 10), Ids(3)))
        Assert.Equal(New Long() {1, 2, 3, 4}, Ids)
        Assert.True(File.Exists(Path.Combine(Data.Folder, "Message", "MessageInfo01_Key5.CYRIBEX")))

        ' After a restart the record reads back field for field (line breaks kept).
        ClsPub_DataFile.Dispose()
        Info = Data.OpenStore()
        Dim Read As Object = Nothing
        Dim Count As Integer
        Assert.True(ClsPub_DataFile.Read_DataFile(Read, Count, Info.FileNo, Ids(0), Nothing))
        For Each Field In GetType(NSDSystemTable.NSDTbl_MessageInfo).GetFields()
            If Field.Name <> "Color_ListColor" Then Assert.Equal(Field.GetValue(First), Field.GetValue(Read))
        Next
        Assert.Equal(3, ClsPub_DataFile.GetDataCount(Info, NSDDataFile.NSD_DATA_USE_KIND.USE_OK))
        ' An OFF record is stored as USE_STOP, whose name the main form sets through KIND_PAY (S7).
        Assert.True(ClsPub_DataFile.Read_DataFile(Read, Count, Info.FileNo, Ids(2), Nothing))
        ClsPub_Table.SetUsedDispName(True, NSDDataFile.NSD_DATA_USE_KIND.KIND_PAY, "OFF")
        Dim StrStatus As String = Nothing
        ClsPub_Table.SetUsedDispName(False, Read.Int_UseKind, StrStatus)
        Assert.Equal("OFF", StrStatus)

        ' Due ON records only, earliest first; a deleted one leaves the search.
        Assert.Equal(New Long() {4, 1}, DueRecords())
        Assert.True(ClsPub_DataFile.Delete_DataFile(Info.FileNo, 4))
        Assert.Equal(New Long() {1}, DueRecords())
        Assert.Equal(3, ClsPub_DataFile.GetDataCount(Info, NSDDataFile.NSD_DATA_USE_KIND.USE_UNKNOWN))
    End Sub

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
        Dim Reread As New NSDSystemTableWrite
        Assert.True(Reread.Init_InputInfo(Nothing, -1, -1))
        Assert.Equal("Str_No", Reread(NSDSystemTable.TableNo.Tbl_MessageInfo, 0).Items(1).Str_InsideName)
    End Sub
End Class
