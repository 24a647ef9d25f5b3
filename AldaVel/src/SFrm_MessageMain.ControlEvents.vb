' Handles keyboard, focus and selection events for the form's text boxes, check boxes and combo
' boxes. Key handlers do three things: Enter on the last input box writes data, the configured
' delete key clears a box and the boxes linked to it, and the help-list key clicks a help button
' or opens a drop-down. Focus handlers recolour the group-box borders tied to each control. When
' an edit changes a value, the handlers recompute the next send day with SetNextSenderDay and
' enable the write button. They share the form's flags BlnCls_FormClosing,
' BlnCls_WriteEnabledBlock and BlnCls_ClearOrReadData. Each text box's SetCheckObject also acts as
' a per-box marker that stops the lost-focus check from running again while it is already running.
Partial Public Class SFrm_MessageMain
	Inherits System.Windows.Forms.Form

#Region "TextBox イベント"

#Region "KeyDown"
	''' <summary>
	''' Writes only when all three conditions hold: the key goes to the box recorded in
	''' Cls_LastInputTextBox, Shift is up, and the system setting Bln_LastDataInputWrite is on.
	''' Enter in any other box does nothing here.
	''' </summary>
	Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		Try
			' The IsNot Nothing test comes first so that Equals is never called on a missing
			' last-input box.
			If Cls_LastInputTextBox IsNot Nothing _
			AndAlso Cls_LastInputTextBox.Equals(sender) = True Then
				Select Case e.KeyCode
					Case Windows.Forms.Keys.Return
						If e.Shift = False Then
							If Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Bln_LastDataInputWrite = True Then
								WriteData()
							End If
						End If
				End Select
			End If

		Catch ex As Exception
		End Try
	End Sub

#End Region

#Region "PreviewKeyDown"

	''' <summary>
	''' PageUp and PageDown are ignored. The configured delete key empties the sender's own text,
	''' then finds the sender in its SetObject control list and also empties the single and array
	''' "other" text boxes linked to that entry.
	''' </summary>
	Private Sub TextPreviewKeyDown(ByVal sender As Object, _
								   ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
		Try
			Select Case e.KeyCode
				' PageUp and PageDown are listed before the delete case, so they end the handler
				' even if the configured delete key were set to one of them.
				Case Keys.PageUp
					Exit Sub

				Case Keys.PageDown
					Exit Sub

				Case Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_Delete
					' The sender must be an NSDTextBox whose SetObject is an
					' NSD_PG_Text_MaintenanceInfo. If either cast fails, the outer Try catches it,
					' and only the clearing already done stays in effect.
					Dim SenderTextBox As NSDCtrl.NSDTextBox = DirectCast(sender, NSDCtrl.NSDTextBox)

					' 自身テキストボックスをクリア
					With SenderTextBox
						.SetTextBox.Text = Nothing

					End With

					' PGオブジェクトのクラス
					Dim PgObjectClass As NSD_PG_Text_MaintenanceInfo = DirectCast(SenderTextBox.SetObject, NSD_PG_Text_MaintenanceInfo)

					For Index As Integer = 0 To PgObjectClass.Cls_CtrlList.Count - 1
						' テキストボックスのみ
						If TypeOf PgObjectClass.Cls_CtrlList(Index) Is NSDCtrl.NSDTextBox Then
							Dim aryCtrlTextBox As NSDCtrl.NSDTextBox = DirectCast(PgObjectClass.Cls_CtrlList(Index), NSDCtrl.NSDTextBox)

							' Entries are matched on their inner TextBox, not on the wrapper
							' object.
							If Equals(aryCtrlTextBox.SetTextBox, SenderTextBox.SetTextBox) Then
								' コードクリア

								If aryCtrlTextBox.SetOtherTextBox IsNot Nothing Then
									aryCtrlTextBox.SetOtherTextBox.Text = Nothing

								End If

								' 他テキストボックス用にも処理
								If aryCtrlTextBox.SetOtherTextBoxs IsNot Nothing Then
									For Num_Cnt As Integer = 0 To aryCtrlTextBox.SetOtherTextBoxs.Length - 1
										aryCtrlTextBox.SetOtherTextBoxs(Num_Cnt).Text = Nothing

									Next Num_Cnt

								End If

								' Only the first matching entry has its linked boxes cleared.
								Exit For

							End If
						End If
					Next Index

			End Select

		Catch ex As Exception

		End Try

	End Sub
	''' <summary>
	''' Sends the help-list key to a button chosen by which box has the key: the code box uses
	''' Btn_HelpList, the address box Btn_SenderAddress_Help, and the body box Btn_Text. KeyData
	''' includes modifier keys, so the key only matches when pressed without extra modifiers.
	''' </summary>
	Private Sub TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
		Try
			If Equals(sender, Cls_Code_TextBox) = True Then
				'コードテキストボックス
				Select Case e.KeyData
					Case Cls_FKey.Int_Key_HELPList
						'F10
						With Btn_HelpList
							' The button is clicked only while enabled, so a disabled help
							' button's action never runs from the keyboard.
							If .Enabled = True Then
								.PerformClick()
							End If
						End With
				End Select

			ElseIf Equals(sender, Cls_Address_TextBox) = True Then
				'アドレステキストボックス
				Select Case e.KeyData
					Case Cls_FKey.Int_Key_HELPList
						'F10
						With Btn_SenderAddress_Help
							If .Enabled = True Then
								.PerformClick()
							End If
						End With
				End Select

			ElseIf Equals(sender, Cls_Text_TextBox) = True Then
				'本文テキストボックス
				Select Case e.KeyData
					Case Cls_FKey.Int_Key_HELPList
						'F10
						With Btn_Text
							If .Enabled = True Then
								.PerformClick()
							End If
						End With
				End Select
			End If

		Catch ex As Exception
		End Try
	End Sub

#End Region

#Region "LostFocus"
	''' <summary>
	''' Does nothing while the form is closing. Otherwise it updates the key states for this box and
	''' then runs the shared lost-focus check.
	''' </summary>
	Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			If BlnCls_FormClosing = True Then Exit Sub

			'フォーカスを抜けた時の処理
			Cls_KeyInfo.SetKeyEnabled(CType(sender, NSDCtrl.NSDTextBox), True, False)

			TextBox_LostFocus_Sub(sender)

		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' SetCheckObject guards this check. It runs only when the marker is Nothing and is set to
	''' CstIntCls_ConditionsCheck for the duration. A lost focus raised again for the same box while
	''' the work is in progress therefore returns at once.
	''' </summary>
	Private Sub TextBox_LostFocus_Sub(ByVal sender As Object)
		Try
			Dim ClsRef_NsdTextBox As NSDCtrl.NSDTextBox = DirectCast(sender, NSDCtrl.NSDTextBox)

			Try
				If ClsRef_NsdTextBox.SetCheckObject Is Nothing Then
					'何もエラー番号がセットされていない時だけ
					ClsRef_NsdTextBox.SetCheckObject = CstIntCls_ConditionsCheck

					Dim ClsRef_Txt As TextBox = ClsRef_NsdTextBox.SetTextBox


					Dim strInputCheckText As String = Nothing

					' SetInputCheckObject holds the value the box had before editing. Comparing it
					' with the current text tells whether the user changed anything.
					If ClsRef_NsdTextBox.SetInputCheckObject IsNot Nothing Then
						strInputCheckText = ClsRef_NsdTextBox.SetInputCheckObject.ToString

					End If

					' VB string comparison treats Nothing as an empty string. A box with no stored
					' value and empty text therefore counts as unchanged, while stored "3" and
					' text "4" counts as changed.
					If strInputCheckText <> ClsRef_Txt.Text Then
						'テキストボックスの入力が一文字でも動いた時
						Dim blnVal_NextSenderDaySet As Boolean = False
						If Equals(sender, Cls_Day01_TextBox) = True Then
							blnVal_NextSenderDaySet = True

						ElseIf Equals(sender, Cls_Day02_Month_TextBox) = True Then
							blnVal_NextSenderDaySet = True

						ElseIf Equals(sender, Cls_Day02_Day_TextBox) = True Then
							blnVal_NextSenderDaySet = True
						End If

						' Only the deadline boxes (date, month, day) recompute the next send
						' day; any other changed box just enables saving.
						If blnVal_NextSenderDaySet = True Then
							SetNextSenderDay()

						End If

						'書込ボタンを押下可能にする
						SetEnabled_WriteButton(True)

					End If

					' Leaving the box always resets its group-box borders to white, whether or not
					' the text changed.
					TextBox_BorderColor(ClsRef_NsdTextBox, False)

					' Link lookup runs only when the box reports a text change and belongs to a
					' table. MainTableNo is set first because SearchLinkData is called right after
					' it with -1.
					If ClsRef_NsdTextBox.GotLostTextChange = True _
					AndAlso ClsRef_NsdTextBox.TableInfo IsNot Nothing Then
						'該当テーブルのデータが入力された時
						Cls_InputCommon.MainTableNo = DirectCast(ClsRef_NsdTextBox.TableInfo, NSD_PG_CtrlInfo.NSD_PG_TableInfo).TableNo
						Cls_InputCommon.SearchLinkData(ClsRef_NsdTextBox, -1)
					End If

					' The number-input box of the first table gets extra normalisation and a
					' record lookup after the checks above.
					If Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).SetTextBox.Equals(ClsRef_Txt) = True Then

						SetNewNoInputText()
					End If

				End If
			Catch ex As Exception
			Finally
				' The marker is cleared in Finally so that an exception does not block later
				' checks. The CstIntCls_ConditionsNotRun value is left in place, so this box keeps
				' skipping the check until something else clears it.
				If Not (ClsRef_NsdTextBox.SetCheckObject = CstIntCls_ConditionsNotRun) Then
					ClsRef_NsdTextBox.SetCheckObject = Nothing
				End If
			End Try

			ClsRef_NsdTextBox = Nothing

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Normalises the number-input box: trim, auto-number when empty, then left-pad with zeros. It
	''' then loads an existing record with that number or writes the normalised text back. Example:
	''' with auto numbering on, a padded length of 5 and GetLastNo returning 41, an empty box
	''' becomes "42" and then "00042".
	''' </summary>
	Private Sub SetNewNoInputText()
		Try
			' Each level is checked for Nothing before the next is read, so a form that is not
			' fully built yields no change.
			If Cls_MainCtrlInfo Is Nothing = False Then
				If Cls_MainCtrlInfo.Cls_OneTableInfo(0) Is Nothing = False Then
					If Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput) Is Nothing = False Then
						If Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).SetTextBox Is Nothing = False Then
							Dim NewText As String = Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).SetTextBox.Text
							If String.IsNullOrEmpty(NewText) = False Then
								NewText = NewText.Trim
							End If
							If String.IsNullOrEmpty(NewText) = True Then
								If Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Bln_SetAutoNo = True Then
									' Fix drops any fractional part of the last number before 1 is
									' added.
									NewText = (Fix(GetLastNo()) + 1).ToString
								End If
							End If
							If String.IsNullOrEmpty(NewText) = False Then
								If Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Bln_MasterTable_MasterCountNo(IntCls_MainTableNo) = True Then
									' Padding only lengthens values. With a length of 4, "123"
									' becomes "0123", while "12345" stays as it is.
									If Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntCls_MainTableNo) > NewText.Length Then
										NewText = NewText.PadLeft(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntCls_MainTableNo), "0"c)
									End If
								End If
							End If

							If String.IsNullOrEmpty(NewText) = False Then
								' Lookup runs when normalisation changed the box text or when the
								' result differs from the text the box had on gaining focus.
								' Leaving the box with an untouched, already normalised number
								' causes no reload.
								If Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).SetTextBox.Text <> NewText _
								OrElse StrCls_NoInputTextBoxGotFocusText <> NewText Then
									'存在するか検索
									If GetSearchOneDataNo(NewText) = True Then
										' The record is loaded by the number held in
										' Cls_SearchKey.Int64_RecodeNo. A failed read shows an
										' error message, and the form is then repainted.
										If DataReadAndDisp(Cls_SearchKey.Int64_RecodeNo) = False Then
											Mdl_Msg.NSDMsgBox("データの読込に失敗しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, Nothing)
											Me.Refresh()
										End If
									Else
										'存在しないとき
										Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).SetTextBox.Text = NewText
									End If

								End If
							End If

						End If
					End If
				End If
			End If

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Colours every NSDGroupBox in the control's label list: the control's focus colour on focus,
	''' white otherwise. Other label controls are left as they are.
	''' </summary>
	Private Sub TextBox_BorderColor(ByRef ClsRef_TextBox As NSDCtrl.NSDTextBox, ByVal BlnVal_GotFocus As Boolean, Optional ByVal ByVal_MeRefresh As Boolean = False)
		Try
			With ClsRef_TextBox
				If .LabelCtrlList IsNot Nothing Then
					For Index As Integer = 0 To .LabelCtrlList.Count - 1
						If TypeOf .LabelCtrlList(Index) Is NSDCtrl.NSDGroupBox Then
							Dim ClsRef_GroupBox As NSDCtrl.NSDGroupBox = DirectCast(.LabelCtrlList(Index), NSDCtrl.NSDGroupBox)
							If BlnVal_GotFocus = True Then
								ClsRef_GroupBox.BorderColor = ClsRef_TextBox.GotFocus_LabelColor
							Else
								ClsRef_GroupBox.BorderColor = Color.White
							End If

							' When a refresh is requested, the whole form repaints once per group
							' box, before that box updates.
							If ByVal_MeRefresh = True Then
								Me.Refresh()
							End If

							ClsRef_GroupBox.Update()
							ClsRef_GroupBox = Nothing
						End If
					Next Index
				End If

			End With

		Catch ex As Exception
		End Try
	End Sub

