Imports UseKind = NSDDataFile.NSD_DATA_USE_KIND

''' <summary>
''' The help list and the splash, each set up as its caller sets it up, shown on the virtual display
''' and driven through its handlers. (The number change, key rebuild, colours and version are driven
''' from the main window in MainFormTests.)
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Temporary record store opened in the constructor and disposed in Dispose, so each test
    ''' instance works on its own data.
    ''' </summary>
    Private ReadOnly Data As New TempData
    Private Info As NSDDataFile.NSD_DataFileInfo
    ''' <summary>
    ''' Record ids of the three schedules written in the constructor, in number order 00001 to
    ''' 00003; the tests compare returned keys against these.
    ''' </summary>
    Private Ids(2) As Long

    ''' <summary>
    ''' Writes three schedules numbered "0000" &amp; (i + 1), giving 00001, 00002 and 00003,
    ''' coloured White, Red and Yellow; only the third gets use kind 30 and the others 10, which the
    ''' list tests below see as OFF and ON.
    ''' </summary>
    Public Sub New()
        ' As SFrm_Main_Load: the record store and the status names.
        Info = Data.OpenStore()
        ' Called with True, these set the status names; the calls with False in the first test
        ' read them back, and the combo check there expects ON and OFF.
        Mdl_Common.ClsPub_Table.SetUsedDispName(True, UseKind.KIND_INCOME, "ON")
        Mdl_Common.ClsPub_Table.SetUsedDispName(True, UseKind.KIND_PAY, "OFF")
        Dim StrColors() As String = {"White", "Red", "Yellow"}
        For i As Integer = 0 To 2
            Dim ClsData As New NSDSystemTable.NSDTbl_MessageInfo
            ClsData.Str_No = "0000" & (i + 1)
            ClsData.Str_Subject = "件名" & (i + 1)
            ClsData.Str_ListColor = StrColors(i)
            ClsData.Int_UseKind = If(i = 2, 30, 10)
            ' A failed write stops the test here rather than surfacing later as a wrong row list.
            Assert.True(WriteRecord(Info, ClsData, Ids(i)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Data.Dispose()
    End Sub

    ''' <summary>
    ''' First-column text of each row in list order, which is the schedule number in these tests.
    ''' </summary>
    Private Shared Function RowTexts(ByVal ClsList As ListView) As String()
        Return ClsList.Items.Cast(Of ListViewItem).Select(Function(x) x.Text).ToArray()
    End Function

    <Fact>
    Public Sub HelpList_ShowsColouredSchedules_FiltersToOff_ReturnsChosen_DeletesOne()
        ' Set up as Btn_HelpList_Click_Sub does.
        Dim IntResults As New List(Of SFrm_HelpList.NSD_HELPLIST_RESULT_STYLE)
        ' The Using block disposes the form before the collected result events are checked at the
        ' end.
        Using ClsFrm As New SFrm_HelpList
            With ClsFrm
                .Title = "スケジュール一覧" : .FileInfo = Info : .SearchInfoNo = 0 : .UseKind = True : .MultiSelect = True
                .UsedKindStyle = SFrm_HelpList.NSD_HELP_USEDKIND_STYLE.STYLE_OK_STOP
                .UsedDispName_Title = "状態"
                ' Called with False, SetUsedDispName fills UseDisp, which is then handed to the
                ' form for the OK and STOP names.
                Dim UseDisp As String = Nothing
                ClsPub_Table.SetUsedDispName(False, UseKind.USE_OK, UseDisp) : .UsedDispName_Ok = UseDisp
                ClsPub_Table.SetUsedDispName(False, UseKind.USE_STOP, UseDisp) : .UsedDispName_STOP = UseDisp
                .UsedAddAll = True : .UsedChangeSearch = True : .AutoSearch = True : .AutoSearchChangeSearchKind = True
                .SetDeleteButton = True : .SetColorButton = True : .SetLineBackColor = True : .DataColorFieldName = "Str_ListColor"
                ' The record the caller is showing; deleting it inside the list later makes
                ' CallChangeDataStyle report Style_DataDelete.
                .CallReadID = Ids(0)
                ' Collects every result style the list raises; only OK is expected, so the delete
                ' below raises none.
                AddHandler .Event_HelpListResult, Sub(s, e) IntResults.Add(e)
                .Show()
                ' Lets the load and the automatic search run before the rows are read.
                Application.DoEvents()

                Assert.Equal({"00001", "00002", "00003"}, RowTexts(.LV_List))
                Assert.Equal({"White", "Red", "Yellow"}, .LV_List.Items.Cast(Of ListViewItem).Select(Function(x) x.BackColor.Name).ToArray())
                Assert.Equal({"全て", "ON", "OFF"}, .Cmb_UsedKind.Items.Cast(Of String).ToArray())

                ' Index 2 is OFF, so only 00003 (use kind 30) stays, and its last column carries
                ' the status name.
                .Cmb_UsedKind.SelectedIndex = 2
                Assert.Equal({"00003"}, RowTexts(.LV_List))
                Assert.Equal("OFF", .LV_List.Items(0).SubItems(.LV_List.Columns.Count - 1).Text)
                ' Back to all kinds first, so the text search alone decides which rows remain.
                .Cmb_UsedKind.SelectedIndex = 0
                ' With AutoSearch on, the rows narrow as soon as the text changes, without a
                ' search click.
                .Txt_Search.Text = "00002"
                Assert.Equal({"00002"}, RowTexts(.LV_List))
                ' Clearing the text brings back both remaining kinds for the delete step.
                .Txt_Search.Text = ""

                ' The record shown by the caller is deleted inside the list.
                .LV_List.SelectedItems.Clear()
                ' Row 0 is 00001, the record whose id was passed in CallReadID.
                .LV_List.Items(0).Selected = True
                ' The delete removes the row and the stored record: the count falls from 3 to 2,
                ' and that count still includes the kind-30 record, so USE_UNKNOWN counts across
                ' kinds.
                Assert.True(.DeleteSelectedData())
                Assert.Equal({"00002", "00003"}, RowTexts(.LV_List))
                Assert.Equal(2, ClsPub_DataFile.GetDataCount(Info, UseKind.USE_UNKNOWN))
                Assert.Equal(SFrm_HelpList.NSD_CALLS_DATACHANGE_STYLE.Style_DataDelete, .CallChangeDataStyle)

                ' Both rows chosen: OK returns their keys in list order.
                .LV_List.Items(0).Selected = True
                .LV_List.Items(1).Selected = True
                .OK_Button.PerformClick()
                Assert.Equal(DialogResult.OK, .DialogResult)
                ' Keys come back in list order: 00002 and 00003, that is Ids(1) then Ids(2).
                Assert.Equal({Ids(1), Ids(2)}, .SearchKeyList.Select(Function(x) x.Int64_RecodeNo).ToArray())
            End With
        End Using
        ' Exactly one result event, raised by the OK click.
        Assert.Equal({SFrm_HelpList.NSD_HELPLIST_RESULT_STYLE.Style_OK}, IntResults.ToArray())
    End Sub

    <Fact>
    Public Sub HelpList_ColourButton_WritesTheColourAndReportsTheChange()
        Using ClsFrm As New SFrm_HelpList
            With ClsFrm
                ' UsedKindStyle is left at its default here.
                .Title = "スケジュール一覧" : .FileInfo = Info : .SetColorButton = True : .SetLineBackColor = True
                .DataColorFieldName = "Str_ListColor" : .CallReadID = Ids(1)
                .Show()
                Application.DoEvents()
                ' The default used-kind style lists ON schedules only.
                Assert.Equal({"00001", "00002"}, RowTexts(.LV_List))
                ' Only row 1, 00002 (Ids(1)), is chosen for the colour change.
                .LV_List.SelectedItems.Clear()
                .LV_List.Items(1).Selected = True
                ' The answer function picks Blue and presses OK; the colour dialog is the only
                ' window that opens.
                Assert.Equal({"Dialog_HelpListColor"}, Run(Sub() .Btn_Color.PerformClick(), Function(f)
                                                                                              Ctl(Of ComboBox)(f, "Cmb_ListColor").SelectedItem = "Blue"
                                                                                              Return Click(f, "OK_Button")
                                                                                          End Function))
                ' Read back by id from the store, so this checks the written record and not just
                ' the screen.
                Assert.Equal("Blue", ReadRecord(Info, Ids(1)).Str_ListColor)
                ' ToArgb compares the colour value only; Color equality would also compare how the
                ' colour was named.
                Assert.Equal(Color.Blue.ToArgb(), .LV_List.Items(1).BackColor.ToArgb())
                Assert.Equal(SFrm_HelpList.NSD_CALLS_DATACHANGE_STYLE.Style_DataChange, .CallChangeDataStyle)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub Splash_TakesMessagesFromAnotherThread()
        ' My.Application runs the splash on a thread of its own; the main form's Load calls it.
        Dim ClsSplash As New SplashScreen1
        ' Application.Run on a separate thread gives the splash its own message loop, as at
        ' program start.
        Dim ClsThread As New Threading.Thread(Sub() Application.Run(ClsSplash))
        ' A WinForms UI thread must be single-threaded apartment.
        ClsThread.SetApartmentState(Threading.ApartmentState.STA)
        ClsThread.Start()
        ' Polls up to 101 times at 50 ms, about five seconds, until the window exists and is
        ' shown.
        For i As Integer = 0 To 100
            If ClsSplash.IsHandleCreated AndAlso ClsSplash.Visible Then Exit For
            Threading.Thread.Sleep(50)
        Next
        ' Called from the test thread; the assertions right after rely on each update being
        ' finished when SetInitMessage returns. "IMAGE OFF" hides the picture, and the next text
        ' replaces the label.
        ClsSplash.SetInitMessage("IMAGE OFF")
        ClsSplash.SetInitMessage("プログラムの初期データを読み込み中。")
        Assert.False(ClsSplash.P_Image.Visible)
        Assert.Equal("プログラムの初期データを読み込み中。", ClsSplash.Lbl_Message.Text)
        ClsSplash.SetInitMessage("IMAGE ON")
        Assert.True(ClsSplash.P_Image.Visible)
        ' Close has to run on the splash's own thread; closing the form passed to Application.Run
        ' ends that loop.
        ClsSplash.Invoke(New Action(AddressOf ClsSplash.Close))
        ' The thread must end within five seconds once its loop stops.
        Assert.True(ClsThread.Join(5000))
    End Sub
End Class
