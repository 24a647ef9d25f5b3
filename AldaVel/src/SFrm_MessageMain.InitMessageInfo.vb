' Binds the form's designer controls to the NSDTextBox and NSDCheckBox wrappers of one
' control-table entry, and prepares and releases the resources those wrappers share.
' Init_MessageInfoControl reads the table kind, its item definitions and an item-to-slot index,
' then sizes the wrapper arrays from the max counts. A first loop binds every textbox-kind item
' and a second loop binds every checkbox-kind item, and a final pass registers each item for
' control movement. Init_StdControl creates the drop-down button image and the help label list,
' which Init_MessageInfoControl hands to its buffer and adds to, so it is meant to run first.
' Init_End_StdControl disposes that image again.
Imports NSDCtrl
Imports NSDClass

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

    ''' <summary>初期化処理（対象テーブルのコントロールを初期化）</summary>
    ''' <param name="IntVal_Index">対象テーブルインデックス</param>
    Private Sub Init_MessageInfoControl(ByVal IntVal_Index As NSD_PG_CtrlTableInfo)
        ' Declared outside the Try so the Finally block can still dispose the buffer when an
        ' exception stops initialisation partway.
        Dim ClsEdit_TextBoxBuffer As NSD_ControlToBuffer_Info = Nothing

        ' Any exception ends initialisation at that point and is absorbed by the empty Catch, so
        ' controls after the failing item stay unbound; the Finally still releases the buffer.
        Try

            Dim IntLoop_Now As Integer  '暫定用ループカウンタ
            ' Stays 0 and is passed to every definition lookup below, so all item definitions and
            ' index tables come from data style 0.
            Dim Integer_DataItemControlStyle As Integer = 0
            ' One ArrayList slot per item index 0..IntColMax, filled lazily in the textbox loop
            ' and handed to Set_AddChangeGetTextBox after both loops.
            Dim ClsSub_AddChangeText() As ArrayList '増設用、変更前、変更後テキストの個別設定用
            ' The table kind selects the max counts, the item definitions and the index table used
            ' for the rest of this method.
            Dim CST_TableKind As NSDSystemTable.TableNo = Cls_MainCtrlInfo.Int_TableNo(IntVal_Index) 'テーブル種類
            Dim ClsSub_SystemTableWrite As NSDSystemTableWrite.NSDTableItemInputInfo '各テーブルの入力項目定義情報
            Dim Cls_SystemTableWriteIndex As NSDSystemTableWrite.NSDTableItemIndexInfo
            Dim ClsSub_OneTableInfo As NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo
            ' Foreground colours of the group boxes, buttons and value labels are reset to black
            ' before any binding, so each call starts from the same colour state.
            Cls_ControlInfo.SetForeColorBlack(GB_Main) '基本項目
            Cls_ControlInfo.SetForeColorBlack(GB_Deadline) '期限
            Cls_ControlInfo.SetForeColorBlack(GB_SenderDay) '送信日設定
            Cls_ControlInfo.SetForeColorBlack(Btn_Memo) '備考
            Cls_ControlInfo.SetForeColorBlack(Btn_SenderAddress_Help) '送信先アドレス（ヘルプボタン）
            Cls_ControlInfo.SetForeColorBlack(Btn_Text) '本文
            Cls_ControlInfo.SetForeColorBlack(Lbl_SenderDay01) '送信日設定１
            Cls_ControlInfo.SetForeColorBlack(Lbl_SenderDay02) '送信日設定２
            Cls_ControlInfo.SetForeColorBlack(Lbl_SenderDay03) '送信日設定３
            Cls_ControlInfo.SetForeColorBlack(Lbl_Next_SenderYMD_Value) '次回送信年月
            Cls_ControlInfo.SetForeColorBlack(Lbl_Before_SenderYMD_Value) '前回送信日
            Cls_ControlInfo.SetForeColorBlack(Lbl_LastWriteDay_Value) '更新日
            Cls_ControlInfo.SetForeColorBlack(Lbl_Text_Help_Msg) '本文ボタンヘルプ
            Cls_ControlInfo.SetForeColorBlack(Lbl_ListColor) '色選択ラベル
            ' Clearing first keeps repeated calls from duplicating the choices; the add order
            ' fixes their list positions: 0 指定日, 1 毎年x月x日, 2 毎月x日.
            With Cmb_DeadlineStyle
                .Items.Clear()
                .Items.Add("指定日")
                .Items.Add("毎年x月x日")
                .Items.Add("毎月x日")
            End With
            InitControl_ComboBox(Cmb_DeadlineStyle, GB_Deadline, Nothing)
            Init_UseComboBox(Cmb_UseKind)
            ' The colour info is created once and kept. The button's Tag and start colour are set
            ' only while the Tag is empty, so a later call keeps whatever colour the button
            ' already holds.
            If Cls_LineColorInfo Is Nothing Then Cls_LineColorInfo = New NSD_PG_LineColorInfo
            If Btn_LineColor.Tag Is Nothing Then
                Btn_LineColor.Tag = Cls_LineColorInfo
                Btn_LineColor.BackColor = Cls_LineColorInfo.Cls_StartColor
            End If

            Dim IntColMax As Integer = 0
            Dim IntCtrlMax As Integer = 0
            Dim IntCheckMax As Integer = 0
            ' The three counts are filled by reference. IntColMax serves below as an inclusive
            ' upper item index. IntCtrlMax and IntCheckMax serve as the sizes of the textbox and
            ' checkbox wrapper arrays.
            InitControl_GetMaxCount(CST_TableKind, Integer_DataItemControlStyle, IntColMax, IntCtrlMax, IntCheckMax)
            ' ReDim takes an upper bound, so IntColMax 25 gives 26 slots, 0..25, which matches the
            ' inclusive loop bound.
            ReDim ClsSub_AddChangeText(IntColMax)
            ClsSub_SystemTableWrite = ClsPub_SystemTableWrite(CST_TableKind, Integer_DataItemControlStyle)
            ' The index table maps an item number to its slot in the wrapper arrays; the arrays
            ' are always addressed by that slot, never by the item number itself.
            Cls_SystemTableWriteIndex = ClsPub_SystemTableWrite.TableCtrlIndex(CST_TableKind, Integer_DataItemControlStyle)
            ClsSub_OneTableInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(IntVal_Index)
            ' ReDim without Preserve drops any wrappers from an earlier call, so every call
            ' rebuilds this table's textboxes; with IntCtrlMax 0 the bound is -1 and the array is
            ' empty.
            ReDim ClsSub_OneTableInfo.Cls_TextBox(IntCtrlMax - 1)
            ' The buffer collects table number, style, control info, definitions, data file,
            ' button image and special index info, so that InitControl_OneTextBoxItem can set up
            ' each item; Finally disposes it.
            ClsEdit_TextBoxBuffer = New NSD_ControlToBuffer_Info
            With ClsEdit_TextBoxBuffer
                .SetTableNo = CST_TableKind
                .DataStyleNo = Integer_DataItemControlStyle
                .CtrlInfo = ClsSub_OneTableInfo
                .SystemTableWrite = Cls_SystemTableWrite
                .DataFile = ClsPub_DataFile
                .DropDownComboButtonImage = Cls_DropDownComboButtonImage
                .SpeciallyIndexInfo = Cls_SpeciallyIndexInfo
            End With

            ' Both binding loops step through enum values from Txt_MessageKind up to IntColMax
            ' inclusive, so items with lower indexes are never bound here.
            Const CST_StartItemNo As NSDSystemTableWrite.NSD_MessageInfo_TextIndex = NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_MessageKind
            IntLoop_Now = 0
            ' These two are declared outside the loop, so a value set for one item stays attached
            ' to every later item in index order until some Case overwrites it, and whatever
            ' remains at the end also enters the checkbox loop.
            Dim CST_AddCtrl As Object = Nothing
            Dim Cst_AddLabel As Object = Nothing
            Dim CST_MustInput As Boolean = True
            For item_row As NSDSystemTableWrite.NSD_MessageInfo_TextIndex = CST_StartItemNo To IntColMax
                'コントロール種類で処理を変更
                If ClsSub_SystemTableWrite.Items(item_row).Int_ControlKind <> NSDSystemTableWrite.NSD_INPUT_CONTROL_KIND.Kind_TextBox Then Continue For
                Dim IntLowKeyLength As Integer = 0 '0で入力制限無し
                Dim CST_BaseTextWidth As Integer = 0
                Dim CST_MultiLine As Boolean = False
                Dim InputCustomMsg As Label = Nothing
                ' The per-item list is created only once, and the whole array is passed on after
                ' both loops.
                If ClsSub_AddChangeText(item_row) Is Nothing Then ClsSub_AddChangeText(item_row) = New ArrayList
                Dim IntRecordNo As Integer = Cls_SystemTableWriteIndex.Items(item_row) '作成したインデックスに応じた配列番号を取得
                ' Right after the ReDim every slot is empty, so in practice a new wrapper is
                ' created for each bound item.
                If ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo) Is Nothing Then ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo) = New NSDTextBox
                InitControl_OneTextBox(ClsSub_OneTableInfo, IntRecordNo, item_row, CST_TableKind)

                ' Must-input is reset to True for each item; only the cases that set a custom
                ' prompt switch it off before the per-item setup below.
                CST_MustInput = True
                Dim BlnMoneyFormat As Boolean = False
                Dim BlnDispOnly As Boolean = False
                ' Each Case binds the wrapper to its form controls and may keep it in a form field
                ' for use elsewhere. An item index with no Case reaches Case Else and ends the
                ' whole loop, so later textbox items stay unbound.
                Select Case item_row
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_MessageKind
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_No
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_No
                            .SetLabel = Lbl_No
                        End With
                        ' Kept in Cls_Code_TextBox; the number item also sets the change-number
                        ' menu caption and registers the help-list function key.
                        Cls_Code_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                        TSMI_ChangeNo.Text = "スケジュール№の変更(&C)"
                        CST_AddCtrl = GB_Main
                        SetFKey(ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo), Cls_FKey.Int_Key_HELPList)
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Subject
                        'メッセージ件名
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Subject
                            .SetLabel = Lbl_Subject
                        End With
                        Cls_Subject_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Text
                        'メッセージ本文
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Text
                            .SetLabel = Lbl_Text
                            .SetButton = Btn_Text
                            .RunButton = NSDTextBox.NSD_TEXT_BUTTON.RUN_NOTHING
                            .RunButtonHelpOnOff = False
                            .InputTextChangeWidth = False
                        End With
                        ' Passed as the multi-line flag to InitControl_OneTextBoxItem below.
                        CST_MultiLine = True
                        ' The body's help message label is attached as an extra label, and it also
                        ' carries to later items until a Case clears Cst_AddLabel, as
                        ' Txt_DeadlineStyle does.
                        Cst_AddLabel = Lbl_Text_Help_Msg
                        Cls_Text_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_DeadlineStyle
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_DeadlineStyle
                            .SetLabel = Lbl_DeadlineStyle
                            .SetComboBox = Cmb_DeadlineStyle
                        End With
                        ' From here GB_Deadline is attached to this and the following date items
                        ' until another Case replaces it.
                        CST_AddCtrl = GB_Deadline
                        Cst_AddLabel = Nothing
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Day01
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Day01
                            .SetLabel = Lbl_Day01
                            .InputCustomMsg = "日付を入力します。"
                            CST_MustInput = False
                        End With
                        ' Set_DateButton ties the date help button to this wrapper.
                        Set_DateButton(ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo), Btn_Day01_Help)
                        Cls_Day01_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Day02_Month
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Day02_Month
                            .SetLabel = Lbl_Day02_Month
                        End With
                        Cls_Day02_Month_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Day02_Day
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Day02_Day
                            .SetLabel = Lbl_Day02_Day
                            .InputCustomMsg = "日を入力します。(31：月末)"
                            CST_MustInput = False
                        End With
                        Cls_Day02_Day_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_D_Year
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_D_Year
                        End With
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_D_Month
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_D_Month
                        End With
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_D_Day
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_D_Day
                        End With
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay01
                        ' Clearing the carried group control keeps it from being attached to this
                        ' item and those after it.
                        CST_AddCtrl = Nothing
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderDay01
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetNumericUpDown = NUD_SenderDay01
                        End With
                        ' Each send-day NumericUpDown gets its own check box attached as an extra
                        ' label. GB_SenderDay, set here, stays in Cst_AddLabel for the 02 and 03
                        ' items because their cases do not reset it.
                        CST_AddCtrl = Chk_SenderDay01
                        Cst_AddLabel = GB_SenderDay
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay02
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderDay02
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetNumericUpDown = NUD_SenderDay02
                        End With
                        CST_AddCtrl = Chk_SenderDay02
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay03
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderDay03
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetNumericUpDown = NUD_SenderDay03
                        End With
                        CST_AddCtrl = Chk_SenderDay03
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay04
                        ' Clearing both values means the 04 NumericUpDown gets only its check box
                        ' and not GB_SenderDay.
                        CST_AddCtrl = Nothing
                        Cst_AddLabel = Nothing
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderDay04
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetNumericUpDown = NUD_SenderDay04
                        End With
                        CST_AddCtrl = Chk_SenderDay04
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Next_SenderYMD
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Next_SenderYMD
                            .SetLabel = Lbl_Next_SenderYMD
                            .SetEqualValueLabel = Lbl_Next_SenderYMD_Value
                        End With
                        ' Display-only items are made read-only with a grey background after the
                        ' standard setup below; SetEqualValueLabel ties the separate value label
                        ' to this item.
                        BlnDispOnly = True
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Next_SenderMonth
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Next_SenderMonth
                            .InputCustomMsg = "次回送信年月日を表示します。"
                            CST_MustInput = False
                        End With
                        BlnDispOnly = True
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Next_SenderDay
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Next_SenderDay
                        End With
                        BlnDispOnly = True
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderAddress
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_SenderAddress
                            .SetLabel = Lbl_SenderAddress
                            .SetButton = Btn_SenderAddress_Help
                            .InputCustomMsg = "送信先のEメールアドレスを入力します。(複数の場合は、"";""で区切ります。)"
                        End With
                        ' The first assignment is replaced two lines later, so the address item
                        ' ends with GB_Main attached and no extra label.
                        CST_AddCtrl = Nothing
                        Cst_AddLabel = Nothing
                        CST_AddCtrl = GB_Main
                        CST_MultiLine = True
                        Cls_Address_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderName
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_SenderName
                        End With
                        BlnDispOnly = True
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Before_SenderYMD
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Before_SenderYMD
                            .SetLabel = Lbl_Before_SenderYMD
                            .SetEqualValueLabel = Lbl_Before_SenderYMD_Value
                            .InputCustomMsg = "前回送信済み年月日を表示します。"
                            CST_MustInput = False
                        End With
                        BlnDispOnly = True
                        Cls_Before_SenderYMD_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Memo
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_Memo
                            .SetLabel = Lbl_Memo
                            .SetButton = Btn_Memo
                            .RunButton = NSDTextBox.NSD_TEXT_BUTTON.RUN_NOTHING
                            .RunButtonHelpOnOff = False
                            .InputTextChangeWidth = False
                        End With
                        CST_MultiLine = True
                        BlnDispOnly = True
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_UseKind
                        'メッセージ使用区分
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            .SetTextBox = Txt_UseKind
                            .SetLabel = Lbl_UseKind                 'ラベル設定
                            .SetComboBox = Cmb_UseKind
                            .InputTextChangeWidth = False
                        End With
                        ' Element 0 of Cls_LastInputTextBoxCheck holds the use-kind text box.
                        Cls_LastInputTextBoxCheck(0) = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).SetTextBox
                        CST_AddCtrl = Nothing
                        Cst_AddLabel = Nothing
                        CST_AddCtrl = GB_Main
                    Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_DataInputLastDay
                        With ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                            ' The last-input-day item is bound to the Txt_LastWriteDay controls
                            ' and is display-only.
                            .SetTextBox = Txt_LastWriteDay
                            .SetLabel = Lbl_LastWriteDay
                            .SetEqualValueLabel = Lbl_LastWriteDay_Value
                            .InputCustomMsg = "更新日を表示します。"
                            CST_MustInput = False
                        End With
                        BlnDispOnly = True
                        Cls_DataInputLastDay_TextBox = ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo)
                    Case Else
                        ' Leaves the loop, so no textbox item at a higher index is bound.
                        Exit For
                End Select
                '追加情報
                If CST_AddCtrl IsNot Nothing Then
                    ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).AddLabelCtrl(CST_AddCtrl, False)
                End If
                If Cst_AddLabel IsNot Nothing Then
                    ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).AddLabelCtrl(Cst_AddLabel, False)
                End If
                If InputCustomMsg IsNot Nothing Then
                    Dim HelpLbl As New NSDLabel(InputCustomMsg, 1, 2)
                    HelpLbl.AutoSizeWHChange = True
                    HelpLbl.AutoSizeRefresh()
                    Cls_HelpLabelList.Add(HelpLbl)
                End If
                If BlnMoneyFormat Then
                    ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).LostFocusDataChange = True
                    ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).MoneySetKanma = True
                End If
                ' Standard textbox settings come first, then the per-item buffer setup with
                ' must-input, multi-line and width 0, then the button settings. The read-only and
                ' colour values set below are written after all three calls.
                InitControl_TextBox_SetStdInfo(ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo))
                ClsEdit_TextBoxBuffer.InitControl_OneTextBoxItem(IntRecordNo, item_row, CST_MustInput, CST_MultiLine, CST_BaseTextWidth)
                InitControl_Button_SetStdInfo(ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo))

                If BlnDispOnly AndAlso ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).SetTextBox IsNot Nothing Then
                    ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).SetTextBox.ReadOnly = BlnDispOnly
                    ' RGB(241, 241, 241) converted through FromOle gives the light grey background
                    ' for display-only fields.
                    ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).SetTextBox.BackColor = ColorTranslator.FromOle(RGB(241, 241, 241))
                End If

                ' InputCustomMsg2 is cleared for every bound item, whatever its Case set.
                ClsSub_OneTableInfo.Cls_TextBox(IntRecordNo).InputCustomMsg2 = Nothing
            Next

            ' The checkbox array is rebuilt only when the count is at least 1; for example, 4
            ' gives slots 0..3. With 0, whatever array the table already held is left as it is.
            If IntCheckMax >= 1 Then
                ReDim ClsSub_OneTableInfo.Cls_CheckBox(IntCheckMax - 1)
                For item_row As NSDSystemTableWrite.NSD_MessageInfo_TextIndex = CST_StartItemNo To IntColMax
                    'コントロール種類で処理を変更
                    If ClsSub_SystemTableWrite.Items(item_row).Int_ControlKind <> NSDSystemTableWrite.NSD_INPUT_CONTROL_KIND.Kind_CheckBox Then Continue For
                    Dim IntRecordNo As Integer = Cls_SystemTableWriteIndex.Items(item_row) '作成したインデックスに応じた配列番号を取得
                    ' Unlike the textbox slots, a new NSDCheckBox is always created here.
                    ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo) = New NSDCheckBox
                    InitControl_OneCheckBox(ClsSub_OneTableInfo, IntRecordNo, item_row)

                    ' Each check box is bound to its form control, and its NumericUpDown and day
                    ' label are registered through AddCheckedEnabledCtrl; the 04 check box
                    ' registers no label.
                    Select Case item_row
                        Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay01
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).SetCheckBox = Chk_SenderDay01
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddCheckedEnabledCtrl(NUD_SenderDay01)
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddCheckedEnabledCtrl(Lbl_SenderDay01)
                            ' GB_SenderDay is set only for the 01 check box and is never reset in
                            ' this loop, so it is also attached to the later check boxes.
                            CST_AddCtrl = GB_SenderDay
                        Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay02
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).SetCheckBox = Chk_SenderDay02
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddCheckedEnabledCtrl(NUD_SenderDay02)
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddCheckedEnabledCtrl(Lbl_SenderDay02)
                        Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay03
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).SetCheckBox = Chk_SenderDay03
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddCheckedEnabledCtrl(NUD_SenderDay03)
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddCheckedEnabledCtrl(Lbl_SenderDay03)
                        Case NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay04
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).SetCheckBox = Chk_SenderDay04
                            ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddCheckedEnabledCtrl(NUD_SenderDay04)
                    End Select
                    ' A check box without caption text gets a border width of 2.
                    If String.IsNullOrEmpty(ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).SetCheckBox.Text) Then
                        ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).BorderWidth = 2
                    End If
                    If CST_AddCtrl IsNot Nothing Then
                        ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddLabelCtrl(CST_AddCtrl)
                    End If
                    If Cst_AddLabel IsNot Nothing Then ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).AddLabelCtrl(Cst_AddLabel)
                    With ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo)
                        ' Because the wrapper is created new above, the suffix is appended once
                        ' per call; an empty message stays empty.
                        If NSDIsNullOrEmpty(.CustomMsg) = False Then
                            .CustomMsg = String.Concat(.CustomMsg, "の場合はチェックを付けます。")
                        End If
                    End With

                    ' The box is disabled when its definition marks the item read-only.
                    ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo).SetCheckBox.Enabled = Not ClsSub_SystemTableWrite.Items(item_row).Txt_ReadOnly
                    InitControl_CheckBox_SetStdInfo(ClsSub_OneTableInfo.Cls_CheckBox(IntRecordNo))
                Next
            End If

            ' Runs after both loops, so it sees every textbox wrapper and the per-item lists.
            Set_AddChangeGetTextBox(ClsSub_OneTableInfo, ClsSub_AddChangeText, Cls_SystemTableWriteIndex)

            ' The move info and the control list are created only when missing and are kept across
            ' calls; MultilineMoveUpDown is set only at creation.
            If ClsSub_OneTableInfo.Cls_CtrlMoveInfo Is Nothing Then
                ClsSub_OneTableInfo.Cls_CtrlMoveInfo = New NSDControlMove.NSD_C_MoveInfo
                ClsSub_OneTableInfo.Cls_CtrlMoveInfo.MultilineMoveUpDown = True
            End If
            If ClsSub_OneTableInfo.Cls_CtrlList Is Nothing Then
                ClsSub_OneTableInfo.Cls_CtrlList = New ArrayList
            End If

            ' The settings object carries the running index Int_MIndex. This loop never advances
            ' it, so InitControl_SetMaintenanceCtrlInfo has to raise it or the loop does not end.
            Dim CtrlSettingSub As New NSD_PG_MaintenanceCtrlSettingInfo
            CtrlSettingSub.Cls_DKind = ClsSub_OneTableInfo
            Dim Obj_TabPage As Object = Nothing

            While CtrlSettingSub.Int_MIndex <= IntColMax
                Dim item_row As NSDSystemTableWrite.NSD_PG_TableFieldInfo = Nothing
                ' Fills item_row by reference with the field definition at the current index.
                ClsPub_SystemTableWrite.GetTableFieldName(CST_TableKind, CtrlSettingSub.Int_MIndex, item_row, -1)
                Dim Int_CtrlStyle As NSDControlMove.NSD_CM_Ctrl_Style = NSDControlMove.NSD_CM_Ctrl_Style.Style_TextBox
                ' NumericUpDown items move like textboxes; any other kind keeps the textbox
                ' default set above.
                Select Case item_row.Int_ControlKind
                    Case NSDSystemTableWrite.NSD_INPUT_CONTROL_KIND.Kind_TextBox
                        Int_CtrlStyle = NSDControlMove.NSD_CM_Ctrl_Style.Style_TextBox
                    Case NSDSystemTableWrite.NSD_INPUT_CONTROL_KIND.Kind_CheckBox
                        Int_CtrlStyle = NSDControlMove.NSD_CM_Ctrl_Style.Style_CheckBox
                    Case NSDSystemTableWrite.NSD_INPUT_CONTROL_KIND.Kind_NumericUpDown
                        Int_CtrlStyle = NSDControlMove.NSD_CM_Ctrl_Style.Style_TextBox
                End Select
                ' The tab page is always Nothing here, so no item is tied to a tab page.
                Obj_TabPage = Nothing
                With CtrlSettingSub
                    .Int_CStyle = Int_CtrlStyle
                    .Int_SkipGroupNo = item_row.Int_SkipGroupNo
                    .Int_SIndex = CtrlSettingSub.Int_MIndex
                    .Ctrl_TabPage = Obj_TabPage
                End With
                InitControl_SetMaintenanceCtrlInfo(CtrlSettingSub)
            End While

            '項目移動の為に一括設定
            ClsSub_OneTableInfo.Cls_CtrlMoveInfo.SetSkipList()

        Catch ex As Exception

        Finally
            ' Runs whether or not an exception occurred, so the buffer is always released.
            If ClsEdit_TextBoxBuffer IsNot Nothing Then
                ClsEdit_TextBoxBuffer.Dispose()
                ClsEdit_TextBoxBuffer = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets up the resources shared by the binding code: status texts, the drop-down button image,
    ''' the help label list and the Tags of the size menu items. Any exception is absorbed and ends
    ''' the setup at that point.
    ''' </summary>
    Private Sub Init_StdControl()
        Try
            ToolStripStatusLabel1.Text = Nothing '多重起動時メッセージの設定
            ToolStripStatusLabel2.Text = Nothing 'CSV出力中データ件数
            'コンボボックス（リストボタン）共通設定
            If Cls_DropDownComboButtonImage Is Nothing Then
                ' The image is fetched only once; the helper object is needed only for this call.
                Dim Cls_Info As New NSD_ControlInfo
                Cls_DropDownComboButtonImage = Cls_Info.GetDropDownComboButtonImage
                Cls_Info = Nothing
            End If
            ' Clone gives Btn_HelpList its own image, so disposing the shared image in
            ' Init_End_StdControl does not dispose the button's copy.
            If Cls_DropDownComboButtonImage IsNot Nothing Then Btn_HelpList.BackgroundImage = CType(Cls_DropDownComboButtonImage.Clone, Image)
            NUD_DispData.ForeColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TextForColor '標準文字色設定

            ' Created once; Init_MessageInfoControl adds help labels to this list.
            If Cls_HelpLabelList Is Nothing Then Cls_HelpLabelList = New ArrayList

            '入力文字量設定
            TSMI_InputTxtSize_01.Tag = NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL
            ' Each input-size menu item's Tag holds the text-size value it stands for, so the
            ' value can be read back from the item itself.
            TSMI_InputTxtSize_02.Tag = NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_01
            TSMI_InputTxtSize_03.Tag = NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_02
            TSMI_InputTxtSize_04.Tag = NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_03
            TSMI_InputTxtSize_05.Tag = NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_04
            TSMI_InputTxtSize_06.Tag = NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_05
            ' The three display-size items carry their control state style in Tag in the same way.
            TSMI_Size_Normal.Tag = NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE.STATE_NORMAL
            TSMI_Size_Middle.Tag = NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE.STATE_MIDDLE
            TSMI_Size_Large.Tag = NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE.STATE_LARGE
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Disposes the shared drop-down image and sets the field to Nothing, so a later
    ''' Init_StdControl creates a new one instead of using a disposed image.
    ''' </summary>
    Private Sub Init_End_StdControl()
        Try
            If Cls_DropDownComboButtonImage IsNot Nothing Then
                Cls_DropDownComboButtonImage.Dispose()
                Cls_DropDownComboButtonImage = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