#End Region

#End Region

#Region "チェックボックス　イベント"

#Region "GotFocus"

	''' <summary>
	''' The help-list key is turned off because a check box has no list to open. Delete is also
	''' disabled while the check box has focus.
	''' </summary>
	Private Sub CheckBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			Cls_KeyInfo.Item(Cls_FKey.Int_Key_HELPList) = False

			CheckBoxChange_BorderColor(CType(sender, NSDCtrl.NSDCheckBox), True)
			ToolStripStatusLabel1.Text = "送信指定を行う場合は、チェックを入れます。"
			BlnCls_Delete_Enabled = False

		Catch ex As Exception
		End Try
	End Sub

#End Region

#Region "CheckedChanged"
	''' <summary>
	''' Forwards to the shared routine, which also keeps any exception inside this handler.
	''' </summary>
	Private Sub CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			CheckBox_CheckedChanged_Sub(sender)

		Catch ex As Exception
		End Try
	End Sub
	Private Sub CheckBox_CheckedChanged_Sub(ByVal sender As Object)
		Try
			' While BlnCls_WriteEnabledBlock is set, changes to the check state neither recompute
			' the send day nor enable writing.
			If BlnCls_WriteEnabledBlock = True Then Exit Sub

			SetNextSenderDay()

			'書込ボタンを押下可能にする
			SetEnabled_WriteButton(True)

		Catch ex As Exception
		End Try
	End Sub
#End Region

#Region "Validated"
	''' <summary>
	''' Borders are reset on Validated, not on LostFocus, so the highlight stays until validation
	''' succeeds.
	''' </summary>
	Private Sub CheckBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			CheckBoxChange_BorderColor(CType(sender, NSDCtrl.NSDCheckBox), False)

		Catch ex As Exception
		End Try
	End Sub
#End Region

	''' <summary>
	''' Same border logic as TextBox_BorderColor but without the form refresh option.
	''' </summary>
	Private Sub CheckBoxChange_BorderColor(ByRef ClsRef_CheckBox As NSDCtrl.NSDCheckBox, ByVal BlnVal_GotFocus As Boolean)
		Try
			With ClsRef_CheckBox
				If .LabelCtrlList IsNot Nothing Then
					For Index As Integer = 0 To .LabelCtrlList.Count - 1
						If TypeOf .LabelCtrlList(Index) Is NSDCtrl.NSDGroupBox Then
							Dim ClsRef_GroupBox As NSDCtrl.NSDGroupBox = DirectCast(.LabelCtrlList(Index), NSDCtrl.NSDGroupBox)
							If BlnVal_GotFocus = True Then
								ClsRef_GroupBox.BorderColor = ClsRef_CheckBox.GotFocus_LabelColor
							Else
								ClsRef_GroupBox.BorderColor = Color.White
							End If
							ClsRef_GroupBox.Update()
							ClsRef_GroupBox = Nothing
						End If
					Next Index
				End If

			End With

		Catch ex As Exception
		End Try
	End Sub
