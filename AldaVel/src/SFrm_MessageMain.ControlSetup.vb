' Prepares the form's input controls and moves data between them and the record buffer. Setup
' methods fill the use-state combo box, apply colours and attach focus, key and value handlers to
' wrapped text boxes, numeric up-downs, check boxes and buttons, and register each item with the
' control-move list and a parallel per-item control list. Set_HelpList stores the dialog, the help
' button and the other-form info on a text box, and InitControl_TextBox_SetStdInfo and
' InitControl_Button_SetStdInfo later read them, so it has to run first for those buttons to be
' wired. Shared state lives in form fields such as Cls_CmbBoxList, Cls_MainCtrlInfo and the font
' rate. SetAnyCtrlToDataBuffer copies values in either direction and, unlike the setup methods,
' passes failures on to its caller.
Imports NSD_DenpyoDataInfo
Imports AldaVel.NSDSystemTable
Imports AldaVel.NSDSystemTableWrite
Imports NSDControlMove
Imports AldaVel.NSD_PG_CtrlInfo
Imports NSDClass
Imports NSDDataFile

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

    'メインコントロール情報
    'コンボボックスリスト情報
    'IME変換テーブル
    'フォント拡張率
    'ヘルプコンボボックス情報
    '伝票種別情報

#Region "コンボボックスイニシャル・取込処理"
    ''' <summary>
    ''' コンボボックスの初期データ設定処理
    ''' </summary>
    ''' <param name="ClsRef_Cmb"></param>
    ''' <remarks></remarks>
    Private Sub Init_UseComboBox(ByRef ClsRef_Cmb As ComboBox)
        ' Any exception is caught and dropped, so a failure partway leaves the combo with only the
        ' entries added up to that point.
        Try
            With ClsRef_Cmb
                ' Clearing first means repeated calls rebuild the list rather than append to it,
                ' and the list ends with two entries: in-use, then stopped.
                .Items.Clear()
                Dim StrDispName As String = Nothing
                'コンボボックス項目、使用中
                ClsPub_Table.SetUsedDispName(False, NSD_DATA_USE_KIND.USE_OK, StrDispName)
                ' StrDispName is passed to SetUsedDispName and then used as the item text, so the
                ' entry shows whatever that call left in it for USE_OK; the kind value travels
                ' with the item so handlers can read it back from the selection.
                .Items.Add(New NSD_PG_CtrlInfo.NSD_PG_HelpList_UseKindInfo(StrDispName, NSD_DATA_USE_KIND.USE_OK))
                'コンボボックス項目、未使用
                ClsPub_Table.SetUsedDispName(False, NSD_DATA_USE_KIND.USE_STOP, StrDispName)
                ' The same variable is reused for the stopped entry, so its text is what
                ' SetUsedDispName leaves after the USE_STOP call.
                .Items.Add(New NSD_PG_CtrlInfo.NSD_PG_HelpList_UseKindInfo(StrDispName, NSD_DATA_USE_KIND.USE_STOP))
                ' Index 0 is the USE_OK entry because it was added first, so a freshly set-up
                ' combo shows the in-use state.
                .SelectedIndex = 0
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' コンボボックスを初期化する
    ''' </summary>
    ''' <param name="ClsRef_Cmb">コンボボックス アドレス</param>
    ''' <param name="ClsRef_ParentBColorChange">使用中、未使用場合背景色を変更するレール</param>
    ''' <param name="ClsRef_TabControl">タブコントロール</param>
    ''' <remarks></remarks>
    Private Sub InitControl_ComboBox(ByRef ClsRef_Cmb As ComboBox, _
                                     ByRef ClsRef_ParentBColorChange As Object, _
                                     ByRef ClsRef_TabControl As Object)
        Try
            'コンボボックス情報の設定
            If Cls_CmbBoxList Is Nothing Then Cls_CmbBoxList = New ArrayList()
            ' The list is created on first use; each call appends one entry tying the combo to the
            ' control whose back colour follows its state and to its tab control, with no check
            ' for a combo already registered.
            Cls_CmbBoxList.Add(New NSD_Combobox_Info(ClsRef_Cmb, ClsRef_ParentBColorChange, ClsRef_TabControl))
            'コンボボックスイベント設定
            AddHandler ClsRef_Cmb.GotFocus, AddressOf Cmb_GotFocus '得てフォーカスイベント
            AddHandler ClsRef_Cmb.LostFocus, AddressOf Cmb_LostFocus 'ロスとフォーカスイベント
            AddHandler ClsRef_Cmb.SelectedIndexChanged, AddressOf Cmb_SelectedIndexChanged ' 選択項目変更イベント
            AddHandler ClsRef_Cmb.KeyDown, AddressOf Cmb_KeyDown 'キーダウンイベント
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "テキストボックスの設定処理"

    ''' <summary>
    ''' テキストボックスのイニシャル処理
    ''' </summary>
    ''' <param name="ClsRef_TextBox">テキストコントロールの設定</param>
    ''' <remarks></remarks>
    Private Sub InitControl_TextBox_SetStdInfo(ByRef ClsRef_TextBox As NSDTextBox)
        Try
            With ClsRef_TextBox
                ' Values are wiped only when TextInitialize is set; otherwise existing text and
                ' numeric values are kept and only colours and handlers are applied.
                If .TextInitialize = True Then
                    'テキスト初期化
                    If .SetTextBox Is Nothing = False Then
                        .SetTextBox.Text = Nothing
                        ' The equal-value label is cleared only inside the text box branch, so a
                        ' wrapper without a text box keeps its label text.
                        If .SetEqualValueLabel Is Nothing = False Then
                            .SetEqualValueLabel.Text = Nothing
                        End If
                    End If
                    If .SetNumericUpDown Is Nothing = False Then
                        ' Resetting to Minimum rather than zero keeps the value inside the
                        ' control's allowed range; for example, a range of 1 to 99 resets to 1.
                        .SetNumericUpDown.Value = .SetNumericUpDown.Minimum
                    End If
                End If
                'フォーカスされた時の色
                .GotFocusColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_InputTextBackColor
                ' Focus colours come from the client colour settings, so a change there alters
                ' every text box set up here.
                .GotFocus_LabelColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
                .GotFocus_ComboBoxColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_InputTextBackColor
                '入力可能コントロールは背景色が白に設定
                .TextBoxForColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TextForColor
                'ラベルコントロールの色の設定
                If .SetLabel Is Nothing = False Then
                    .SetLabel.ForeColor = Color.Black
                End If
                ' LabelCtrlList is used only for its count; the labels themselves are reached
                ' through LabelCtrl by index from 0 to Count - 1, and an empty list skips the
                ' loop.
                If .LabelCtrlList Is Nothing = False Then
                    Dim IntLoopCounter As Integer
                    For IntLoopCounter = 0 To .LabelCtrlList.Count - 1
                        .LabelCtrl(IntLoopCounter).ForeColor = Color.Black
                    Next
                End If
                If .SetTextBox Is Nothing = False Then
                    If .SetTextBox.ReadOnly = True Then
                        ' Read-only boxes get a light grey back colour and editable ones get
                        ' white; FromOle reads the RGB value, and with three equal components the
                        ' byte order does not change the result.
                        .SetTextBox.BackColor = ColorTranslator.FromOle(RGB(241, 241, 241))
                    Else
                        .SetTextBox.BackColor = Color.White
                    End If
                End If
                'コンボ/テキストコントロールの色の設定
                If .SetNumericUpDown Is Nothing = False Then
                    If .SetNumericUpDown.ReadOnly = True Then
                        .SetNumericUpDown.BackColor = ColorTranslator.FromOle(RGB(241, 241, 241))
                    Else
                        .SetNumericUpDown.BackColor = Color.White
                    End If
                End If
                'ロストフォーカス時の色
                .LostFocusColor = Color.White
                'スパン用フォント拡張率設定
                .FontSizeRate = SngCls_FontRate
                'ロストフォーカス時、拡張率を戻す
                .LostFocusSizeReturn = True

                ' Text box handlers are attached only when the wrapper holds a text box; a wrapper
                ' holding only a numeric up-down gets the branch below instead.
                If .SetTextBox Is Nothing = False Then
                    'テキストコントロールの色の設定
                    '他コントロールでのフォーカスイベント
                    AddHandler .Event_TextGotFocus, AddressOf TextBox_GotFocus
                    AddHandler .SetTextBox.KeyDown, AddressOf TextBox_KeyDown
                    ' Two handlers, TextPreviewKeyDown here and TextBox_PreviewKeyDown below, are
                    ' attached to the same event and run in the order they are added.
                    AddHandler .Event_TextPreviewKeyDown, AddressOf TextPreviewKeyDown
                    '他コントロールでのロストフォーカス
                    AddHandler .Event_TextLostFocus, AddressOf TextBox_LostFocus
                    'メッセージ処理
                    AddHandler .Event_TextPreviewKeyDown, AddressOf TextBox_PreviewKeyDown
                End If
                If .SetNumericUpDown Is Nothing = False Then
                    'テキストコントロールの色の設定
                    '他コントロールでのフォーカスイベント
                    AddHandler .Event_NumericUpDownGotFocus, AddressOf NumericUpDown_GotFocus
                    '他コントロールでのロストフォーカス
                    AddHandler .Event_NumericUpDownLostFocus, AddressOf NumericUpDown_LostFocus
                    'タグ項目変更
                    AddHandler .SetNumericUpDown.ValueChanged, AddressOf NumericUpDown_ValueChanged
                End If
                'フォーム表示処理
                If .SetOtherFormObject Is Nothing = False Then
                    ' SetOtherFormObject is filled by Set_HelpList, so the write button is wired
                    ' only if that ran first for this text box.
                    Dim InfVal_OtherInfo As NSD_PG_OtherFormRunInfo = .SetOtherFormObject ' 表示対象情報
                    Dim InfVal_WriteInfo As New NSD_PG_WriteButtonInfo() '書込ボタン情報
                    InfVal_WriteInfo.Int_TableNo = InfVal_OtherInfo.Int_Form_TableNo
                    InfVal_WriteInfo.Cls_TextBox = ClsRef_TextBox
                    ' A help list set up without a write button leaves Cls_Button empty, and then
                    ' no click handler is attached.
                    If InfVal_OtherInfo.Cls_Button Is Nothing = False Then
                        ' The button's Tag carries the table number and the owning text box, which
                        ' is how FromShow_Button_Click learns which table and text box the click
                        ' belongs to.
                        InfVal_OtherInfo.Cls_Button.Tag = InfVal_WriteInfo
                        AddHandler InfVal_OtherInfo.Cls_Button.Click, AddressOf FromShow_Button_Click
                    End If
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "チェックボックス設定処理"

    ''' <summary>
    ''' チェックボックスコントロールの基本設定
    ''' </summary>
    ''' <param name="ClsRef_CheckBox"></param>
    ''' <remarks></remarks>
    Private Sub InitControl_CheckBox_SetStdInfo(ByRef ClsRef_CheckBox As NSDCheckBox)
        ' Resets the check box to unchecked with black text before attaching its focus,
        ' checked-change and validated handlers; each call attaches them again.
        Try
            With ClsRef_CheckBox
                'チェックボックス チェック状態初期化
                .SetCheckBox.Checked = False
                If .SetCheckBox Is Nothing = False Then
                    .SetCheckBox.ForeColor = Color.Black
                End If
                'ラベル初期化
                If .SetLabel Is Nothing = False Then
                    .SetLabel.ForeColor = Color.Black
                End If
                If .LabelCtrlList Is Nothing = False Then
                    Dim IntLoopCounter As Integer
                    For IntLoopCounter = 0 To .LabelCtrlList.Count - 1
                        .LabelCtrl(IntLoopCounter).ForeColor = Color.Black
                    Next
                End If
                'フォーカスイベント
                AddHandler .Event_CheckBoxGotFocus, AddressOf CheckBox_GotFocus
                'CheckChangeイベント
                AddHandler .Event_CheckBoxCheckedChanged, AddressOf CheckBox_CheckedChanged
                'ロストフォーカスイベント
                AddHandler .Event_CheckBoxValidated, AddressOf CheckBox_Validated
            End With
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "項目追加処理"

    ''' <summary>
    ''' 保守対象コントロールの設定処理
    ''' </summary>
    ''' <param name="ClsRef_DCSI">コントロール設定情報</param>
    ''' <remarks></remarks>
    Private Sub InitControl_SetMaintenanceCtrlInfo(ByRef ClsRef_DCSI As NSD_PG_MaintenanceCtrlSettingInfo)
        ' Registers one maintenance item: the style decides which control is taken, and the
        ' running indices in the setting info pick the next text box or check box and the item
        ' slot.
        Try
            Dim ClsRef_CSI As NSD_PG_MaintenanceCtrlSettingInfo = ClsRef_DCSI

            ' Each call handles one item and ends by advancing Int_MIndex, so Int_MIndex counts
            ' items while Int_TxtBoxIndex and Int_CheckBoxIndex count only their own kind.
            Select Case ClsRef_CSI.Int_CStyle

                Case NSD_CM_Ctrl_Style.Style_TextBox
                    ' A text-box item may wrap a text box or a numeric up-down, and the text box
                    ' is preferred when both are present.
                    If ClsRef_CSI.Cls_DKind.Cls_TextBox(ClsRef_CSI.Int_TxtBoxIndex).SetTextBox Is Nothing = False Then
                        Dim InfVal_CtrlInfo As NSD_CM_ItemInfo
                        '単体項目情報の登録
                        InfVal_CtrlInfo = New NSD_CM_ItemInfo(ClsRef_CSI.Cls_DKind.Cls_TextBox(ClsRef_CSI.Int_TxtBoxIndex).SetTextBox, _
                                                              ClsRef_CSI.Int_CStyle, ClsRef_CSI.Int_MIndex, True, False, ClsRef_CSI.Ctrl_TabPage)
                        InfVal_CtrlInfo.SkipGroupNo = ClsRef_DCSI.Int_SkipGroupNo
                        InfVal_CtrlInfo.SIndexNo = ClsRef_DCSI.Int_SIndex
                        ' Adding to Cls_CtrlMoveInfo gives the control its place in focus
                        ' movement, with the skip group and S index taken from the same setting
                        ' info.
                        ClsRef_CSI.Cls_DKind.Cls_CtrlMoveInfo.AddControl(InfVal_CtrlInfo)

                        '制御オブジェクト（テキストボックスありバージョン）を設定する
                        Dim ClsVal_Textb_MaintenanceInfo As New NSD_PG_Text_MaintenanceInfo()
                        ClsVal_Textb_MaintenanceInfo.Int_TextIndex = ClsRef_CSI.Int_TxtBoxIndex
                        ClsVal_Textb_MaintenanceInfo.Int_ItemIndex = ClsRef_CSI.Int_MIndex
                        ClsVal_Textb_MaintenanceInfo.Int_CtrlStyle = NSD_D_DDI_ITEM_CTRL_STYLE.Style_TextBox
                        ClsVal_Textb_MaintenanceInfo.Cls_TextList = ClsRef_CSI.Cls_DKind.Cls_TextBoxList
                        'オブジェクトを持たせる
                        ClsRef_CSI.Cls_DKind.Cls_TextBox(ClsRef_CSI.Int_TxtBoxIndex).SetObject = ClsVal_Textb_MaintenanceInfo
                        ' Cls_CtrlList receives one entry per item in item order, so its positions
                        ' match Int_MIndex; the maintenance object also keeps a reference to that
                        ' list.
                        ClsRef_CSI.Cls_DKind.Cls_CtrlList.Add(ClsRef_CSI.Cls_DKind.Cls_TextBox(ClsRef_CSI.Int_TxtBoxIndex))
                        'コントロール情報管理クラスを設定する
                        ClsVal_Textb_MaintenanceInfo.Cls_CtrlList = ClsRef_CSI.Cls_DKind.Cls_CtrlList
                        ClsRef_CSI.Int_TxtBoxIndex += 1
                    ElseIf ClsRef_CSI.Cls_DKind.Cls_TextBox(ClsRef_CSI.Int_TxtBoxIndex).SetNumericUpDown Is Nothing = False Then
                        Dim InfVal_CtrlInfo As NSD_CM_ItemInfo
                        '単体項目情報の登録
                        InfVal_CtrlInfo = New NSD_CM_ItemInfo(ClsRef_CSI.Cls_DKind.Cls_TextBox(ClsRef_CSI.Int_TxtBoxIndex).SetNumericUpDown, _
                                                              ClsRef_CSI.Int_CStyle, ClsRef_CSI.Int_MIndex, True, False, ClsRef_CSI.Ctrl_TabPage)
                        InfVal_CtrlInfo.SkipGroupNo = ClsRef_DCSI.Int_SkipGroupNo
                        InfVal_CtrlInfo.SIndexNo = ClsRef_DCSI.Int_SIndex
                        ClsRef_CSI.Cls_DKind.Cls_CtrlMoveInfo.AddControl(InfVal_CtrlInfo)

                        '制御オブジェクト（テキストボックスありバージョン）を設定する
                        Dim ClsVal_Textb_MaintenanceInfo As New NSD_PG_Text_MaintenanceInfo()
                        ClsVal_Textb_MaintenanceInfo.Int_TextIndex = ClsRef_CSI.Int_TxtBoxIndex
                        ClsVal_Textb_MaintenanceInfo.Int_ItemIndex = ClsRef_CSI.Int_MIndex
                        ' A numeric up-down item is recorded with the text box style and the same
                        ' text list as a plain text box.
                        ClsVal_Textb_MaintenanceInfo.Int_CtrlStyle = NSD_D_DDI_ITEM_CTRL_STYLE.Style_TextBox
                        ClsVal_Textb_MaintenanceInfo.Cls_TextList = ClsRef_CSI.Cls_DKind.Cls_TextBoxList
                        'オブジェクトを持たせる
                        ClsRef_CSI.Cls_DKind.Cls_TextBox(ClsRef_CSI.Int_TxtBoxIndex).SetObject = ClsVal_Textb_MaintenanceInfo
                        ClsRef_CSI.Cls_DKind.Cls_CtrlList.Add(ClsRef_CSI.Cls_DKind.Cls_TextBox(ClsRef_CSI.Int_TxtBoxIndex))
                        'コントロール情報管理クラスを設定する
                        ClsVal_Textb_MaintenanceInfo.Cls_CtrlList = ClsRef_CSI.Cls_DKind.Cls_CtrlList
                        ClsRef_CSI.Int_TxtBoxIndex += 1
                    Else
                        ' Even an empty text-box slot advances the text box index, so the next
                        ' text-box item still lines up with its own wrapper.
                        ClsRef_CSI.Int_TxtBoxIndex += 1
                    End If
                Case NSD_CM_Ctrl_Style.Style_CheckBox
                    Dim InfVal_CtrlInfo As NSD_CM_ItemInfo
                    '単体項目情報の登録
                    InfVal_CtrlInfo = New NSD_CM_ItemInfo(ClsRef_CSI.Cls_DKind.Cls_CheckBox(ClsRef_CSI.Int_CheckBoxIndex).SetCheckBox(), _
                                                          ClsRef_CSI.Int_CStyle, ClsRef_CSI.Int_MIndex, True, False, ClsRef_CSI.Ctrl_TabPage)
                    InfVal_CtrlInfo.SkipGroupNo = ClsRef_DCSI.Int_SkipGroupNo
                    InfVal_CtrlInfo.SIndexNo = ClsRef_DCSI.Int_SIndex
                    ClsRef_CSI.Cls_DKind.Cls_CtrlMoveInfo.AddControl(InfVal_CtrlInfo)

                    '制御オブジェクト（チェックボックスバージョン）を設定する
                    Dim ClsVal_Textb_MaintenanceInfo As New NSD_PG_Text_MaintenanceInfo()
                    ' A check box has no text box slot, so the text index is -1 and the text list
                    ' is left empty.
                    ClsVal_Textb_MaintenanceInfo.Int_TextIndex = -1 ' チェックボックスの場合設定なし
                    ClsVal_Textb_MaintenanceInfo.Int_ItemIndex = ClsRef_CSI.Int_MIndex
                    ClsVal_Textb_MaintenanceInfo.Int_CtrlStyle = NSD_D_DDI_ITEM_CTRL_STYLE.Style_CheckBox
                    ClsVal_Textb_MaintenanceInfo.Cls_TextList = Nothing   'チェックボックスの場合、設定なし
                    'オブジェクトを持たせる
                    ClsRef_CSI.Cls_DKind.Cls_CheckBox(ClsRef_CSI.Int_CheckBoxIndex).SetObject = ClsVal_Textb_MaintenanceInfo
                    ClsRef_CSI.Cls_DKind.Cls_CtrlList.Add(ClsRef_CSI.Cls_DKind.Cls_CheckBox(ClsRef_CSI.Int_CheckBoxIndex))
                    'コントロール情報管理クラスを設定する
                    ClsVal_Textb_MaintenanceInfo.Cls_CtrlList = ClsRef_CSI.Cls_DKind.Cls_CtrlList
                    ' Only the check box index moves here; for example, items text, check, text
                    ' use text indices 0 and 1 and check index 0, while Int_MIndex goes 0, 1, 2.
                    ClsRef_CSI.Int_CheckBoxIndex += 1

                ' Other styles get a Nothing placeholder so Cls_CtrlList stays aligned with item
                ' indices; for items text, other, check the list holds the text box, Nothing, the
                ' check box.
                Case Else
                    '制御オブジェクトを持たせる
                    ClsRef_CSI.Cls_DKind.Cls_CtrlList.Add(Nothing)
            End Select
            ' Int_MIndex advances for every style, including the placeholder case; if an exception
            ' is thrown earlier, the catch skips this step.
            ClsRef_CSI.Int_MIndex += 1
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "ボタン初期設定処理"
    ''' <summary>
    ''' ボタン初期処理
    ''' </summary>
    ''' <param name="ClsRef_TextBox">ボタン情報</param>
    ''' <remarks></remarks>
    Private Sub InitControl_Button_SetStdInfo(ByRef ClsRef_TextBox As NSDTextBox)
        ' Only wrappers with a list button get these handlers; SetButton is assigned in
        ' Set_HelpList, so that must run first.
        Try
            With ClsRef_TextBox
                'リストボタンイベント情報
                If .SetButton Is Nothing = False Then
                    AddHandler .Event_ButtonGotFocus, AddressOf Button_GotFocus
                    AddHandler .Event_ButtonLostFocus, AddressOf Button_LostFocus
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "単体項目クラス「NSD_oneTableCtrlInfo」処理"
    ''' <summary>
    ''' 単体項目コントロールの初期設定
    ''' </summary>
    ''' <param name="ClsRef_CtrlInfo">単体項目情報</param>
    ''' <remarks></remarks>
    Private Sub InitControl_OneTextBox(ByRef ClsRef_CtrlInfo As NSD_OneTableCtrlInfo, _
                                       ByVal IntVal_SetIndex As Integer, ByVal IntVal_Index As Integer, _
                                       ByVal IntVal_TableNo As TableNo)
        ' Prepares the text box wrapper at IntVal_SetIndex with the status labels, input width,
        ' help key, IME kana file and a table info carrying the table number.
        Try
            With ClsRef_CtrlInfo.Cls_TextBox(IntVal_SetIndex)
                .GotFocusSelectedText = True
                .BackColorChange = True

                '背景色イベント制御
                .LabelColorChange = True

                .SetToolStripStatusLabel = ToolStripStatusLabel1
                .SetToolStripStatusLabel2 = ToolStripStatusLabel2
                .InputTextChangeWidth = True 'テキストボックス 文字長
                .InputTextSize = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_InputTextSize
                .IndexNo = IntVal_Index
                .HelpOnKey = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_HELPList
                .IME_KanaFilePath = StrCls_IME_KanaFilePath
                ' An existing table info is kept and only its table number is overwritten; a new
                ' one is created only when none is set.
                If .TableInfo Is Nothing Then
                    .TableInfo = New NSD_PG_TableInfo()
                End If
                With CType(.TableInfo, NSD_PG_TableInfo)
                    .TableNo = IntVal_TableNo
                End With
                ' ParentInfo links the wrapper back to the single-table info that owns it.
                .ParentInfo = ClsRef_CtrlInfo
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 単体項目コントロール「チェックボックス」の初期設定
    ''' </summary>
    ''' <param name="ClsRef_CtrlInfo">単体項目情報</param>
    ''' <param name="IntVal_SetIndex">コントロールインデックス</param>
    ''' <remarks></remarks>
    Private Sub InitControl_OneCheckBox(ByRef ClsRef_CtrlInfo As NSD_OneTableCtrlInfo, _
                                        ByVal IntVal_SetIndex As Integer, _
                                        ByVal IntVal_Index As Integer)
        ' Check boxes get arrow-key movement, colour change on focus and a painted border; unlike
        ' text boxes, no index or table info is set here.
        Try
            With ClsRef_CtrlInfo.Cls_CheckBox(IntVal_SetIndex)
                '矢印キーでの項目移動許可
                .GetCursorKeyEvents = True
                .BackColorChange = True
                .LabelColorChange = True
                .PaintBorder = True
                .SetToolStripStatusLabel = ToolStripStatusLabel1
                .SetToolStripStatusLabel2 = ToolStripStatusLabel2
            End With
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "データ書込関連処理"
    ''' <summary>
    ''' コントロール最大件数取得関数
    ''' </summary>
    ''' <param name="IntVal_TableNo"></param>
    ''' <param name="IntVal_DataStyle"></param>
    ''' <param name="IntRef_MaxIndex"></param>
    ''' <param name="IntRef_TextBoxMaxIndex"></param>
    ''' <param name="IntRef_CheckBoxMaxIndex"></param>
    ''' <remarks></remarks>
    Private Sub InitControl_GetMaxCount(ByVal IntVal_TableNo As Integer, _
                                   ByVal IntVal_DataStyle As Integer, _
                                   ByRef IntRef_MaxIndex As Integer, _
                                   ByRef IntRef_TextBoxMaxIndex As Integer, _
                                   ByRef IntRef_CheckBoxMaxIndex As Integer)
        ' If a query fails, the exception is dropped and the remaining ByRef outputs keep whatever
        ' values the caller passed in.
        Try
            ' The three queries differ only in the count style (all fields, text box fields, check
            ' box fields), and all use the normal header/footer style.
            IntRef_MaxIndex = ClsPub_SystemTableWrite.GetTableFieldMaxCount(IntVal_TableNo, IntVal_DataStyle, _
                                                                            NSD_MAX_INDEX_STYLE.Style_All, _
                                                                            NSD_HEADER_FOOTER_MAX_INDEX_STYLE.Style_Normal)
            'テキストサイズ取得
            IntRef_TextBoxMaxIndex = ClsPub_SystemTableWrite.GetTableFieldMaxCount(IntVal_TableNo, IntVal_DataStyle, _
                                                                                 NSD_MAX_INDEX_STYLE.Style_TextBoxCount, _
                                                                                 NSD_HEADER_FOOTER_MAX_INDEX_STYLE.Style_Normal)
            '最大チェックボックス個数取得
            IntRef_CheckBoxMaxIndex = ClsPub_SystemTableWrite.GetTableFieldMaxCount(IntVal_TableNo, IntVal_DataStyle, _
                                                                                  NSD_MAX_INDEX_STYLE.Style_CheckBoxCount, _
                                                                                   NSD_HEADER_FOOTER_MAX_INDEX_STYLE.Style_Normal)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' データ更新準備
    ''' </summary>
    ''' <param name="ClsRef_DataReadWriteInfo">データ設定済みの場合コントロールへ表示</param>
    ''' <remarks></remarks>
    Private Sub Init_DataReadWriteInfo(ByRef ClsRef_DataReadWriteInfo As NSD_PG_DataReadWriteInfo)
        ' The caller's object is replaced by a new one, so any earlier data held there is
        ' discarded before SetNewWriteDataInfo clears the write areas for the message table.
        Try
            Dim CtrlTableInfoList As NSD_PG_CtrlTableInfo = NSD_PG_CtrlTableInfo.Table_MessageInfo
            ClsRef_DataReadWriteInfo = New NSD_PG_DataReadWriteInfo() ' 初期化
            With ClsRef_DataReadWriteInfo
                CtrlTableInfoList = NSD_PG_CtrlTableInfo.Table_MessageInfo
                'データ書込必要テーブル領域をクリアする
                SetNewWriteDataInfo(.Obj_ClsData, .Int_TableFileNoList, CtrlTableInfoList, .Int_CtrlTableInfoList)
            End With
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "テーブル情報作成処理"

    ''' <summary>
    ''' ＣＭ情報の作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Set_AddChangeGetTextBox(ByRef ClsRef_CtrlInfo As NSD_OneTableCtrlInfo, _
                                        ByRef ClsRef_AddChangeGetTextBoxList() As ArrayList, _
                                        ByVal ClsVal_TableCtrlIndexInfo As NSDTableItemIndexInfo)
        ' Links text boxes to each other: list entry i belongs to the field at position i, and
        ' each number in it is a position whose text box is added to the text box of field i.
        Try
            Dim IntLoopCounter1 As Integer
            Dim IntLoopCounter2 As Integer
            Dim IntVal_Index As Integer
            'コントロール数は0以上の場合
            For IntLoopCounter1 = 0 To ClsRef_AddChangeGetTextBoxList.Length - 1
                If ClsRef_AddChangeGetTextBoxList(IntLoopCounter1) Is Nothing = False Then
                    'テキストボックス情報の追加
                    If ClsRef_AddChangeGetTextBoxList(IntLoopCounter1).Count <> 0 Then
                        ' Both the owner and each linked text box are found through
                        ' ClsVal_TableCtrlIndexInfo.Items; for example, with Items = {3, 5, 7} and
                        ' list(0) = {2}, text box 3 gets text box 7 added.
                        For IntLoopCounter2 = 0 To ClsRef_AddChangeGetTextBoxList(IntLoopCounter1).Count - 1
                            'コントロールインデックス
                            IntVal_Index = ClsVal_TableCtrlIndexInfo.Items(IntLoopCounter1)
                            'コントロールのイベント追加処理
                            With ClsRef_CtrlInfo.Cls_TextBox(IntVal_Index)
                                .AddChangeGetTextBox(ClsRef_CtrlInfo.Cls_TextBox(ClsVal_TableCtrlIndexInfo.Items( _
                                                    CInt(ClsRef_AddChangeGetTextBoxList(IntLoopCounter1)(IntLoopCounter2)))))
                            End With
                        Next
                    End If
                    ' Each processed list is emptied and its slot set to Nothing, so a second call
                    ' adds nothing again for that field.
                    ClsRef_AddChangeGetTextBoxList(IntLoopCounter1).Clear()
                    ClsRef_AddChangeGetTextBoxList(IntLoopCounter1) = Nothing
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Object設定処理"
    ''' <summary>
    ''' オブジェクト設定処理
    ''' </summary>
    ''' <param name="ObjRef_Object">設定するオブジェクート関数</param>
    ''' <param name="ObjRef_Ctrl">設定されるオブジェクート関数</param>
    ''' <remarks></remarks>
    Private Sub SetObjCtrl(ByRef ObjRef_Object As Object, ByRef ObjRef_Ctrl As Object)
        ' Because ObjRef_Object is ByRef, the caller's variable ends up referring to the same
        ' object as ObjRef_Ctrl; the Nothing assignment is overwritten at once.
        Try
            ObjRef_Object = Nothing
            ObjRef_Object = ObjRef_Ctrl
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "選択リスト関連処理"
    ''' <summary>
    ''' パラメーター設定処理
    ''' </summary>
    ''' <param name="ClsRef_CtrlInfo"></param>
    ''' <param name="IntVal_SetIndex"></param>
    ''' <param name="IntVal_TableNo"></param>
    ''' <remarks></remarks>
    Private Sub Set_HelpList(ByRef ClsRef_CtrlInfo As NSD_OneTableCtrlInfo, _
                             ByVal IntVal_SetIndex As Integer, _
                             ByVal IntVal_TableNo As NSDSystemTable.TableNo, _
                             ByVal ClsVal_ListButton As Button, _
                             ByVal ClsVal_WritePgButton As Button, _
                             ByVal BlnVal_LostFocusDataChange As Boolean, _
                             ByVal BlnVal_AutoSearch As Boolean, _
                             Optional ByVal IntVal_LinkSourceTableNo As NSDSystemTable.TableNo = TableNo.Tbl_Unknown)
        ' Sets up the text box at IntVal_SetIndex as a help-list field: the dialog comes from
        ' Cls_HelpList for the table, and the help button, write button and link info are stored
        ' on the wrapper for later setup steps.
        Try
            Dim IntVal_FieldIndex As Integer
            With ClsRef_CtrlInfo.Cls_TextBox(IntVal_SetIndex)
                'ロストフォーカス時、データチェンジを行うの設定を行う
                .LostFocusDataChange = BlnVal_LostFocusDataChange
                'ダイアログ画面情報の設定
                .SetDialogForm = Cls_HelpList(IntVal_TableNo)
                ' Tbl_Unknown is the default, so the dialog's link source table is set only when
                ' the caller supplies one.
                If IntVal_LinkSourceTableNo <> TableNo.Tbl_Unknown Then
                    CType(.SetDialogForm, SFrm_HelpList).LinkSourceTableNo = IntVal_LinkSourceTableNo
                End If
                'ヘルプボタンの設定
                .SetButton = ClsVal_ListButton
                ' The field index is looked up with -1 as the second argument and is stored in the
                ' link info below.
                IntVal_FieldIndex = ClsPub_SystemTableWrite.GetTableNoIndex(IntVal_TableNo, -1)
                'ヘルプボタンのイメージ設定
                If ClsVal_WritePgButton Is Nothing = False _
                    AndAlso ClsVal_WritePgButton.Image Is Nothing = True Then
                    ' The write button gets the first image of the shared image list only if it
                    ' has no image yet and the list holds at least one image; otherwise it is left
                    ' alone.
                    If ClsPub_PgImage Is Nothing = False _
                        AndAlso ClsPub_PgImage.IMGList Is Nothing = False _
                        AndAlso ClsPub_PgImage.IMGList.Images.Count > 0 Then
                        ClsVal_WritePgButton.ImageList = ClsPub_PgImage.IMGList
                        ClsVal_WritePgButton.ImageIndex = 0
                    End If
                End If
                'テキストボックスの連結情報を設定する（クリック時、コントロールで設定されるデータを取得する）
                .SetLinkInfoObject = New NSD_PG_Text_LinkInfo(IntVal_TableNo, IntVal_FieldIndex)
                CType(.SetLinkInfoObject, NSD_PG_Text_LinkInfo).BlnCls_AutoSearch = BlnVal_AutoSearch
                '他画面遷移の設定を行う
                .HelpStyle = NSDTextBox.NSD_TEXT_HELP_STYLE.Style_HelpList
                ' InitControl_TextBox_SetStdInfo reads this object to wire the write button's
                ' click, so this method must run before that one for the same text box.
                .SetOtherFormObject = New NSD_PG_OtherFormRunInfo(IntVal_TableNo, ClsVal_WritePgButton)
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' リンク先ラベル情報の追加処理
    ''' </summary>
    ''' <param name="ClsRef_LinkInfo"></param>
    ''' <param name="IntVal_LinkTableNo"></param>
    ''' <param name="StrVal_LinkFieldName"></param>
    ''' <param name="ClsVal_Label"></param>
    ''' <remarks></remarks>
    Private Sub Add_HelpList_LinkLabelInfo(ByRef ClsRef_LinkInfo As NSD_PG_Text_LinkInfo, _
                                           ByVal IntVal_LinkTableNo As TableNo, _
                                           ByVal StrVal_LinkFieldName As String, _
                                           ByVal ClsVal_Label As Label)
        ' The link label list is created on first use; each call appends one entry holding the
        ' linked table, field name and label, with no check for duplicates.
        Try
            With ClsRef_LinkInfo
                If .Cls_LinkLabelList Is Nothing = True Then
                    .Cls_LinkLabelList = New ArrayList()
                End If
                Dim InfVal_LinkLabelInfo As New NSD_PG_LINK_LABEL_INFO()
                With InfVal_LinkLabelInfo
                    .LinkTableNo = IntVal_LinkTableNo
                    .LinkFieldName = StrVal_LinkFieldName
                    .Label = ClsVal_Label
                End With
                .Cls_LinkLabelList.Add(InfVal_LinkLabelInfo)
            End With
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "フォームコントロール情報→データバッファー処理"

    ''' <summary>
    ''' Copies values between the controls of one table and its record buffer; IntVal_Style picks
    ''' the direction and the bookkeeping that follows, and ClsRef_TableInfo is passed through to
    ''' the copy.
    ''' </summary>
    Private Sub SetAnyCtrlToDataBuffer(ByVal IntVal_Style As NSD_PG_SetCtrlBuffStyle, _
                                       ByVal IntVal_TableInfo As NSD_PG_CtrlTableInfo, _
                                       ByVal Int64Val_DataRecodeNo As Long, _
                                       ByRef ClsRef_TableInfo As Object, _
                                       Optional ByVal BlnVal_SetBeforeValue As Boolean = True)

        Try
            If (Cls_MainCtrlInfo Is Nothing = True) Then Exit Sub ' データバッファー未設定の場合抜ける
            ' The helper is disposed at the end of the Using block, including when the copy
            ' throws.
            Using ClsLoc_CtrlToBuffer As New NSD_ControlToBuffer_Info()
                With ClsLoc_CtrlToBuffer
                    ' The table number and control info are both taken from Cls_MainCtrlInfo for
                    ' the same slot, so they refer to the table chosen by IntVal_TableInfo.
                    .SetTableNo = Cls_MainCtrlInfo.Int_TableNo(IntVal_TableInfo)
                    .DataStyleNo = IntCls_DataStyleNo
                    .CtrlInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(IntVal_TableInfo)
                    .SystemTableWrite = ClsPub_SystemTableWrite
                    .DataFile = ClsPub_DataFile
                    Select Case IntVal_Style
                        Case NSD_PG_SetCtrlBuffStyle.BufferToCtrl
                            .SetCtrlToDataBuffer(IntVal_Style, ClsRef_TableInfo, Int64Val_DataRecodeNo)
                            ' When loading with BlnVal_SetBeforeValue set, the loaded values are
                            ' recorded as the before-change values and the record number is saved
                            ' for the table; with False, neither is updated.
                            If BlnVal_SetBeforeValue = True Then
                                'データ設定変更前の設定
                                SetTextBoxChangeBeforeValue()
                                Cls_MainCtrlInfo.Int64_DataRecodeNo(IntVal_TableInfo) = Int64Val_DataRecodeNo
                            End If
                            ' Refresh redraws the form so newly loaded values show at once.
                            Me.Refresh()
                        Case NSD_PG_SetCtrlBuffStyle.CtrlToBuffer
                            ' Writing controls to the buffer leaves the stored record numbers
                            ' unchanged.
                            .SetCtrlToDataBuffer(IntVal_Style, ClsRef_TableInfo, Int64Val_DataRecodeNo)
                        Case Else
                            .SetCtrlToDataBuffer(IntVal_Style, ClsRef_TableInfo, Int64Val_DataRecodeNo) 'コントロール情報→バッファーへ設定
                            ' Any other style resets the record number of every table to 0 after
                            ' the copy, not only the table passed in.
                            With Cls_MainCtrlInfo
                                Dim IntLoopCounter As Integer
                                For IntLoopCounter = 0 To .Int64_DataRecodeNo.Length - 1
                                    .Int64_DataRecodeNo(IntLoopCounter) = 0L
                                Next
                            End With
                    End Select
                End With
            End Using
        Catch ex As Exception
            ' 呼出し元に伝え、読込み・書込みを続けさせない
            Throw
        End Try
    End Sub

#End Region

End Class
