' Saves the message form's input to the data file, then puts the form back into new-entry state.
' WriteData first copies the first table's code value into the other used tables. It then decides
' whether anything changed by comparing each text box, numeric box and check box with its
' SetInputCheckObject baseline, and checks required fields, the sender address and the due-day
' boxes. Only then does it fill an NSD_PG_DataReadWriteInfo buffer from the controls and call
' Write_DataFile. ClearReadID reallocates the zero-filled ID and change-count arrays that the
' write receives, and ClearData resets the controls, the line colour baseline and the change
' baselines. The remaining handlers close the form and recolour the search group box as its
' buttons gain or lose focus.
Imports NSDDataFile
Imports NSDClass
Imports AldaVel.NSDSystemTable

#Region " データクラス "

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form


#Region "データ書込み"

    ''' <summary>
    ''' データ書込みを行う
    ''' </summary>
    Private Sub WriteData()

        ' Any exception below, including one raised by a missing control, lands in the Catch,
        ' which shows the failure message with the exception text. Exit Try and Exit Sub both
        ' simply end the call, since nothing follows the Try block.
        Try
            ' データがない場合の処理
            If Cls_MainCtrlInfo Is Nothing Then
                ' Without control info there is nothing to compare or write, so the call ends
                ' silently with no message.
                Exit Try
            End If

            ' 区分のデータを退避します
            Dim StrTempCodeValue As String = Nothing
            Dim IntCount As Integer
            ' First pass: the code-number field is made the same in every used table. Table 0
            ' supplies the value and each later used table receives it, so this relies on index 0
            ' being visited first. If table 0 is not in use, StrTempCodeValue stays Nothing and
            ' that is what later tables receive.
            For IntCount = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length() - 1
                If Cls_MainCtrlInfo.Bln_Used(IntCount) Then
                    Dim Cls_OneTableInfo As NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount)
                    Dim IntTableNo As NSDSystemTable.TableNo = Cls_MainCtrlInfo.Int_TableNo(IntCount)

                    Dim Int_TableMaxCount As Integer
                    ' The row loop below runs from 0 up to this value inclusive, so it acts as the
                    ' highest row index rather than a count.
                    Int_TableMaxCount = Cls_SystemTableWrite.GetTableFieldMaxCount( _
                                                            IntTableNo, IntCls_DataStyleNo, NSDSystemTableWrite.NSD_MAX_INDEX_STYLE.Style_All, _
                                                            NSDSystemTableWrite.NSD_HEADER_FOOTER_MAX_INDEX_STYLE.Style_Normal)

                    ' テーブルの初期設定
                    Dim Cls_IndexInfo As NSDSystemTableWrite.NSDTableItemIndexInfo
                    ' Maps each definition row to the index of its control in Cls_TextBox, because
                    ' definition rows and control slots need not share numbering.
                    Cls_IndexInfo = ClsPub_SystemTableWrite.TableCtrlIndex(IntTableNo, IntCls_DataStyleNo)

                    Dim Cls_InputInfo As NSDSystemTableWrite.NSDTableItemInputInfo_Entry
                    For IntRow As Integer = 0 To Int_TableMaxCount
                        ' 初期設定の確認
                        Cls_InputInfo = Cls_SystemTableWrite(IntTableNo, IntCls_DataStyleNo).Items(IntRow)

                        ' Only text-box rows can carry the code-number style; rows of other
                        ' control kinds are passed over.
                        If Cls_InputInfo.Int_ControlKind = NSDSystemTableWrite.NSD_INPUT_CONTROL_KIND.Kind_TextBox Then
                            Dim IntIndexNo As Integer
                            ' コントロールのインデックスを取得
                            IntIndexNo = Cls_IndexInfo.Items(IntRow)

                            Select Case Cls_InputInfo.Int_Specially_InputStyle
                                Case NSDSystemTableWrite.NSD_INPUT_SPECIALLY_STYLE.Style_CodeNo
                                    If IntCount = 0 Then
                                        StrTempCodeValue = Cls_OneTableInfo.Cls_TextBox(IntIndexNo).SetTextBox.Text
                                    Else
                                        Cls_OneTableInfo.Cls_TextBox(IntIndexNo).SetTextBox.Text = StrTempCodeValue
                                    End If
                                    ' Only the first code-number row of each table is handled;
                                    ' leaving here ends the row scan for this table.
                                    Exit For
                            End Select
                        End If
                    Next IntRow
                End If
            Next

            ' 書込みデータがあるかチェック
            Dim IntCountT, IntCountR, IntCountC As Integer
            Dim BlnWrite As Boolean = False, BlnWriteTable As Boolean
            ' Second pass: decides whether there is anything to save. BlnWrite ends True on the
            ' first table with an edited control, and BlnWriteTable tells whether the table that
            ' ended the loop was edited or already has a stored record number. Unlike the first
            ' pass, tables are visited whether or not Bln_Used marks them.
            For IntCountT = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length() - 1
                Dim BlnTableChanged As Boolean = False
                ' 変更されていたら書き込み判定設定(入力データなしはデータ削除とみなし変更している)
                BlnWriteTable = False
                Dim Cls_OneTableInfo As NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(IntCountT)
                With Cls_OneTableInfo
                    For IntCountC = 0 To .Cls_TextBox.Length() - 1
                        Dim BlnCountCChanged As Boolean = True
                        ' Text boxes whose indexes are in this table's link-item list are left out
                        ' of change detection, so editing only a linked item never counts as a
                        ' change by itself.
                        If Cls_MainCtrlInfo.Cls_LinkItemTextIndexNo(IntCountT) IsNot Nothing Then
                            For IntCountR = 0 To Cls_MainCtrlInfo.Cls_LinkItemTextIndexNo(IntCountT).Count() - 1
                                If Cls_MainCtrlInfo.Cls_LinkItemTextIndexNo(IntCountT).Item(IntCountR) = IntCountC Then
                                    BlnCountCChanged = False
                                End If
                            Next
                        End If

                        If BlnCountCChanged Then
                            Dim Cls_AllTextBox As NSDTextBox
                            Cls_AllTextBox = .Cls_TextBox(IntCountC)
                            ' A text box with no baseline counts as changed as soon as it holds
                            ' any text; a missing box, Nothing or an empty string is not a change.
                            If Cls_AllTextBox.SetInputCheckObject Is Nothing Then
                                ' 判定データがないときは、入力チェック用データがあるかだけで判定
                                If Cls_OneTableInfo.Cls_TextBox(IntCountC).SetTextBox Is Nothing OrElse _
                                        Cls_OneTableInfo.Cls_TextBox(IntCountC).SetTextBox.Text Is Nothing OrElse _
                                        String.IsNullOrEmpty(Cls_OneTableInfo.Cls_TextBox(IntCountC).SetTextBox.Text) _
                                        Then

                                Else
                                    BlnWrite = True
                                    BlnTableChanged = True
                                    ' Leaves only the text box loop; the table loop stops at the
                                    ' BlnTableChanged test below.
                                    Exit For
                                End If
                            Else
                                ' 入力チェック用と変更があれば対象とする
                                If Cls_OneTableInfo.Cls_TextBox(IntCountC).SetTextBox IsNot Nothing Then
                                    ' With a baseline, the box counts as changed when its text
                                    ' differs from the baseline's string form. For example, a
                                    ' baseline of 5 against the text "5" is unchanged, but against
                                    ' "05" it is changed.
                                    If Cls_AllTextBox.SetInputCheckObject.ToString = Cls_OneTableInfo.Cls_TextBox(IntCountC).SetTextBox.Text Then
                                    Else
                                        BlnWrite = True
                                        BlnTableChanged = True
                                        Exit For
                                    End If
                                ElseIf Cls_OneTableInfo.Cls_TextBox(IntCountC).SetNumericUpDown IsNot Nothing Then
                                    ' A slot without a text box is compared by its NumericUpDown
                                    ' value against the baseline; a slot with neither control
                                    ' never counts as a change.
                                    If Cls_AllTextBox.SetInputCheckObject <> Cls_OneTableInfo.Cls_TextBox(IntCountC).SetNumericUpDown.Value Then
                                        BlnWrite = True
                                        BlnTableChanged = True
                                        Exit For
                                    End If
                                End If
                            End If
                            Cls_AllTextBox = Nothing
                        End If
                    Next

                    ' 入力データがなければチェックボックスを判定する
                    If Not BlnWrite Then
                        ' Check boxes are compared only while no text change has been found. A
                        ' check box whose Checked state differs from its baseline marks the table
                        ' as changed. Empty slots, and slots without a control, are skipped.
                        For IntCountC = 0 To .Cls_CheckBox.Length() - 1
                            If .Cls_CheckBox(IntCountC) Is Nothing Then Continue For

                            Dim Cls_AllCheckBox As NSDCheckBox
                            Cls_AllCheckBox = .Cls_CheckBox(IntCountC)

                            If Cls_AllCheckBox.SetCheckBox Is Nothing Then Continue For

                            If Cls_AllCheckBox.SetInputCheckObject <> Cls_AllCheckBox.SetCheckBox.Checked Then
                                BlnWrite = True
                                BlnTableChanged = True
                                Exit For
                            End If
                            Cls_AllCheckBox = Nothing
                        Next
                    End If
                End With

                ' The loop leaves at the first edited table, with BlnWriteTable True; if the loop
                ' runs to the end it holds the last table's value. A stored record number other
                ' than 0 sets it even when nothing was edited, but it never sets BlnWrite, and
                ' the later tables are still checked for edits.
                If BlnTableChanged OrElse Cls_MainCtrlInfo.Int64_DataRecodeNo(IntCountT) <> 0 Then
                    BlnWriteTable = True
                    If BlnTableChanged Then Exit For
                End If
            Next

            ' 必須項目の入力があるかチェックを行う
            If BlnWrite Then
                ' Third pass, run only after a control edit was found: every row marked required
                ' (ON or FixON) must have input. The first missing value shows a message naming
                ' the field, focuses its control and ends the call without writing. BlnWrite being
                ' True means the second pass left with BlnWriteTable True, so every table is
                ' checked here.
                For IntCountT = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length() - 1
                    If BlnWriteTable Then
                        Dim Cls_OneTableInfo As NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(IntCountT)
                        Dim IntTableNo As NSDSystemTable.TableNo = Cls_MainCtrlInfo.Int_TableNo(IntCountT)

                        Dim Int_TableMaxCount As Integer
                        Int_TableMaxCount = Cls_SystemTableWrite.GetTableFieldMaxCount( _
                                                                IntTableNo, IntCls_DataStyleNo, NSDSystemTableWrite.NSD_MAX_INDEX_STYLE.Style_All, _
                                                                NSDSystemTableWrite.NSD_HEADER_FOOTER_MAX_INDEX_STYLE.Style_Normal)

                        ' テーブルの初期設定
                        Dim Cls_IndexInfo As NSDSystemTableWrite.NSDTableItemIndexInfo
                        Cls_IndexInfo = ClsPub_SystemTableWrite.TableCtrlIndex(IntTableNo, IntCls_DataStyleNo)

                        Dim Cls_InputInfo As NSDSystemTableWrite.NSDTableItemInputInfo_Entry
                        For IntRow As Integer = 0 To Int_TableMaxCount
                            ' 初期設定の確認
                            Cls_InputInfo = Cls_SystemTableWrite(IntTableNo, IntCls_DataStyleNo).Items(IntRow)
                            Dim IntIndexNo As Integer
                            ' コントロールのインデックスを取得
                            IntIndexNo = Cls_IndexInfo.Items(IntRow)

                            Select Case Cls_InputInfo.Int_NecessaryInput
                                Case NSDSystemTableWrite.NSD_NecessaryInput_Style.Style_ON, _
                                        NSDSystemTableWrite.NSD_NecessaryInput_Style.Style_FixON
                                    ' Rows whose special style has the combo-box bit are checked
                                    ' by selection. A selected index other than -1 passes, and a
                                    ' row with no combo-box control is skipped rather than
                                    ' reported.
                                    If (Cls_InputInfo.Int_Specially_InputStyle And NSDSystemTableWrite.NSD_INPUT_SPECIALLY_STYLE.Style_SetComboBoxValue) <> 0 Then
                                        ' コンボボックスコントロールの設定
                                        If Cls_OneTableInfo.Cls_TextBox(IntIndexNo).SetComboBox Is Nothing OrElse _
                                                Cls_OneTableInfo.Cls_TextBox(IntIndexNo).SetComboBox.SelectedIndex <> -1 Then
                                            Continue For
                                        Else
                                            Mdl_Msg.NSDMsgBox("「" & Cls_InputInfo.Str_Name & "」を選択してください。", _
                                                              System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                                              System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                                            ' Refresh repaints the form once the modal message box
                                            ' has closed, before focus moves to the combo box that
                                            ' needs a choice.
                                            Me.Refresh()
                                            Cls_OneTableInfo.Cls_TextBox(IntIndexNo).SetComboBox.Focus()
                                            Exit Sub
                                        End If
                                    Else
                                        ' テキストボックスコントロールの設定
                                        If String.IsNullOrEmpty(Cls_OneTableInfo.Cls_TextBox(IntIndexNo).SetTextBox.Text) Then
                                            ' String.IsNullOrEmpty treats Nothing and "" alike, so
                                            ' a cleared required box fails here just as a
                                            ' never-filled one does.
                                            Mdl_Msg.NSDMsgBox("「" & Cls_InputInfo.Str_Name & "」を入力してください。", _
                                                              System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                                              System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                                            Me.Refresh()
                                            Cls_OneTableInfo.Cls_TextBox(IntIndexNo).SetTextBox.Focus()
                                            Exit Sub
                                        End If
                                    End If

                                Case Else
                            End Select
                        Next IntRow
                    End If
                Next IntCountT
            End If

            '■行色の判定
            If Cls_LineColorInfo.NowColor <> Cls_LineColorInfo.StartColor Then
                ' A line colour that differs from the one set at the last load or clear counts as
                ' a change by itself. Because this test comes after the required-field pass, a
                ' colour-only change is saved without that pass.
                BlnWrite = True
            End If

            '■書込みするデータがあるか判定
            If BlnWrite Then
                ' Any save needs a sender address and at least one of the three due-day check
                ' boxes. If either is missing, the call ends with a message, focus moves where
                ' possible, and nothing is written.
                If String.IsNullOrEmpty(Txt_SenderAddress.Text) Then
                    Mdl_Msg.NSDMsgBox("「送信先」を入力してください。", _
                                      System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                      System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                    Me.Refresh()
                    Txt_SenderAddress.Focus()
                    Exit Try '処理を抜ける
                Else
                    Dim bln_SenderDayChecked As Boolean = False
                    If Me.Chk_SenderDay01.Checked = True Then
                        bln_SenderDayChecked = True
                    End If
                    If Me.Chk_SenderDay02.Checked = True Then
                        bln_SenderDayChecked = True
                    End If
                    If Me.Chk_SenderDay03.Checked = True Then
                        bln_SenderDayChecked = True
                    End If
                    ' The three day boxes are combined as a plain OR, so any one of them being
                    ' checked is enough and their order does not matter.
                    If bln_SenderDayChecked = False Then
                        Mdl_Msg.NSDMsgBox("期日が指定されていません。", _
                                      System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                      System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                        Me.Refresh()
                        Exit Try
                    End If


                End If
            End If

            ' BlnWrite is still False only when no control and no colour changed. The user is told
            ' so, and the write button is disabled.
            If Not BlnWrite Then
                ' 書込みするデータはない
                Mdl_Msg.NSDMsgBox("入力データが無いか、データの変更が行われていません。", _
                                  System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                  System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                Me.Refresh()
                SetEnabled_WriteButton(False)
                Exit Try
            End If

            ' The confirmation prompt appears only when the system setting asks for it. Answering
            ' No ends the call and leaves every input and baseline as it was.
            If ClsPub_PgInfo.Cls_SystemInfo.Bln_BeforeWriteMsg = True Then
                If Mdl_Msg.NSDMsgBox("登録します。" & ControlChars.NewLine & _
                                  "よろしいですか？", _
                                      System.Windows.Forms.MessageBoxButtons.YesNo, Nothing, _
                                      System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing) = Windows.Forms.DialogResult.No Then
                    Me.Refresh()
                    Exit Sub
                End If
            End If


            ' 書込みバッファ領域宣言
            Dim Cls_DataReadWrite As NSD_PG_DataReadWriteInfo
            ' The buffer is built only after every check has passed. Init_DataReadWriteInfo
            ' prepares Obj_ClsData and the parallel Int_CtrlTableInfoList that the loop below
            ' reads by the same index, and each slot is then filled from the controls.
            Cls_DataReadWrite = New NSD_PG_DataReadWriteInfo()

            ' 書込み情報の初期化
            Init_DataReadWriteInfo(Cls_DataReadWrite)

            Dim IntCount1 As Integer
            With Cls_DataReadWrite
                ' コントロールより書込みデータ取得
                For IntCount1 = 0 To .Obj_ClsData.Length() - 1
                    ' データ設定
                    Call SetAnyCtrlToDataBuffer _
                            (NSD_PG_SetCtrlBuffStyle.CtrlToBuffer, .Int_CtrlTableInfoList(IntCount1), 0, .Obj_ClsData(IntCount1), True)
                Next IntCount1
            End With

            ' 書込みバッファの設定
            With CType(Cls_DataReadWrite.Obj_ClsData(0), NSDTbl_MessageInfo)
                ' Slot 0 is cast to NSDTbl_MessageInfo, so the first buffer entry must be a
                ' message record. The line colour is taken from Cls_LineColorInfo rather than from
                ' the control loop above.
                .Str_ListColor = Cls_LineColorInfo.NowColor
                .Color_ListColor = Cls_LineColorInfo.Cls_NowColor
            End With

            '■試用状態下でのデータの登録内容を制限する
            Dim bool_OKFlg As Boolean = True
            ' The three-record limit applies only when BlnPub_SampleProgram is False and the
            ' record is new (first read ID 0). For example, with 3 records already counted, a new
            ' record is refused. Updating an already stored record is never limited here.
            If BlnPub_SampleProgram = False Then
                If Int64Cls_ReadDataID(0) = 0 _
                    AndAlso ClsPub_DataFile.GetDataCount(Cls_FileInfo, NSD_DATA_USE_KIND.USE_UNKNOWN) >= 3 Then

                    Dim str_Info As String = "試用状態ではスケジュールは3件までしか登録できません。"
                    str_Info = str_Info & ControlChars.NewLine
                    str_Info = str_Info & ControlChars.NewLine
                    str_Info = str_Info & "3件を超えるスケジュールを登録するときは、商品をご購入ください。"
                    Mdl_Msg.NSDMsgBox(str_Info, _
                                      System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                      System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                    ' A refused record skips the write and also the count label update below, and
                    ' the input stays on the form.
                    bool_OKFlg = False
                    Me.Refresh()
                End If
            End If

            If bool_OKFlg = True Then
                ' 排他書込みID
                ClsPub_DataFile.NOTSET_ERR_SUCCESS = True
                ClsPub_DataFile.ErrNo = NSD_DATAFILE_ERROR_NO.ERR_SUCCESS

                ' データファイル書込み
                If ClsPub_DataFile.Write_DataFile _
                    (Cls_DataReadWrite.Obj_ClsData, Int32Cls_ChangeCount, Cls_DataReadWrite.Int_TableFileNoList, _
                            Int64Cls_ReadDataID, Nothing) Then
                    ' 書込み成功

                    ' 読込IDの格納判定
                    If BlnCls_SetInitData Then
                        ' Runs only when BlnCls_SetInitData is set: the read ID is added to
                        ' Cls_WriteIDList only if IndexOf does not find it, and the list is
                        ' re-sorted after each addition.
                        If Cls_WriteIDList.IndexOf(Int64Cls_ReadDataID) = -1 Then
                            Cls_WriteIDList.Add(Int64Cls_ReadDataID)
                            Cls_WriteIDList.Sort()
                        End If
                    End If

                    Mdl_Msg.NSDMsgBox("登録しました。", _
                          System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                          System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                    Me.Refresh()
                    ' With the write-after-new setting on, the form returns to new-entry mode only
                    ' when the search key list is Nothing or has at most one entry; otherwise the
                    ' form is left as it is. With the setting off, the record is read back and
                    ' shown again by its first ID.
                    If Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Bln_WriteAfterNewData Then
                        ' 新規書込み後に新規モードへ変更する判定

                        Dim Bln_PreviewAllKeyListInfo As Boolean = False
                        If Cls_SearchKeyList Is Nothing OrElse Cls_SearchKeyList.Length <= 1 Then
                            Bln_PreviewAllKeyListInfo = True
                        End If

                        If Bln_PreviewAllKeyListInfo Then
                            ' コントロールをクリアし、初期値を設定
                            ClearReadID()
                            ' ClearData(True) resets the controls, the colour and the change
                            ' baselines, and calls ClearReadID again itself, so the IDs end up
                            ' zeroed either way.
                            ClearData(True)

                            For IntCount1 = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox.Length() - 1
                            Next

                            ' 初期操作ボタンの設定
                            MoveFirstCtrl()
                        End If
                    Else
                        ' データの再表示
                        DataReadAndDisp(Int64Cls_ReadDataID(0))
                    End If

                    ' The write button is disabled after every successful save, whichever display
                    ' path was taken above.
                    SetEnabled_WriteButton(False)
                Else
                    ' 書込み失敗
                    Select Case ClsPub_DataFile.ErrNo
                        ' ERR_CHANGE_DATA means the stored record changed after it was read here,
                        ' so the user is told to read it again before editing.
                        Case NSD_DATAFILE_ERROR_NO.ERR_CHANGE_DATA
                            ' データの変更で書込み失敗
                            Mdl_Msg.NSDMsgBox("既に他のクライアントでデータが変更されています。" & ControlChars.NewLine & _
                                              "データの変更を行う前に、再度データを呼び出してください。", _
                                              System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                              System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)

                        ' When ErrItemInfo names the clashing item, the message includes it;
                        ' otherwise a generic duplicate message is shown.
                        Case NSD_DATAFILE_ERROR_NO.ERR_DUPLICATION_DATA
                            ' 重複したデータが存在した
                            If String.IsNullOrEmpty(ClsPub_DataFile.ErrItemInfo) Then
                                Mdl_Msg.NSDMsgBox("同一データが存在します。", _
                                                  System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                                  System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                            Else
                                Mdl_Msg.NSDMsgBox("同一の" & ClsPub_DataFile.ErrItemInfo & "が存在します。", _
                                                  System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                                  System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                            End If

                        Case Else
                            ' その他で書込み失敗
                            Mdl_Msg.NSDMsgBox("登録に失敗しました。", _
                                              System.Windows.Forms.MessageBoxButtons.OK, Nothing, _
                                              System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing)
                    End Select

                    Me.Refresh()
                End If
                ' This reset and the count label refresh run after both success and failure of the
                ' write, but not when the three-record limit refused the save.
                ClsPub_DataFile.NOTSET_ERR_SUCCESS = False

                'データ件数の表示
                SetLbl_WriteMaxDataCount()

            End If
        Catch ex As Exception
            ' 例外エラー処理
            Call NSDMsgBox("登録に失敗しました。" & vbCrLf & ex.Message, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        Finally
            ' 何もしない
        End Try
    End Sub

    ''' <summary>
    ''' 書込み情報を設定
    ''' </summary>
    ''' <param name="ClsRef_DataWrite">書込みデータ格納用</param>
    ''' <param name="IntRef_TableFileNoList">書込みデータファイルNO格納用</param>
    ''' <param name="IntVal_TableInfoNo">対象のテーブル内部コード</param>
    ''' <param name="IntRef_TableInfoList">対象のテーブル内部コード格納用</param>
    ''' <returns>書込みデータNO(-1の場合設定失敗)</returns>
    ''' <remarks></remarks>
    Private Function SetNewWriteDataInfo _
            (ByRef ClsRef_DataWrite() As Object, ByRef IntRef_TableFileNoList() As NSD_FILE_NO, _
             ByVal IntVal_TableInfoNo As NSD_PG_CtrlTableInfo, ByRef IntRef_TableInfoList() As NSD_PG_CtrlTableInfo) As Integer

        ' Preset to -1 so that an early exit, or any exception, returns -1. The real index is
        ' assigned only as the last step.
        SetNewWriteDataInfo = -1
        Try

            If Cls_MainCtrlInfo Is Nothing Then
                Exit Try
            End If

            Dim IntCountMax As Integer
            IntCountMax = 0
            ' A Nothing array counts as empty, so the first call creates one-element arrays and
            ' returns 0.
            If ClsRef_DataWrite IsNot Nothing Then
                IntCountMax = ClsRef_DataWrite.Length()
            End If

            ' 配列の拡張
            ReDim Preserve ClsRef_DataWrite(IntCountMax)
            ' All three arrays are resized to the upper bound taken from ClsRef_DataWrite, which
            ' keeps them parallel. For example, with two entries already, each becomes three long
            ' and the new slot is index 2. An exception after this point still leaves the arrays
            ' grown while -1 is returned.
            ReDim Preserve IntRef_TableFileNoList(IntCountMax)
            ReDim Preserve IntRef_TableInfoList(IntCountMax)

            ' ファイルNOを格納
            Select Case IntVal_TableInfoNo
                ' Only Table_MessageInfo gets a record object. Any other table kind leaves the new
                ' slot Nothing while its file number and table code are still stored.
                Case NSD_PG_CtrlTableInfo.Table_MessageInfo
                    ClsRef_DataWrite(IntCountMax) = New NSDSystemTable.NSDTbl_MessageInfo()
            End Select

            ' IntVal_TableInfoNo indexes Int_TableNo directly, and the table number this yields
            ' then indexes the file-number table.
            IntRef_TableFileNoList(IntCountMax) = ClsPub_Table.IntPub_TableFileNo(Cls_MainCtrlInfo.Int_TableNo(IntVal_TableInfoNo))

            ' テーブル内部コードを格納
            IntRef_TableInfoList(IntCountMax) = IntVal_TableInfoNo

            ' 追加要素数(IntCountMax)を戻り値として返す
            SetNewWriteDataInfo = IntCountMax

        Catch ex As Exception
            ' とりあえず何もしない
        Finally
            ' 何もしない
        End Try
    End Function

    ''' <summary>
    ''' 書込み可能なデータかを判定
    ''' </summary>
    ''' <returns>True=可, False=不可</returns>
    ''' <remarks></remarks>
    Private Function Is_WriteOkData() As Boolean

        ' False is the default result. It is also what comes back when an exception, for instance
        ' from missing control info, ends the scan.
        Is_WriteOkData = False
        Try

            ' Returns True for the first used table with a non-link text box that either holds
            ' text without a baseline or differs from its baseline string. Unlike the change pass
            ' in WriteData, only text boxes are read: numeric boxes, check boxes and the line
            ' colour are not compared.
            For IntCountT As Integer = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length() - 1
                If Cls_MainCtrlInfo.Bln_Used(IntCountT) Then
                    Dim Cls_OneTableInfo As NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(IntCountT)
                    With Cls_OneTableInfo
                        For IntCountC As Integer = 0 To .Cls_TextBox.Length() - 1
                            Dim BlnCountCChanged As Boolean = True
                            If Cls_MainCtrlInfo.Cls_LinkItemTextIndexNo(IntCountT) IsNot Nothing Then
                                For IntCountR As Integer = 0 To Cls_MainCtrlInfo.Cls_LinkItemTextIndexNo(IntCountT).Count() - 1
                                    If Cls_MainCtrlInfo.Cls_LinkItemTextIndexNo(IntCountT).Item(IntCountR) = IntCountC Then
                                        BlnCountCChanged = False
                                    End If
                                Next
                            End If

                            If BlnCountCChanged Then
                                Dim Cls_AllTextBox As NSDTextBox
                                Cls_AllTextBox = .Cls_TextBox(IntCountC)
                                If Cls_AllTextBox.SetInputCheckObject Is Nothing Then
                                    ' 判定データがないときは、入力チェック用データがあるかだけで判定
                                    If Cls_OneTableInfo.Cls_TextBox(IntCountC).SetTextBox.Text Is Nothing OrElse _
                                            String.IsNullOrEmpty(Cls_OneTableInfo.Cls_TextBox(IntCountC).SetTextBox.Text) _
                                            Then

                                    Else
                                        Is_WriteOkData = True
                                        ' Exit For leaves only the text box loop; the table loop
                                        ' ends at the result test below.
                                        Exit For
                                    End If
                                Else
                                    ' 入力チェック用と変更があれば対象とする
                                    If Cls_AllTextBox.SetInputCheckObject.ToString = Cls_OneTableInfo.Cls_TextBox(IntCountC).SetTextBox.Text Then
                                    Else
                                        Is_WriteOkData = True
                                        Exit For
                                    End If
                                End If
                                Cls_AllTextBox = Nothing
                            End If
                        Next
                    End With

                    If Is_WriteOkData Then
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception

        End Try
    End Function
#End Region

#Region "検索画面操作"

    ''' <summary>
    ''' 各コントロールのデータをクリアし、初期値を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearData( _
            Optional ByVal BlnVal_MoveCtrl As Boolean = True, _
            Optional ByVal BlnVal_Copy As Boolean = False)
        Try
            ' A call made while another clear is running returns at once. The guard is released in
            ' the inner Finally, so it is freed even if clearing throws.
            If BlnCls_CheckRun_ClearData Then
                ' 処理中なので実行できません
                Exit Try
            End If
            Try
                ' The guard and the two form flags stay True for the whole clear and are all reset
                ' together in the Finally below.
                BlnCls_CheckRun_ClearData = True
                Me.BlnCls_WriteEnabledBlock = True
                BlnCls_ClearOrReadData = True

                ' ワーク領域宣言
                Dim IntCount As Integer
                Dim BlnCountCtrlInit As Boolean = True

                ' 再表示時に同一IDで作成するときは「区分」もクリアしない
                If BlnVal_Copy AndAlso Int64Cls_ReadDataID(0) <> 0 Then
                    ' Copy mode applies only when a record is loaded (first ID not 0), and it must
                    ' be tested before ClearReadID below zeroes the IDs. In copy mode only each
                    ' table's NoInput text box and the two date boxes are emptied; the other
                    ' controls keep their values while the IDs become zero.
                    BlnCountCtrlInit = False
                    For IntCount = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length() - 1
                        ' Each level is tested for Nothing, so a table without controls, or
                        ' without that slot, is skipped.
                        If Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount) IsNot Nothing AndAlso _
                            Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount).Cls_TextBox IsNot Nothing AndAlso _
                            Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput) IsNot Nothing AndAlso _
                            Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).SetTextBox IsNot Nothing _
                            Then
                            Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).SetTextBox.Text = Nothing
                        End If
                    Next


                    If Cls_Before_SenderYMD_TextBox IsNot Nothing Then
                        Cls_Before_SenderYMD_TextBox.SetTextBox.Text() = Nothing
                    End If


                    If Cls_DataInputLastDay_TextBox IsNot Nothing Then
                        Cls_DataInputLastDay_TextBox.SetTextBox.Text() = Nothing
                    End If

                End If

                '   データNO領域を初期化します
                ClearReadID()

                ' メインコントロールをクリア
                If BlnCountCtrlInit Then
                    ' 書込みデータの領域を設定
                    Dim Cls_DataReadWrite As NSD_PG_DataReadWriteInfo
                    ' Full clear: a freshly initialised buffer is pushed into the controls in
                    ' ClearCtrl mode, so each control takes the value held by a new record.
                    Cls_DataReadWrite = New NSD_PG_DataReadWriteInfo()

                    ' 書込み情報の初期化
                    Init_DataReadWriteInfo(Cls_DataReadWrite)

                    With Cls_DataReadWrite
                        If .Obj_ClsData IsNot Nothing Then
                            For IntCounter As Integer = 0 To .Obj_ClsData.Length() - 1
                                SetAnyCtrlToDataBuffer(NSD_PG_SetCtrlBuffStyle.ClearCtrl, .Int_CtrlTableInfoList(IntCounter), 0, .Obj_ClsData(IntCounter), True)
                            Next

                            '■行色のクリア
                            Dim Cls_MessageInfo As NSDTbl_MessageInfo = CType(Cls_DataReadWrite.Obj_ClsData(0), NSDTbl_MessageInfo)
                            ' Now and start colour are both set from the same record value, so
                            ' WriteData sees no colour change until the user picks another colour.
                            ' The colour button is repainted to match.
                            Cls_LineColorInfo.NowColor() = Cls_MessageInfo.Str_ListColor
                            Cls_LineColorInfo.StartColor() = Cls_MessageInfo.Str_ListColor
                            Btn_LineColor.BackColor() = Cls_LineColorInfo.Cls_NowColor
                            Cls_MessageInfo = Nothing

                        End If
                    End With
                End If

                ' 検索キー情報クリア
                Cls_SearchKeyList = Nothing

                '■再表示ナンバーの初期化
                With NUD_DispData
                    ' The redisplay number goes back to 0 with every clear, in both full and copy
                    ' mode.
                    .Value = 0
                End With

                ' データ件数の表示
                SetLbl_MaxDataCount(ClsPub_DataFile.GetDataCount(Cls_FileInfo, NSD_DATA_USE_KIND.USE_OK))

                ' 書込み判定情報をクリア
                UsedChangeCtrl(False)

                ' 新規データの
                ' NOコントロールへの制御文字設定
                SetNewNoInputText()

                ' 入力モードの設定
                SetLbl_EditKind()

                '■先頭の入力項目にフォーカスを移動する
                If BlnVal_MoveCtrl AndAlso Cls_MainCtrlInfo IsNot Nothing Then
                    ' Focus goes to the first text box of the first table here, but the code-box
                    ' focus at the end runs later and takes over when that box exists.
                    If Cls_MainCtrlInfo.Cls_OneTableInfo(0) IsNot Nothing Then
                        If Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(0).SetTextBox IsNot Nothing Then
                            Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(0).SetTextBox.Focus()
                        End If
                    End If
                End If

                ' ▼変更メニューの利用制限
                TSMI_ChangeNo.Enabled = False

                SetTextBoxChangeBeforeValue()

                Enabled_CheckBoxRefresh(IntPrv_MainCtrlInfoNo)

                ' In copy mode, the first text box in each table that has a text value loses its
                ' baseline. WriteData's change pass then treats its non-empty text as new input,
                ' so the copied values can be saved, and the write button is enabled for the same
                ' reason. Because of the Exit For, only that one box per table is reset.
                If Not BlnCountCtrlInit Then
                    ' 入力チェック用データのクリア
                    If Cls_MainCtrlInfo IsNot Nothing Then
                        For IntCount = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length() - 1
                            If Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount) IsNot Nothing AndAlso _
                                Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount).Cls_TextBox IsNot Nothing Then
                                For IntCount1 As Integer = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount).Cls_TextBox.Length() - 1
                                    Dim Cls_WorkTextBox As NSDTextBox
                                    Cls_WorkTextBox = Cls_MainCtrlInfo.Cls_OneTableInfo(IntCount).Cls_TextBox(IntCount1)
                                    If Cls_WorkTextBox.SetTextBox IsNot Nothing AndAlso Cls_WorkTextBox.SetTextBox.Text IsNot Nothing Then
                                        Cls_WorkTextBox.SetInputCheckObject = Nothing
                                        Exit For
                                    End If
                                    Cls_WorkTextBox = Nothing
                                Next
                            End If
                        Next
                    End If

                    SetEnabled_WriteButton(True)
                End If

                ' 選択キーフォルダのクリア
                If Cls_KeyInfo IsNot Nothing Then
                    ' Clears the look-folder entry of the selected key flags; its index comes from
                    ' the system key settings.
                    Cls_KeyInfo(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_LookFolder) = False
                End If

                Me.Refresh()

                ' 区分にフォーカスを移動する
                If Cls_Code_TextBox IsNot Nothing Then
                    ' Runs after the Refresh, so when the code box exists it ends up with focus
                    ' whatever BlnVal_MoveCtrl was.
                    Cls_Code_TextBox.SetTextBox.Focus()
                End If

            Catch ex As Exception
                ' 何もしない
            Finally
                ' Released even when an exception above was swallowed, so later calls are not
                ' blocked.
                BlnCls_CheckRun_ClearData = False
                Me.BlnCls_WriteEnabledBlock = False
                BlnCls_ClearOrReadData = False
            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' データ表示領域を初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearReadID()
        Try
            ' The old arrays are dropped, and new ones of Int32Cls_ReadDataID_MaxCount + 1
            ' zero-filled elements are allocated; a MaxCount of 1, for example, gives two IDs and
            ' two change counts. A first ID of 0 is what WriteData's record limit and ClearData's
            ' copy test treat as a new record.
            If Int64Cls_ReadDataID IsNot Nothing Then
                Int64Cls_ReadDataID = Nothing
            End If

            If Int32Cls_ChangeCount IsNot Nothing Then
                Int32Cls_ChangeCount = Nothing
            End If

            ' 変更回数テーブル数分の配列確保
            ReDim Int64Cls_ReadDataID(Int32Cls_ReadDataID_MaxCount)
            ReDim Int32Cls_ChangeCount(Int32Cls_ReadDataID_MaxCount)
        Catch ex As Exception
            ' とりあえず処理を抜ける
        End Try
    End Sub

    ''' <summary>
    ''' コントロールの変更状態を「使用不可」にします
    ''' </summary>
    ''' <param name="BlnVal_Used">True=できない, False=できる</param>
    ''' <remarks></remarks>
    Private Sub UsedChangeCtrl(ByVal BlnVal_Used As Boolean)
        Try

        Catch ex As Exception
            ' とりあえず処理を抜ける
        End Try
    End Sub