#End Region

#Region "コンボボックス　イベント"

	''' <summary>
	''' Finds the Cls_CmbBoxList entry whose combo is the sender and gives its border control the
	''' title colour. Delete is disabled even when no entry matches.
	''' </summary>
	Private Sub Cmb_GotFocus(ByVal sender As Object, ByVal e As EventArgs)

		Try
			If Cls_CmbBoxList IsNot Nothing Then
				For intIndex As Integer = 0 To Cls_CmbBoxList.Count - 1
					Dim aryClsrefCmbBoxInfo As NSDClass.NSD_Combobox_Info = DirectCast(Cls_CmbBoxList(intIndex), NSDClass.NSD_Combobox_Info)
					If sender.Equals(aryClsrefCmbBoxInfo.Cls_Cmb) = True Then
						' The inner Try keeps a colouring failure from skipping the Delete flag
						' below.
						Try
							If aryClsrefCmbBoxInfo.Cls_BColorChangeCtrl IsNot Nothing Then
								aryClsrefCmbBoxInfo.Cls_BColorChangeCtrl.BorderColor = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
								aryClsrefCmbBoxInfo.Cls_BColorChangeCtrl.Refresh()

							End If

						Catch ex As Exception
						End Try
						Exit For
					End If
				Next intIndex
			End If

			BlnCls_Delete_Enabled = False

		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Mirror of Cmb_GotFocus: the matching entry's border goes back to white.
	''' </summary>
	Private Sub Cmb_LostFocus(ByVal sender As Object, ByVal e As EventArgs)

		Try
			If Cls_CmbBoxList IsNot Nothing Then
				For intIndex As Integer = 0 To Cls_CmbBoxList.Count - 1
					Dim aryClsrefCmbBoxInfo As NSDClass.NSD_Combobox_Info = DirectCast(Cls_CmbBoxList(intIndex), NSDClass.NSD_Combobox_Info)
					If sender.Equals(aryClsrefCmbBoxInfo.Cls_Cmb) = True Then
						Try
							If aryClsrefCmbBoxInfo.Cls_BColorChangeCtrl IsNot Nothing Then
								aryClsrefCmbBoxInfo.Cls_BColorChangeCtrl.BorderColor = Drawing.Color.White
								aryClsrefCmbBoxInfo.Cls_BColorChangeCtrl.Refresh()

							End If

						Catch ex As Exception
						End Try
						Exit For
					End If
				Next intIndex
			End If

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Compares the new index with the entry's Int_BeforeSelectedIndex. Selecting the same index
	''' again does not enable writing.
	''' </summary>
	Private Sub Cmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

		Try
			If Cls_CmbBoxList IsNot Nothing Then
				For intIndex As Integer = 0 To Cls_CmbBoxList.Count - 1
					Dim aryClsrefCmbBoxInfo As NSDClass.NSD_Combobox_Info = DirectCast(Cls_CmbBoxList(intIndex), NSDClass.NSD_Combobox_Info)
					If sender.Equals(aryClsrefCmbBoxInfo.Cls_Cmb) = True Then
						Try
							Dim intVal_SelectedIndex As Integer = DirectCast(sender, ComboBox).SelectedIndex

							' Example: with a stored 2, choosing index 2 does nothing, while
							' choosing index 3 recomputes the send day and enables writing. Both
							' stored indexes are then set to 3.
							If aryClsrefCmbBoxInfo.Int_BeforeSelectedIndex <> intVal_SelectedIndex Then

								SetNextSenderDay()

								'書込ボタンを押下可能にする
								SetEnabled_WriteButton(True)
							End If

							aryClsrefCmbBoxInfo.Int_BeforeSelectedIndex = intVal_SelectedIndex
							aryClsrefCmbBoxInfo.Int_SelectedIndex = intVal_SelectedIndex

						Catch ex As Exception
						End Try
						Exit For
					End If
				Next intIndex
			End If


		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' The configured help-list key opens the combo's drop-down list.
	''' </summary>
	Private Sub Cmb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		Try
			'コンボボックスをオープン
			Select Case e.KeyCode
				Case Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_HELPList
					DirectCast(sender, ComboBox).DroppedDown = True

			End Select

		Catch ex As Exception
		End Try
	End Sub

