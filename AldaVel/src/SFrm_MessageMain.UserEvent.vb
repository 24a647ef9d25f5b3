' Tears down the message form when it closes and routes the configured function keys to their
' actions. On close, the form saves the search-key selection into shared client info, then
' releases helper objects. For combo boxes, search text boxes and per-table controls, it detaches
' the form's event handlers before disposing them. It then writes program settings and ends the
' program unless flags suppress either step. ProcessCmdKey catches the configured keys before
' normal dialog handling and passes them to SFrm_Main_KeyDown_Sub, which the KeyDown event also
' uses; the key values come from the system key info, so which physical key does what is
' configurable. Exceptions in the close and key routines are caught and discarded.
Imports NSDClass
Imports AldaVel.NSD_PG_CtrlInfo

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    '   変数定義
    '-------------------------------------------------------------------------------
    '========================================
    ' システムテーブル（一覧）
    '========================================

	'-------------------------------------------------------------------------------
	'   各画面表示タイミングイベント
	'-------------------------------------------------------------------------------
	Private Sub SFrm_Main_FormClosed(ByVal sender As System.Object, _
									 ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim i As Integer

		' Any exception below jumps to the empty Catch, so the remaining releases, the settings
		' write and Pg_End_Dispose are all skipped without notice.
		Try
			
			' クラス削除（コントロールイベントを使用しない）
			Cls_ControlInfo = Nothing

			'画面を終了した場合
			If Me.Cmb_SearchKeyName.Items.Count <> 0 Then '検索キーが一つ以上ある場合
				'検索キーの選択位置を記録する
				ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_Help_SearchKeyNo(CInt(IntCls_MainTableNo)) = Cmb_SearchKeyName.SelectedIndex
			End If
			'画面が終了された場合、コントロール変数をクリアする。
			Cls_Code_TextBox = Nothing
			Cls_Subject_TextBox = Nothing
			Cls_Address_TextBox = Nothing
			Cls_Text_TextBox = Nothing
			Cls_Day01_TextBox = Nothing
			Cls_Day02_Month_TextBox = Nothing
			Cls_Day02_Day_TextBox = Nothing
			Cls_Before_SenderYMD_TextBox = Nothing
			Cls_DataInputLastDay_TextBox = Nothing

			' クラス削除
			If (Not Cls_CheckDataReadWriteInfo Is Nothing) Then

				' Each array's elements are reset one by one before the array reference itself is
				' dropped.
				With Cls_CheckDataReadWriteInfo

					' 配列の解放
					If (Not .Obj_ClsData Is Nothing) Then

						For i = 0 To .Obj_ClsData.Length - 1
							.Obj_ClsData(i) = Nothing
						Next
						.Obj_ClsData = Nothing
					End If

					' 配列の解放
					If (Not .Int_TableFileNoList Is Nothing) Then

						For i = 0 To .Int_TableFileNoList.Length - 1
							' Slots are overwritten with the File_Management value rather than
							' cleared, because the elements are enum values and cannot be Nothing.
							.Int_TableFileNoList(i) = NSDDataFile.NSD_FILE_NO.File_Management
						Next
						.Int_TableFileNoList = Nothing
					End If

					' 配列の解放
					If (Not .Int_CtrlTableInfoList Is Nothing) Then

						For i = 0 To .Int_CtrlTableInfoList.Length - 1
							' As above, each slot is set to Table_MessageInfo before the array is
							' released.
							.Int_CtrlTableInfoList(i) = NSD_PG_CtrlTableInfo.Table_MessageInfo
						Next
						.Int_CtrlTableInfoList = Nothing
					End If

				End With

				' クラス削除
				Cls_CheckDataReadWriteInfo = Nothing

			End If

			' キー操作情報クラスの解放
			If (Not Cls_KeyInfo Is Nothing) Then
				' Dispose runs before the reference is dropped; the order matters because Dispose
				' cannot be called through Nothing.
				Cls_KeyInfo.Dispose()
				Cls_KeyInfo = Nothing
			End If

			' 最後に選択されたオブジェクトを破棄
			If (Not Cls_LastInputTextBox Is Nothing) Then
				Cls_LastInputTextBox = Nothing
			End If

			' 最後に選択されたオブジェクトを破棄
			If (Not Cls_LastInputTextBoxCheck Is Nothing) Then

				For i = 0 To Cls_LastInputTextBoxCheck.Length - 1
					Cls_LastInputTextBoxCheck(i) = Nothing
				Next
				Cls_LastInputTextBoxCheck = Nothing
			End If
			' The four combo events are detached before Dispose so that the combos no longer hold
			' delegates to this form's methods.
			If Not Cls_CmbBoxList Is Nothing Then

				For i = 0 To Cls_CmbBoxList.Count - 1
					Dim clsComboInfo As NSDClass.NSD_Combobox_Info = DirectCast(Cls_CmbBoxList(i), NSD_Combobox_Info)

					RemoveHandler clsComboInfo.Cls_Cmb.GotFocus, AddressOf Cmb_GotFocus
					RemoveHandler clsComboInfo.Cls_Cmb.LostFocus, AddressOf Cmb_LostFocus
					RemoveHandler clsComboInfo.Cls_Cmb.SelectedIndexChanged, AddressOf Cmb_SelectedIndexChanged
					RemoveHandler clsComboInfo.Cls_Cmb.KeyDown, AddressOf Cmb_KeyDown

					clsComboInfo.Dispose()
					clsComboInfo = Nothing
				Next
				Cls_CmbBoxList.Clear()
				Cls_CmbBoxList = Nothing
			End If

			' ヘルプ項目のラベルリストをクリアする
			If (Not Cls_HelpLabelList Is Nothing) Then
				' Each entry is DirectCast to NSDLabel; an entry of another type would throw, and
				' the Catch would abandon the rest of the teardown.
				For i = 0 To Cls_HelpLabelList.Count - 1
					Dim DeskLabel As NSDLabel = Nothing

					DeskLabel = DirectCast(Cls_HelpLabelList(i), NSDLabel)

					' オブジェクト破棄
					DeskLabel.Dispose()
					DeskLabel = Nothing
				Next
				Cls_HelpLabelList.Clear()
				Cls_HelpLabelList = Nothing
			End If

			' 他ソフトとの機能連携用コントロール情報の解放
			Call SetHelpList(False)
			Call SetOtherFormInfo(False)

			If (Not Cls_InputCommon Is Nothing) Then
				Cls_InputCommon.Dispose()
				Cls_InputCommon = Nothing
			End If

			' 各コントロールの情報内をクリアする
			If (Not Cls_HelpComboBoxList Is Nothing) Then

				' Entries may be Nothing and are skipped; the rest have their search-name info
				' dropped before the slot is cleared.
				For i = 0 To Cls_HelpComboBoxList.Length - 1
					If Cls_HelpComboBoxList(i) Is Nothing Then Continue For
					Cls_HelpComboBoxList(i).Cls_SearchDataNameInfo = Nothing
					Cls_HelpComboBoxList(i) = Nothing

				Next
				Cls_HelpComboBoxList = Nothing
			End If
			If (Not Cls_SearchTextBox Is Nothing) Then

				' Both the inner TextBox's key events and the wrapper's focus events are detached,
				' since they were attached on different objects.
				For i = 0 To Cls_SearchTextBox.Length - 1
					'イベントの破棄
					RemoveHandler Cls_SearchTextBox(i).SetTextBox.KeyDown, AddressOf Txt_SearchTextBox_KeyDown
					RemoveHandler Cls_SearchTextBox(i).SetTextBox.PreviewKeyDown, AddressOf Txt_SearchTextBox_PreviewKeyDown

					RemoveHandler Cls_SearchTextBox(i).Event_TextGotFocus, AddressOf TextBox_GotFocus
					RemoveHandler Cls_SearchTextBox(i).Event_TextLostFocus, AddressOf TextBox_LostFocus
					'オブジェクトの破棄
					Cls_SearchTextBox(i).Dispose()
					Cls_SearchTextBox(i) = Nothing
				Next
				Cls_SearchTextBox = Nothing
			End If

			If (Not Cls_MainCtrlInfo Is Nothing) Then

				' For each table entry, each text box has its handlers removed according to which
				' inner control (text box, button, numeric up-down) is present, and then its
				' attached helper objects are released.
				For i = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length - 1

					If (Not Cls_MainCtrlInfo.Cls_OneTableInfo(i) Is Nothing) Then

						With Cls_MainCtrlInfo.Cls_OneTableInfo(i)

							If (Not .Cls_TextBox Is Nothing) Then
								Dim n As Integer = 0

								For n = 0 To .Cls_TextBox.Length - 1

									If (Not .Cls_TextBox(n) Is Nothing) Then

										If (Not .Cls_TextBox(n).SetTextBox Is Nothing) Then
											RemoveHandler .Cls_TextBox(n).Event_TextGotFocus, AddressOf TextBox_GotFocus
											RemoveHandler .Cls_TextBox(n).SetTextBox.KeyDown, AddressOf TextBox_KeyDown
											RemoveHandler .Cls_TextBox(n).Event_TextPreviewKeyDown, AddressOf TextPreviewKeyDown
											' Two different handlers are attached to
											' Event_TextPreviewKeyDown, so both have to be
											' removed.
											RemoveHandler .Cls_TextBox(n).Event_TextPreviewKeyDown, AddressOf TextBox_PreviewKeyDown
											RemoveHandler .Cls_TextBox(n).Event_TextLostFocus, AddressOf TextBox_LostFocus
										End If

										If (Not .Cls_TextBox(n).SetButton Is Nothing) Then
											RemoveHandler .Cls_TextBox(n).Event_ButtonGotFocus, AddressOf Button_GotFocus
											RemoveHandler .Cls_TextBox(n).Event_ButtonLostFocus, AddressOf Button_LostFocus
										End If

										If (Not .Cls_TextBox(n).SetNumericUpDown Is Nothing) Then
											RemoveHandler .Cls_TextBox(n).Event_NumericUpDownGotFocus, AddressOf NumericUpDown_GotFocus
											RemoveHandler .Cls_TextBox(n).Event_NumericUpDownLostFocus, AddressOf NumericUpDown_LostFocus
											RemoveHandler .Cls_TextBox(n).SetNumericUpDown.ValueChanged, AddressOf NumericUpDown_ValueChanged
										End If

										If (Not .Cls_TextBox(n).SetOtherFormObject Is Nothing) Then

											Dim objInfo As NSD_PG_OtherFormRunInfo = DirectCast(.Cls_TextBox(n).SetOtherFormObject, NSD_PG_OtherFormRunInfo)

											If (Not objInfo.Cls_Button Is Nothing) Then
												RemoveHandler objInfo.Cls_Button.Click, AddressOf FromShow_Button_Click
											End If
											objInfo.Dispose()
											objInfo = Nothing
										End If

										If (Not .Cls_TextBox(n).SetDialogForm Is Nothing) Then

											' Only a calendar dialog is handled here; its month
											' count is copied into the shared client info before
											' Dispose, and the slot is cleared.
											If (TypeOf .Cls_TextBox(n).SetDialogForm Is Dialog_Calender) Then

												Dim objInfo As Dialog_Calender = DirectCast(.Cls_TextBox(n).SetDialogForm, Dialog_Calender)
												ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_DispMonthCount = objInfo.DispMonthCount
												objInfo.Dispose()
												objInfo = Nothing
												.Cls_TextBox(n).SetDialogForm = Nothing
											End If
										End If

									End If

									' These checks are repeated outside the block above, so link
									' info is released through a path that checks the table entry
									' and the text box again.
									If (Not Cls_MainCtrlInfo.Cls_OneTableInfo(i) Is Nothing) Then
										If (Not Cls_MainCtrlInfo.Cls_OneTableInfo(i).Cls_TextBox(n) Is Nothing) Then
											If (Not Cls_MainCtrlInfo.Cls_OneTableInfo(i).Cls_TextBox(n).SetLinkInfoObject Is Nothing) Then

												Dim objInfo As NSD_PG_Text_LinkInfo = DirectCast(Cls_MainCtrlInfo.Cls_OneTableInfo(i).Cls_TextBox(n).SetLinkInfoObject, NSD_PG_Text_LinkInfo)

												If (Not objInfo.Cls_SettingObject Is Nothing) Then

													CType(objInfo.Cls_SettingObject, NSDDataFile.NSD_READ_AND_SETTING_CONTROL_INFO).Dispose()
													objInfo.Cls_SettingObject = Nothing

												End If

											End If
										End If
									End If

								Next

							End If
						End With

						' The table entry is disposed only after all of its text boxes have been
						' unhooked.
						Cls_MainCtrlInfo.Cls_OneTableInfo(i).Dispose()
						Cls_MainCtrlInfo.Cls_OneTableInfo(i) = Nothing

					End If

				Next

				' The container is disposed last, after every table entry inside it has been
				' disposed and set to Nothing.
				Cls_MainCtrlInfo.Dispose()
				Cls_MainCtrlInfo = Nothing

			End If

			' システムテーブル操作クラスを削除
			If (Not Cls_SystemTableWrite Is Nothing) Then
				Cls_SystemTableWrite.Dispose()
				Cls_SystemTableWrite = Nothing
			End If

			If (Not Cls_TabManager Is Nothing) Then

				Cls_TabManager.Dispose()
				Cls_TabManager = Nothing

			End If

			' The button's Tag and the line colour info are dropped, and later the index info too,
			' without Dispose calls.
			If (Not Btn_LineColor.Tag Is Nothing) Then
				Btn_LineColor.Tag = Nothing
			End If
			If (Not Cls_LineColorInfo Is Nothing) Then
				Cls_LineColorInfo = Nothing
			End If

			Cls_SpeciallyIndexInfo = Nothing

			' システム管理テーブル情報終了メソッド
			If (BlnCls_WriteProgramIni_NotSave <> True) Then
				Call WriteProgramIni(ClsPub_PgInfo, Nothing, Nothing, True)
			End If

			' 画面がCLOSEされた場合は、処理終了する
			If (BlnCls_CallDenpyouInput <> True) Then
				Pg_End_Dispose()
			End If

		Catch ex As Exception

		End Try

	End Sub

	Private Sub SFrm_Main_KeyDown(ByVal sender As Object, _
								  ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Try

			' Only KeyCode is passed on, so modifier keys are removed here, whereas ProcessCmdKey
			' passes the full keyData.
			Call SFrm_Main_KeyDown_Sub(e.KeyCode)

		Catch ex As Exception

		End Try

	End Sub

	Private Sub SFrm_Main_KeyDown_Sub(ByVal IntVal_Keys As System.Windows.Forms.Keys)

		Dim BlnDroppedDown As Boolean
		Dim StrMsg As String = ""
		Try

			' The cases compare against configurable key values, and VB takes the first match, so
			' if two actions share one key only the earlier case runs.
			Select Case IntVal_Keys

				' Matched but given no action; because ProcessCmdKey returns True for this key,
				' pressing it does nothing at all.
				Case ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_HELPList
					' ヘルプ（リスト）

				Case ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_END
					' 終了

					BlnDroppedDown = False
					' End is ignored while either combo's list is open, so the key can close the
					' list without ending the program.
					If (Cmb_SearchKeyName.DroppedDown = True OrElse _
						Cmb_UseKind.DroppedDown = True) Then
						BlnDroppedDown = True
					End If

					'　終了
					If BlnDroppedDown <> True Then
						'終了用処理へ
						Call PgEnd()
					End If

				Case ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_NEWData
					' 新規データ入力

					ClearData(True, False)
				' Cls_KeyInfo indexed by the key value acts as an enabled flag; when writing is
				' not allowed, the key is consumed without a write.
				Case ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_Write
					' 書込

					' 書込可能な状態でなければ、処理を終了する
					If Cls_KeyInfo(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_Write) = False Then
						Exit Sub
					End If

					WriteData()

				' Copy registration is offered only when the LookFolder key is enabled; after Yes,
				' ClearData(True, True) differs from new entry, ClearData(True, False), only in
				' the second argument.
				Case ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_LookFolder
					' 参照
					If Cls_KeyInfo(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_LookFolder) Then

						StrMsg = "表示中のデータを元に、新しいデータを作成しまか？"

						If DialogResult.Yes = _
							Mdl_Msg.NSDMsgBox(StrMsg, Windows.Forms.MessageBoxButtons.YesNo, Nothing, _
										Windows.Forms.MessageBoxIcon.Question, _
										Windows.Forms.MessageBoxDefaultButton.Button1, _
										Nothing) Then
							'複写登録
							ClearData(True, True)
						End If
						' The form is repainted whether the user answered Yes or No.
						Me.Refresh()
					End If

				Case Else

			End Select

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' フォーカス移動を標準以外にする為、キーボードの入力を仕込む
	''' </summary>
	''' <remarks></remarks>
	Protected Overrides Function ProcessCmdKey(ByRef msg As Message, _
											   ByVal keyData As Keys) As Boolean

		' キー操作の初期化
		Dim IntVal_Keys As Keys = keyData

		' keyData carries modifier bits, so Shift plus a configured key does not equal the
		' configured value and falls through to the base class.
		Select Case IntVal_Keys

			Case ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_Delete, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_HELPList, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_Print, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_NEWData, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_Write, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_LookFolder, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_BeforeData, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_AfterData, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_INSERT, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_END, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_FirstData, _
		ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_LastData

				' Keys such as Delete, Print or FirstData have no case in the Sub, so they are
				' swallowed here with no action taken.
				Call SFrm_Main_KeyDown_Sub(keyData)

				' Returning True marks the key as handled, so the base class does not process it
				' again and it does not trigger the normal focus movement.
				Return (True)

			Case Else

				' Keys not in the configured list keep the standard Windows Forms handling.
				Return (MyBase.ProcessCmdKey(msg, keyData))

		End Select

	End Function
End Class
