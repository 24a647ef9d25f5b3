' Serves the form's search side: focus highlighting for numeric and search-key controls, record
' lookups through ClsPub_DataFile, the help-list dialog and the File menu commands. Choosing a key
' in Cmb_SearchKeyName stores the search definition and its index in Cls_SearchInfo and
' IntCls_SearchInfoNo, which GetSearchDataList and Btn_HelpList_Click_Sub read later. Each lookup
' builds key records from the definition's field names, converts them with
' SetDataClassSearchKeyData, wraps them with GetArgumentInfo and asks GetInputSearchKeyData for
' one record. GetSearchDataList and GetSearchOneDataNo keep their hit in the shared Cls_SearchKey.
' Every method wraps its body in Try with an empty Catch, so an exception ends it quietly and a
' function returns whatever it had assigned so far.
Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

    '************************
    'テーブルイメージ
    '************************

    '*****************************************
    '画面操作用
    '**************

    Private Sub NumericUpDown_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' On entering the numeric field the buffered flag at the help-list key index is
            ' cleared, the group boxes linked to the control are drawn in their focus colour, and
            ' the status bar explains the entry: how many days before the due date to send.
            Cls_KeyInfo.Bln_KeyBuff(Cls_FKey.Int_Key_HELPList) = False
            Call NumericUpDown_BorderColor(sender, True)
            ToolStripStatusLabel1.Text = "期日の何日前に送信するかの日数を入力します。"
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 送信日データ作成
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' While BlnCls_WriteEnabledBlock is True a value change does nothing; otherwise the
            ' next send day is recomputed from the new value and the write button is enabled.
            If BlnCls_WriteEnabledBlock = False Then
                SetNextSenderDay()
                SetEnabled_WriteButton(True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NumericUpDown_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' No border reset runs while BlnCls_FormClosing is set. The third argument asks for a
            ' full form refresh before each linked group box is updated, so the white border is
            ' painted at once.
            If BlnCls_FormClosing = False Then
                NumericUpDown_BorderColor(sender, False, True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recolours only the NSDGroupBox entries of the control's LabelCtrlList: the control's
    ''' GotFocus_LabelColor when focus arrives, white when it leaves. Other entries are skipped and
    ''' a list of Nothing does nothing. With ByVal_MeRefresh set, Me.Refresh runs once per group
    ''' box, just before that box's Update.
    ''' </summary>
    Private Sub NumericUpDown_BorderColor(ByRef ClsRef_TextBox As NSDTextBox, ByVal BlnVal_GotFocus As Boolean, Optional ByVal ByVal_MeRefresh As Boolean = False)
        Try
            With ClsRef_TextBox
                If (.LabelCtrlList Is Nothing) = False Then
                    For i As Integer = 0 To .LabelCtrlList.Count - 1
                        If TypeOf (.LabelCtrlList(i)) Is NSDCtrl.NSDGroupBox Then
                            With CType(.LabelCtrlList(i), NSDCtrl.NSDGroupBox)
                                If BlnVal_GotFocus Then
                                    .BorderColor = ClsRef_TextBox.GotFocus_LabelColor
                                Else
                                    .BorderColor = System.Drawing.Color.White
                                End If
                                If ByVal_MeRefresh Then Me.Refresh()
                                .Update()
                            End With
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' テキストボックスのデータを変更します。
    ''' </summary>
    ''' <param name="ClsRef_DInfo"></param>
    ''' <param name="IntVal_ChangeNo"></param>
    ''' <param name="StrVal_ChangeValue"></param>
    ''' <remarks></remarks>
    Private Sub ChangeCtrlConditions(ByRef ClsRef_DInfo As NSD_PG_Text_MaintenanceInfo, _
                                     ByVal IntVal_ChangeNo As Integer, _
                                     ByVal StrVal_ChangeValue As String)
        Try
            ' The control is looked up by IntVal_ChangeNo; an index outside the list throws and
            ' the catch leaves every control unchanged. Controls that are neither NSDTextBox nor
            ' NSDCheckBox are ignored.
            Dim ObjCtrl As Object = ClsRef_DInfo.Cls_CtrlList(IntVal_ChangeNo)
            If TypeOf ObjCtrl Is NSDTextBox Then
                With CType(ClsRef_DInfo.Cls_CtrlList(IntVal_ChangeNo), NSDTextBox)
                    .SetTextBox.Text = StrVal_ChangeValue
                    ' After the text is set, the field's own lost-focus handling is run on it, so
                    ' the new value passes through the same processing as a value the user typed
                    ' and left.
                    Call TextBox_LostFocus_Sub(CType(ClsRef_DInfo.Cls_CtrlList(IntVal_ChangeNo), NSDTextBox))
                End With
            ElseIf TypeOf ObjCtrl Is NSDCheckBox Then
                Dim ClsCalc As New NSDClass.NSD_CalcInfo
                With CType(ClsRef_DInfo.Cls_CtrlList(IntVal_ChangeNo), NSDCheckBox)
                    ' The string becomes a Boolean through NSD_CalcInfo.CBoolean, not a VB
                    ' conversion, so the accepted spellings are whatever that method defines.
                    .SetCheckBox.Checked = ClsCalc.CBoolean(StrVal_ChangeValue)
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cmb_SearchKeyName_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Cmb_SearchKeyName.GotFocus
        Try
            ' The search group box border takes the system title colour while the search-key combo
            ' has focus and returns to white in the lost-focus handler below; Refresh repaints it
            ' immediately.
            GB_Search.BorderColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
            GB_Search.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cmb_SearchKeyName_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Cmb_SearchKeyName.LostFocus
        Try
            GB_Search.BorderColor = System.Drawing.Color.White
            GB_Search.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cmb_SearchKeyName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cmb_SearchKeyName.KeyDown
        Try
            Select Case e.KeyCode
                ' The help-list key from the system key info opens the combo's drop-down. Select
                ' Case takes the first matching Case, so if that key code equalled Keys.Enter the
                ' drop-down would win.
                Case ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_HELPList
                    CType(sender, ComboBox).DroppedDown = True    'コンボボックスをドロップダウンする
                Case Keys.Enter
                    ' Enter moves focus to the first search text box, in array order, that is both
                    ' visible and enabled; if none qualifies, focus stays on the combo.
                    For i As Integer = 0 To (Cls_SearchTextBox.Length - 1)
                        With Cls_SearchTextBox(i).SetTextBox
                            If .Visible AndAlso .Enabled Then
                                .Focus()
                                Exit For
                            End If
                        End With
                    Next
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cmb_SearchKeyName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Cmb_SearchKeyName.SelectedIndexChanged
        Try
            ' Cls_SearchInfo is cleared first, so if the selected item is Nothing or not an
            ' NSD_HelpSelectDispInfo the member access or cast throws and the field stays Nothing,
            ' while IntCls_SearchInfoNo keeps its old value and the clear below never runs.
            Cls_SearchInfo = Nothing
            With CType(Cmb_SearchKeyName.SelectedItem, NSDSearchDataInfo.NSD_HelpSelectDispInfo)
                Cls_SearchInfo = .Cls_SearchDataNameInfo
                IntCls_SearchInfoNo = .Int_Index
            End With
            ' Only after the new definition is stored is the entered data cleared, and
            ' SetBeforeSearchText then points the main table's first-before control at the last
            ' usable search box.
            Call ClearData(False, False)
            Call SetBeforeSearchText()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetBeforeSearchText()
        Try
            ' Each level of the main control info is checked for Nothing before use; any missing
            ' level leaves Cls_FirstBeforeCtrl untouched.
            If (Cls_MainCtrlInfo Is Nothing) = False Then
                If (Cls_MainCtrlInfo.Cls_OneTableInfo Is Nothing) = False Then
                    If (Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo) Is Nothing) = False Then
                        ' Reset to Nothing first so that, when no search box is visible and
                        ' enabled, no earlier control remains as the first-before control.
                        Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_CtrlMoveInfo.Cls_FirstBeforeCtrl = Nothing
                        ' Scans backwards, so the first match is the last usable box in array
                        ' order: with boxes 0 to 3 where only 0 and 1 are visible and enabled, box
                        ' 1 is chosen.
                        For i As Integer = (Cls_SearchTextBox.Length - 1) To 0 Step -1
                            If Cls_SearchTextBox(i).SetTextBox.Visible AndAlso Cls_SearchTextBox(i).SetTextBox.Enabled Then
                                Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_CtrlMoveInfo.Cls_FirstBeforeCtrl = Cls_SearchTextBox(i).SetTextBox
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the record number of the one record found between the start key and end key built
    ''' below, or 0 when every visible search box is blank, nothing is found or an exception occurs.
    ''' </summary>
    Private Function GetSearchDataList() As Long
        GetSearchDataList = 0
        Try
            Dim BlnLoop As Boolean = True
            Dim IntCnt As Integer = 0
            Dim BlnSearch As Boolean
            Dim GetStyle() As NSDDataFile.NSD_SEARCH_GET_STYLE
            Dim StrData As String
            Dim Bln_GetData As Boolean
            Dim Cls_InputData() As NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
            Dim Arg_Info As NSDDataFile.NSD_SEARCH_ARGUMENT_INFO
            Dim DataList() As NSDDataFile.NSD_DATA_SearchKeyInfo
            Dim RecordLimit As Integer
            Dim SearchArray() As Object
            Try

                'ﾌｨｰﾙﾄﾞ数を取得する。
                With Cls_FileInfo.SearchInfo(IntCls_SearchInfoNo)
                    ' Field count of the selected definition; the first IntCnt entries of
                    ' Cls_SearchTextBox are read by position, one per field name, so the array
                    ' must hold at least that many boxes or the lookup throws and returns 0.
                    IntCnt = .FieldNames.Length
                End With

                ReDim GetStyle(CInt(IntCnt - 1))
                ' Every field uses GET_GT_EQUAL; because of this the Select further down never
                ' takes its Case Else branch, and the end key keeps its own prefix.
                For i As Integer = 0 To (GetStyle.Length - 1) Step 1
                    GetStyle(i) = NSDDataFile.NSD_SEARCH_GET_STYLE.GET_GT_EQUAL
                Next

                '部門CD、科目CDを自動的にセットする。
                Call SetAutoNoCount(Cls_FileInfo, IntCls_MainTableNo, IntCls_SearchInfoNo, Cls_SearchTextBox)

                '検索処理
                BlnSearch = False
                ' A search goes ahead only if some visible box among the first IntCnt holds text
                ' other than whitespace; hidden boxes and boxes of spaces are ignored, and with no
                ' such box the function returns 0 without any message.
                For i As Integer = 0 To (IntCnt - 1)
                    If (Cls_SearchTextBox(i).SetTextBox.Visible = True) Then
                        StrData = Cls_SearchTextBox(i).SetTextBox.Text
                        If (String.IsNullOrEmpty(StrData) = True) Then
                        ElseIf (String.IsNullOrEmpty(StrData.Trim()) = True) Then
                        Else
                            BlnSearch = True
                            Exit For
                        End If
                    End If
                Next

                If (BlnSearch = True) Then

                    Dim StrUse(1) As String
                    ' Both key records start with a two-digit use-kind prefix from PadLeft:
                    ' USE_OK's value for the start key and that value plus one for the end key. A
                    ' kind value of 7 would give "07" and "08"; a value of 100 stays "100" because
                    ' PadLeft never truncates.
                    StrUse(0) = Convert.ToString(CInt(NSDDataFile.NSD_DATA_USE_KIND.USE_OK)).PadLeft(2, "0"c)
                    StrUse(1) = Convert.ToString(CInt(NSDDataFile.NSD_DATA_USE_KIND.USE_OK) + 1).PadLeft(2, "0"c)

                    'データクラスの設定
                    ReDim Cls_InputData(1)
                    ' Record 0 is the start key: the USE_OK prefix followed by each visible box's
                    ' text as typed, untrimmed, so a hidden box contributes only the prefix.
                    ' Record 1 is the end key and holds only the next prefix. With prefix "07" and
                    ' text "AB" the start field is "07AB" and the end field "08".
                    For x As Integer = 0 To (Cls_InputData.Length - 1)
                        Cls_InputData(x) = New NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
                        ReDim Cls_InputData(x).Item(CInt(IntCnt - 1))

                        For y As Integer = 0 To (IntCnt - 1)
                            Cls_InputData(x).Item(y) = New NSDDataFile.NSD_SEARCH_KEY_FIELD_INFO
                            With Cls_InputData(x).Item(y)
                                .FieldName = CStr(Cls_FileInfo.SearchInfo(IntCls_SearchInfoNo).FieldNames(y).Clone)
                                ReDim .SearchData(0)
                                .SearchData(0) = StrUse(x)
                                If (x = 0) Then
                                    'グリッドデータ
                                    If (Cls_SearchTextBox(y).SetTextBox.Visible = True) Then
                                        .SearchData(0) &= Cls_SearchTextBox(y).SetTextBox.Text.Clone
                                    End If
                                Else
                                    ' With every style GET_GT_EQUAL this matches the second Case;
                                    ' only a style outside the listed ones would replace the
                                    ' end-key prefix with the USE_OK prefix.
                                    Select Case GetStyle(y)
                                        Case NSDDataFile.NSD_SEARCH_GET_STYLE.GET_LT, NSDDataFile.NSD_SEARCH_GET_STYLE.GET_LT_EQUAL
                                        Case NSDDataFile.NSD_SEARCH_GET_STYLE.GET_EQUAL, NSDDataFile.NSD_SEARCH_GET_STYLE.GET_GT, NSDDataFile.NSD_SEARCH_GET_STYLE.GET_GT_EQUAL
                                        Case Else
                                            'その他
                                            .SearchData(0) = StrUse(0)
                                    End Select
                                End If
                            End With
                        Next
                    Next

                    ReDim SearchArray(1)
                    ' Each key record is converted to the file's search-key form; index 0 goes to
                    ' GetArgumentInfo as the start value and index 1 as the end value, together
                    ' with the selected definition and its index.
                    SearchArray(0) = ClsPub_DataFile.SetDataClassSearchKeyData(Cls_FileInfo, Cls_InputData(0))
                    SearchArray(1) = ClsPub_DataFile.SetDataClassSearchKeyData(Cls_FileInfo, Cls_InputData(1))

                    'データの取得例
                    Arg_Info = New NSDDataFile.NSD_SEARCH_ARGUMENT_INFO
                    Arg_Info = ClsPub_DataFile.GetArgumentInfo(Cls_FileInfo, _
                                                               IntCls_SearchInfoNo, _
                                                               0, _
                                                               SearchArray(0), _
                                                               Cls_SearchInfo, _
                                                               SearchArray(1), _
                                                               -1)

                    ' Only one record is requested, and DataList is reset to Nothing first so a
                    ' leftover array cannot be mistaken for a hit.
                    RecordLimit = 1
                    DataList = Nothing
                    Bln_GetData = ClsPub_DataFile.GetInputSearchKeyData(Arg_Info, _
                                                                        GetStyle, _
                                                                        Cls_SearchInfo, _
                                                                        IntCls_SearchInfoNo, _
                                                                        DataList, _
                                                                        RecordLimit, NSDDataFile.NSD_SEARCH_GET_STYLE_LARGE_SMALL.STYLE_SMALL, False)

                    ' A hit needs both a True return and a non-null list. The record is kept in
                    ' the form's Cls_SearchKey and its record number becomes the return value;
                    ' otherwise a "search data not found" message box is shown and the form
                    ' repainted.
                    If (Bln_GetData = True) AndAlso (DataList Is Nothing) = False Then
                        Cls_SearchKey = Nothing
                        Cls_SearchKey = DataList(0)
                        GetSearchDataList = Cls_SearchKey.Int64_RecodeNo
                    Else
                        NSDMsgBox("検索データが見つかりません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, Nothing)
                        Me.Refresh()
                    End If
                End If

            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' 校正した番号が存在するか存在なら取得し使用データを返します。
    ''' </summary>
    ''' <param name="StrVal_Data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSearchOneDataNo(ByVal StrVal_Data As String) As Boolean
        ' Checks whether StrVal_Data exists as an exact key under search definition 0, whatever
        ' key the combo holds, trying the use kinds OK, STOP and DELETE in that order. The first
        ' kind that yields a record stores it in Cls_SearchKey and returns True; on a miss the
        ' result is False and Cls_SearchKey keeps what it held.
        GetSearchOneDataNo = False
        Try
            Dim IntCnt As Integer
            Dim IntLoop As Integer
            Dim GetStyle() As NSDDataFile.NSD_SEARCH_GET_STYLE
            Dim Bln_GetData As Boolean
            Dim Cls_InputData As NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
            Dim Arg_Info As NSDDataFile.NSD_SEARCH_ARGUMENT_INFO
            Dim DataList() As NSDDataFile.NSD_DATA_SearchKeyInfo
            Dim RecodeLimit As Integer
            Dim SearchArray As Object
            Dim Str_Data As String
            Dim Use_Kind As NSDDataFile.NSD_DATA_USE_KIND

            'ﾌｨｰﾙﾄﾞ数を取得する。
            IntCnt = 0
            IntLoop = 0
            ' This local hides the form member of the same name, so the combo's selected
            ' definition is neither read nor changed here.
            Dim Cls_SearchInfo As NSDDataFile.NSD_SEARCH_DATA_NAME_INFO
            '*********************************
            Cls_SearchInfo = Cls_FileInfo.SearchInfo(IntLoop)
            IntCnt = Cls_FileInfo.SearchInfo(IntLoop).FieldNames.Length
            ReDim GetStyle(CInt(IntCnt - 1))
            For i As Integer = 0 To (GetStyle.Length - 1) Step 1
                GetStyle(i) = NSDDataFile.NSD_SEARCH_GET_STYLE.GET_EQUAL
            Next
            For x As Integer = 0 To 2
                Select Case x
                    Case 0
                        Use_Kind = NSDDataFile.NSD_DATA_USE_KIND.USE_OK
                    Case 1
                        Use_Kind = NSDDataFile.NSD_DATA_USE_KIND.USE_STOP
                    Case 2
                        Use_Kind = NSDDataFile.NSD_DATA_USE_KIND.USE_DELETE
                End Select
                ' The key is the use kind's integer padded to two digits, followed by the value. A
                ' kind value of 30 with the value "15" gives "3015", and every key field receives
                ' the same string.
                Str_Data = Convert.ToString(CInt(Use_Kind)).PadLeft(2, "0"c)
                ' A fresh single key record is built per kind; there is no end key, so Nothing is
                ' passed as the end value to GetArgumentInfo below.
                Cls_InputData = New NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
                ReDim Cls_InputData.Item(CInt(IntCnt - 1))
                For y As Integer = 0 To (IntCnt - 1)
                    Cls_InputData.Item(y) = New NSDDataFile.NSD_SEARCH_KEY_FIELD_INFO
                    With Cls_InputData.Item(y)
                        .FieldName = CStr(Cls_FileInfo.SearchInfo(IntLoop).FieldNames(y).Clone)
                        ReDim .SearchData(0)
                        .SearchData(0) = Str_Data & StrVal_Data
                    End With
                Next
                'データクラスの設定
                SearchArray = ClsPub_DataFile.SetDataClassSearchKeyData(Cls_FileInfo, Cls_InputData)
                'データの取得例
                Arg_Info = New NSDDataFile.NSD_SEARCH_ARGUMENT_INFO
                Arg_Info = ClsPub_DataFile.GetArgumentInfo(Cls_FileInfo, _
                                                           IntLoop, _
                                                           0, _
                                                           SearchArray, _
                                                           Cls_SearchInfo, _
                                                           Nothing, _
                                                           -1)
                ' One record at most, and DataList is reset so a kind with no hit cannot reuse the
                ' previous kind's list.
                RecodeLimit = 1
                DataList = Nothing
                Bln_GetData = ClsPub_DataFile.GetInputSearchKeyData(Arg_Info, _
                                                                    GetStyle, _
                                                                    Cls_SearchInfo, _
                                                                    IntLoop, _
                                                                    DataList, _
                                                                    RecodeLimit, NSDDataFile.NSD_SEARCH_GET_STYLE_LARGE_SMALL.STYLE_SMALL, False)
                ' Exit For stops at the first kind that returns data, so an OK entry is taken
                ' before a STOP or DELETE entry with the same key.
                If Bln_GetData Then
                    If (DataList Is Nothing) = False Then
                        Cls_SearchKey = Nothing
                        Cls_SearchKey = DataList(0)
                        GetSearchOneDataNo = True
                        Exit For

                    End If
                End If
            Next

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' 最終の入力されているデータを取得します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLastNo() As Single
        ' Returns, as a Single, the largest number read from the first key field of the record
        ' found for each of the use kinds OK, STOP and DELETE under definition 0. The function's
        ' name holds the running maximum, starting at 0, so it stays 0 when nothing is found or
        ' every value read is 0 or less.
        GetLastNo = 0
        Try
            Dim IntCnt As Integer
            Dim IntLoop As Integer
            Dim GetStyle() As NSDDataFile.NSD_SEARCH_GET_STYLE
            Dim Bln_GetData As Boolean
            Dim Cls_InputData() As NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
            Dim Arg_Info As NSDDataFile.NSD_SEARCH_ARGUMENT_INFO
            Dim DataList() As NSDDataFile.NSD_DATA_SearchKeyInfo
            Dim RecodeLimit As Integer
            Dim SearchArray() As Object
            Dim Str_Data() As String
            Dim Lng_ChangeNo() As Long
            Dim ReadData As Object
            Dim ReadCData() As Object
            Dim IntUseKind As NSDDataFile.NSD_DATA_USE_KIND
            Dim StrNo As String
            'ﾌｨｰﾙﾄﾞ数を取得する。
            IntCnt = 0
            IntLoop = 0
            Dim Cls_SearchInfo As NSDDataFile.NSD_SEARCH_DATA_NAME_INFO
            ' This inner Try encloses the whole loop over use kinds, so an exception in one kind,
            ' such as a key Convert.ToSingle cannot parse, skips the remaining kinds and returns
            ' the maximum reached so far.
            Try
                Cls_SearchInfo = Cls_FileInfo.SearchInfo(IntLoop)
                IntCnt = Cls_FileInfo.SearchInfo(IntLoop).FieldNames.Length
                ReDim GetStyle(CInt(IntCnt - 1))
                For i As Integer = 0 To (GetStyle.Length - 1) Step 1
                    GetStyle(i) = NSDDataFile.NSD_SEARCH_GET_STYLE.GET_LT
                Next

                For IntUse As Integer = 0 To 2
                    Select Case IntUse
                        Case 0
                            IntUseKind = NSDDataFile.NSD_DATA_USE_KIND.USE_OK
                        Case 1
                            IntUseKind = NSDDataFile.NSD_DATA_USE_KIND.USE_STOP
                        Case 2
                            IntUseKind = NSDDataFile.NSD_DATA_USE_KIND.USE_DELETE
                    End Select

                    ReDim Str_Data(1)
                    ' The start key is this kind's two-digit prefix plus one and the end key is this
                    ' kind's own prefix, with less-than style on every field, so the search begins
                    ' at the top of this kind's range. For USE_DELETE (90) the keys are "91" and
                    ' "90".
                    Str_Data(0) = Convert.ToString(CInt(IntUseKind) + 1).PadLeft(2, "0"c)
                    Str_Data(1) = Convert.ToString(CInt(IntUseKind)).PadLeft(2, "0"c)

                    'データクラスの設定
                    ReDim Cls_InputData(1)
                    ' Each record gives every field the same value: record 0 carries Str_Data(0)
                    ' and record 1 carries Str_Data(1).
                    For x As Integer = 0 To (Cls_InputData.Length - 1)
                        Cls_InputData(x) = New NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
                        ReDim Cls_InputData(x).Item(CInt(IntCnt - 1))
                        For y As Integer = 0 To (IntCnt - 1)
                            Cls_InputData(x).Item(y) = New NSDDataFile.NSD_SEARCH_KEY_FIELD_INFO
                            With Cls_InputData(x).Item(y)
                                .FieldName = CStr(Cls_FileInfo.SearchInfo(IntLoop).FieldNames(y).Clone)
                                ReDim .SearchData(0)
                                .SearchData(0) = Str_Data(x)
                            End With
                        Next
                    Next

                    'データクラスの設定
                    ReDim SearchArray(1)
                    SearchArray(0) = ClsPub_DataFile.SetDataClassSearchKeyData(Cls_FileInfo, Cls_InputData(0))
                    SearchArray(1) = ClsPub_DataFile.SetDataClassSearchKeyData(Cls_FileInfo, Cls_InputData(1))

                    'データの取得例
                    Arg_Info = New NSDDataFile.NSD_SEARCH_ARGUMENT_INFO
                    Arg_Info = ClsPub_DataFile.GetArgumentInfo(Cls_FileInfo, _
                                                               IntLoop, _
                                                               0, _
                                                               SearchArray(0), _
                                                               Cls_SearchInfo, _
                                                               SearchArray(1), _
                                                               -1)

                    ' Only one record is requested per kind; it is then read in full to get its
                    ' key values.
                    RecodeLimit = 1
                    DataList = Nothing

                    Bln_GetData = ClsPub_DataFile.GetInputSearchKeyData(Arg_Info, _
                                                                        GetStyle, _
                                                                        Cls_SearchInfo, _
                                                                        IntLoop, _
                                                                        DataList, _
                                                                        RecodeLimit, NSDDataFile.NSD_SEARCH_GET_STYLE_LARGE_SMALL.STYLE_SMALL, False)

                    If (Bln_GetData = True) Then
                        If (DataList Is Nothing) = False Then
                            ReadData = Nothing
                            Lng_ChangeNo = Nothing
                            ' Reads the record by number from the file Cls_FileInfo.FileNo,
                            ' passing Int32Cls_ChangeCount(0); a failed read skips this kind.
                            ' GetSearchKeyDataValue then extracts the search-key field values, and
                            ' the first of them is taken as the number.
                            If ClsPub_DataFile.Read_DataFile(ReadData, Int32Cls_ChangeCount(0), Cls_FileInfo.FileNo, DataList(0).Int64_RecodeNo, Lng_ChangeNo) Then
                                ReadCData = Nothing
                                Call ClsPub_DataFile.GetSearchKeyDataValue(ReadData, Cls_FileInfo.SearchInfo(IntLoop).FieldNames, ReadCData)
                                '表示用データの編集
                                StrNo = CStr(ReadCData(0))
                                ' When the main table has a master count setting, a dot is
                                ' inserted after that many characters before parsing: with a count
                                ' of 3, "12345" becomes "123.45" and parses as 123.45. A string no
                                ' longer than the count stays whole, so "123" gives 123.
                                If ClsPub_PgInfo.Cls_SystemInfo.Bln_MasterTable_MasterCountNo(IntCls_MainTableNo) Then
                                    If StrNo.Length > ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntCls_MainTableNo) Then
                                        StrNo = StrNo.Insert(ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntCls_MainTableNo), ".")
                                    End If
                                End If

                                ' Convert.ToSingle parses with the current culture, so the
                                ' inserted dot is read as a decimal point only where that culture
                                ' uses it; a larger value replaces the running maximum.
                                If (GetLastNo < Convert.ToSingle(StrNo)) Then
                                    GetLastNo = Convert.ToSingle(StrNo)
                                End If
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' The click handler only delegates, so Btn_HelpList_Click_Sub can be called from elsewhere in
    ''' the form as well.
    ''' </summary>
    Private Sub Btn_HelpList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_HelpList.Click
        Try
            Call Btn_HelpList_Click_Sub()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help list modally for the current file and search definition with multi-selection,
    ''' status labels and auto-search; the Using block disposes the dialog once its results have
    ''' been copied out.
    ''' </summary>
    Private Sub Btn_HelpList_Click_Sub()
        Try
            Using ClsFrm_Help As New SFrm_HelpList
                With ClsFrm_Help
                    .MyParentForm = Me
                    .Title = StrCls_MyTableListName & "一覧"
                    .FileInfo = Cls_FileInfo
                    .SearchInfoNo = IntCls_SearchInfoNo
                    .UseKind = True
                    .FontSizeRate = SngCls_FontRate
                    .MultiSelect = True
                    ' Only the message info table sets the OK/STOP use-kind style; for other
                    ' tables the dialog keeps its own default.
                    Select Case Cls_FileInfo.TableNo
                        Case NSDSystemTable.TableNo.Tbl_MessageInfo
                            .UsedKindStyle = SFrm_HelpList.NSD_HELP_USEDKIND_STYLE.STYLE_OK_STOP
                        Case Else
                    End Select
                    .UsedDispName_Title = "状態"
                    ' SetUsedDispName writes the label for a use kind into UseDisp by reference;
                    ' the same variable is reused for OK and then STOP.
                    Dim UseDisp As String = Nothing
                    Call ClsPub_Table.SetUsedDispName(False, NSDDataFile.NSD_DATA_USE_KIND.USE_OK, UseDisp)
                    .UsedDispName_Ok = UseDisp
                    Call ClsPub_Table.SetUsedDispName(False, NSDDataFile.NSD_DATA_USE_KIND.USE_STOP, UseDisp)
                    .UsedDispName_STOP = UseDisp

                    .SetLikeString = False
                    .UsedAddAll = True
                    .UseKindTextBox = False
                    .UsedLabelState = SFrm_HelpList.NSD_USEDKIND_LABEL_STATE_STYLE.STATE_RIGHT
                    .UsedChangeSearch = True
                    .AutoSearch = True
                    .AutoSearchChangeSearchKind = True

                    .SetDeleteButton = True
                    .SetColorButton = True
                    .SetLineBackColor = True
                    .DataColorFieldName = "Str_ListColor"
                    ' The first entry of Int64Cls_ReadDataID is handed in as CallReadID, and after
                    ' a non-OK close CallReadID is read back to reload a changed record.
                    .CallReadID = Int64Cls_ReadDataID(0)
                    ' On OK the selected keys are cloned, a shallow array copy, so the list
                    ' outlives the dialog; the count label is set even for zero keys, and with at
                    ' least one key the first is shown and focus moves to the first text box of
                    ' the current table.
                    If .ShowDialog = DialogResult.OK Then
                        'キー情報の複製
                        Cls_SearchKeyList = CType(.SearchKeyList.Clone, NSDDataFile.NSD_DATA_SearchKeyInfo())
                        '総数
                        SetLbl_MaxDataCount(Cls_SearchKeyList.Length)
                        If (Cls_SearchKeyList.Length >= 1) Then
                            Call Disp_SearchData(NSDClass.NSD_PG_SearchDataNoStyle.Data_First, 0)
                            If (Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo) Is Nothing) = False Then
                                If (Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_TextBox(0).SetTextBox Is Nothing) = False Then
                                    Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_TextBox(0).SetTextBox.Focus()
                                End If
                            End If
                        End If
                    Else
                        ' Any other result is checked for a change the dialog reports: a data
                        ' change reloads and shows the record with CallReadID, a deletion shows a
                        ' notice that the displayed data was deleted and clears the form; any
                        ' other style does nothing.
                        Select Case .CallChangeDataStyle
                            Case SFrm_HelpList.NSD_CALLS_DATACHANGE_STYLE.Style_DataChange
                                Call DataReadAndDisp(.CallReadID)
                            Case SFrm_HelpList.NSD_CALLS_DATACHANGE_STYLE.Style_DataDelete
                                Dim StrMsg As String = "表示データは削除されました。"
                                Call NSDMsgBox(StrMsg, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, Nothing)
                                Call ClearData(True, False)
                        End Select
                    End If
                    ' Repaints after either path, while the dialog object is still in scope.
                    Me.Refresh()
                End With
            End Using

        Catch ex As Exception
        End Try
    End Sub

    Private Sub FromShow_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            With CType(sender, Button)
                ' Buttons without a Tag are ignored; a Tag that is not an NSD_PG_WriteButtonInfo
                ' makes the cast throw and the catch ends the handler.
                If (.Tag Is Nothing) = False Then
                    Select Case CType(.Tag, NSD_PG_CtrlInfo.NSD_PG_WriteButtonInfo).Int_TableNo
                        Case NSDSystemTable.TableNo.Tbl_ServerKanri
                        Case NSDSystemTable.TableNo.Tbl_ClientKanri
                    End Select
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TSMI_File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_File.Click
        Try
            ' When the File menu opens, Delete is enabled from BlnCls_Delete_Enabled; a first read
            ' ID of 0 forces the flag itself to False, which persists until other code sets it
            ' again.
            If Int64Cls_ReadDataID(0) = 0 Then
                BlnCls_Delete_Enabled = False
            End If
            TSMI_Delete.Enabled = BlnCls_Delete_Enabled
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TSMI_Write_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Write.Click
        Try
            ' Saving from the menu goes through the same WriteData routine as the form's write
            ' command.
            Call WriteData()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TSMI_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_New.Click
        Try
            ' New applies the same full clear, ClearData(True, False), that the help list applies
            ' after a deletion.
            Call ClearData(True, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TSMI_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Delete.Click
        Try
            ' Delete acts on the currently read data through Delete_ReadData; the File menu
            ' handler above decides whether this item is enabled.
            Call Delete_ReadData()
        Catch ex As Exception
        End Try
    End Sub
End Class