#End Region

#Region "期限コンボボックスについて"

#Region "SelectedIndexChanged"

	''' <summary>
	''' Switches the deadline input between the full-date panel and the month/day panel according to
	''' the style index. An index outside 0 to 2, such as -1, changes nothing apart from the repaint
	''' in Finally.
	''' </summary>
	Private Sub Cmb_DeadlineStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_DeadlineStyle.SelectedIndexChanged
		Try
			Try
				Dim ClsRef_Cmb As ComboBox = DirectCast(sender, ComboBox)

				' 0 shows the date panel; 1 shows month and day; 2 shows day only, with the
				' day box moved to where the month box sits. Both panels share the position
				' 117,45, and only one is visible at a time.
				Select Case ClsRef_Cmb.SelectedIndex
					Case 0
						With P_Day01
							.Left = NSD_Deadline_XY.X
							.Top = NSD_Deadline_XY.Y

							.Enabled = True
							.Visible = True
						End With

						With P_Day02
							.Enabled = False
							.Visible = False
						End With

						Txt_Day01.Focus()

					Case 1, 2

						' The inner Select only places the month and day controls; the panel swap
						' that follows is shared by indexes 1 and 2.
						Select Case ClsRef_Cmb.SelectedIndex
							Case 1
								With Lbl_Day02_Month
									.Left = NSD_Deadline_XY.Month_Lbl_X
									.Top = NSD_Deadline_XY.Month_Lbl_Y

									.Enabled = True
									.Visible = True
								End With

								With Txt_Day02_Month
									.Left = NSD_Deadline_XY.Month_Txt_X
									.Top = NSD_Deadline_XY.Month_Txt_Y

									.Enabled = True
									.Visible = True
								End With

								With Lbl_Day02_Day
									.Left = NSD_Deadline_XY.Day1_Lbl_X
									.Top = NSD_Deadline_XY.Day1_Lbl_Y

									.Enabled = True
									.Visible = True
								End With

								With Txt_Day02_Day
									.Left = NSD_Deadline_XY.Day1_Txt_X
									.Top = NSD_Deadline_XY.Day1_Txt_Y

									.Enabled = True
									.Visible = True
								End With

							' Index 2 hides the month controls and moves the day controls to their
							' Day2 coordinates.
							Case 2
								With Lbl_Day02_Month
									.Enabled = False
									.Visible = False
								End With

								With Txt_Day02_Month
									.Enabled = False
									.Visible = False
								End With

								With Lbl_Day02_Day
									.Left = NSD_Deadline_XY.Day2_Lbl_X
									.Top = NSD_Deadline_XY.Day2_Lbl_Y

									.Enabled = True
									.Visible = True
								End With

								With Txt_Day02_Day
									.Left = NSD_Deadline_XY.Day2_Txt_X
									.Top = NSD_Deadline_XY.Day2_Txt_Y

									.Enabled = True
									.Visible = True
								End With
						End Select

						With P_Day02
							.Left = NSD_Deadline_XY.X
							.Top = NSD_Deadline_XY.Y

							.Enabled = True
							.Visible = True
						End With

						With P_Day01
							.Enabled = False
							.Visible = False
						End With

						' Focus is not moved while data is being cleared or read; the date
						' case always takes focus.
						If BlnCls_ClearOrReadData = False Then
							Select Case ClsRef_Cmb.SelectedIndex
								Case 1
									Txt_Day02_Month.Focus()

								Case 2
									Txt_Day02_Day.Focus()

							End Select
						End If
				End Select

				ClsRef_Cmb = Nothing

			Catch ex As Exception
			End Try
		Finally
			' The deadline group box is repainted even when the switch throws partway through.
			GB_Deadline.Refresh()
		End Try

	End Sub

#End Region

#End Region

#Region "利用区分コンボボックスについて"

#Region "GotFocus"

	''' <summary>
	''' Highlights the main group box border while the usage combo has focus; the matching LostFocus
	''' handler restores white.
	''' </summary>
	Private Sub Cmb_UseKind_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_UseKind.GotFocus
		Try
			GB_Main.BorderColor = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
			GB_Main.Refresh()

		Catch ex As Exception
		End Try
	End Sub

#End Region

#Region "LostFocus"

	Private Sub Cmb_UseKind_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_UseKind.LostFocus
		Try
			GB_Main.BorderColor = Drawing.Color.White
			GB_Main.Refresh()

		Catch ex As Exception
		End Try
	End Sub

#End Region

#Region "SelectedIndexChanged"
	''' <summary>
	''' Enables writing when the selection differs from the pre-edit value stored in the text box at
	''' IntCls_CmbValue_TextIndex. Both are compared as strings: a stored "1" with index 0 selected
	''' gives "0" against "1", so writing is enabled.
	''' </summary>
	Private Sub Cmb_UseKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_UseKind.SelectedIndexChanged
		Try
			'再セット
			If Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo) Is Nothing = False AndAlso _
					Cls_SpeciallyIndexInfo.IntCls_CmbValue_TextIndex <> -1 AndAlso _
					Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_CtrlList Is Nothing = False AndAlso _
					Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_CtrlList.Count > Cls_SpeciallyIndexInfo.IntCls_CmbValue_TextIndex AndAlso _
					TypeOf Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_CtrlList(Cls_SpeciallyIndexInfo.IntCls_CmbValue_TextIndex) Is NSDCtrl.NSDTextBox Then

				Dim TextBoxCtrl As NSDCtrl.NSDTextBox = DirectCast(Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_CtrlList(Cls_SpeciallyIndexInfo.IntCls_CmbValue_TextIndex), NSDCtrl.NSDTextBox)

				'入力前のコントロールの値を取得する条件と同様の条件判定の為、 SetInputCheckObject で比較
				Dim OldCtrlVal As String = Nothing
				If TextBoxCtrl.SetInputCheckObject IsNot Nothing Then
					OldCtrlVal = TextBoxCtrl.SetInputCheckObject.ToString

				End If

				' A stored value of Nothing compares as an empty string, so any selected index
				' counts as a change.
				If OldCtrlVal <> DirectCast(sender, ComboBox).SelectedIndex.ToString Then
					SetEnabled_WriteButton(True)
				End If
			End If

			'色の設定
			Select Case Cmb_UseKind.SelectedIndex
				Case 0
					'共通と指定されていた場合
					Me.BackColor = Color.LightBlue

				Case 1
					'個人と指定されていた場合
					Me.BackColor = SystemColors.Control

			End Select

			' The send day is recomputed on every selection change, even when writing was not
			' enabled.
			SetNextSenderDay()

		Catch ex As Exception
		End Try
	End Sub