#End Region

#Region "終了処理"
    ''' <summary>
    ''' 終了します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PgEnd()
        Try
            ' Closing the form runs its closing events, and any exception they raise is swallowed
            ' here.
            Me.Close()
        Catch ex As Exception
            ' とりあえず何もしない
        End Try
    End Sub
#End Region

#Region "マウスポインタ移動"
    ''' <summary>
    ''' 検索キー・GotFocus時の発生イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>フォーカスが当たったときにGB_SearchのBorderColor属性を変更してGroupBoxの表示を更新します<br/>
    ''' (この処理をしないとボタンが白に塗りつぶされるため)</remarks>
    Private Sub Btn_SearchData_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_FirstData.GotFocus, Btn_NextData.GotFocus, Btn_BeforeData.GotFocus, Btn_LastData.GotFocus, Btn_HelpList.GotFocus
        Try
            ' All five buttons share this handler, so the border takes the system title colour
            ' whichever of them receives focus.
            GB_Search.BorderColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
            Me.GB_Search.Refresh()
        Catch ex As Exception
            ' とりあえず何もしない
        End Try
    End Sub

    ''' <summary>
    ''' 検索キー・LostFocus時の発生イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>フォーカスが外れたときにGB_SearchのBorderColorプロパティを変更し表示を更新します</remarks>
    Private Sub Btn_SearchData_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_FirstData.LostFocus, Btn_NextData.LostFocus, Btn_BeforeData.LostFocus, Btn_LastData.LostFocus, Btn_HelpList.LostFocus
        Try
            ' Restores the white border when any of the five buttons loses focus; Refresh repaints
            ' the group box at once.
            GB_Search.BorderColor = System.Drawing.Color.White
            Me.GB_Search.Refresh()
        Catch Ex As Exception
            '何もしない
        End Try
    End Sub

#End Region


End Class
#End Region