#End Region

#Region "KeyDown"
	''' <summary>
	''' Same drop-down key handling as Cmb_KeyDown, but wired directly to the usage combo.
	''' </summary>
	Private Sub Cmb_UseKind_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cmb_UseKind.KeyDown
		Try
			'コンボボックスをオープン
			Select Case e.KeyCode
				Case Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_HELPList
					DirectCast(sender, ComboBox).DroppedDown = True

			End Select

		Catch ex As Exception
		End Try
	End Sub
#End Region

#End Region

#Region "カレンダーボタンイベント"

	''' <summary>
	''' Highlights the group boxes tied to the sender and refreshes the form before each update;
	''' Button_LostFocus undoes this.
	''' </summary>
	Private Sub Button_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			TextBox_BorderColor(CType(sender, NSDCtrl.NSDTextBox), True, True)

		Catch ex As Exception
		End Try
	End Sub
	Private Sub Button_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			TextBox_BorderColor(CType(sender, NSDCtrl.NSDTextBox), False, True)

		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Connects a text box to its calendar button. A new calendar dialog is created on each call,
	''' its month count is taken from the client settings, and both the box and the dialog are given
	''' this form as parent.
	''' </summary>
	Private Sub Set_DateButton(ByRef CtrlRef_TextBox As NSDCtrl.NSDTextBox, _
							   ByVal ClsVal_DateButton As Button)
		Try
			With CtrlRef_TextBox
				.MyParentForm = Me
				.SetButton = ClsVal_DateButton
				.SetDialogForm = New Dialog_Calender
				With DirectCast(.SetDialogForm, Dialog_Calender)
					' CType converts the integer setting into the dialog's month-count
					' enumeration.
					.DispMonthCount = CType(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_DispMonthCount, Dialog_Calender.NSD_CALENDER_MONTH_COUNT)
					.MyParentForm = Me

				End With

				' LostFocusDataChange is turned on for the box after the dialog is attached.
				.LostFocusDataChange = True
			End With

		Catch ex As Exception
		End Try
	End Sub

#End Region


End Class
