' Converts raw values to the .NET type that a reflected field needs, and drives the message form's
' editing state. The form's per-table control info (Cls_MainCtrlInfo) links these methods: one
' copies a table buffer into the controls, another stores each control's current value as its
' baseline and disables the write button, and the label and focus handlers read the same arrays.
' Int64Cls_ReadDataID(0) decides whether the form is creating a new record (zero) or editing one
' (non-zero). In the search boxes, Enter or Down on the last visible box runs the search, then
' loads the result or clears the form, and then moves focus into the first enabled input of table
' 0. Every method catches and discards its exceptions, so a failure leaves the controls or the
' return value as they were at that point.
Option Explicit On

Imports NSDDataFile
Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form


#Region " variable "

#End Region

    '''=========================================================================
    ''' <summary>
    ''' フィールドの型に合わせて値の型を変換する
    ''' </summary>
    ''' <param name="Val_Field">対象のフィールド情報</param>
    ''' <param name="ObjVal_Data">変換する値</param>
    ''' <param name="BlnVal_DateChangeString">日付を文字列にする場合True</param>
    ''' <returns>変換後の値</returns>
    '''=========================================================================
    Private Function ChangeValueType(ByRef Val_Field As System.Reflection.FieldInfo,
                                     ByVal ObjVal_Data As Object,
                                     Optional ByVal BlnVal_DateChangeString As Boolean = False) As Object

        ' The helper is created only to classify the field through GetOneFieldType, and it is
        ' released in the Finally block.
        Dim Cls_StrcInfo As NSDStrcInfo
        ' Starts as Nothing, so the caller gets Nothing for a field kind that no Case handles and
        ' for any conversion that throws, such as a string that does not parse. For example,
        ' Type_Integer with "abc" returns Nothing.
        Dim Obj_Value As Object = Nothing

        Cls_StrcInfo = Nothing

        Try
            Cls_StrcInfo = New NSDStrcInfo

            'フィールドの型ごとに変換する
            Select Case Cls_StrcInfo.GetOneFieldType(Val_Field)

                ' An unknown kind is converted as a Byte. An empty string becomes 0, and a number
                ' outside 0 to 255 overflows, so Nothing is returned.
                Case NSDStrcInfo.NSD_FieldType.Type_Unknown
                    ' Only a real String reaches the empty check. Nothing is not a String, so it
                    ' takes the Else path, where Convert.ToByte(Nothing) also gives 0. A blank
                    ' string such as " " is not empty, so it fails to parse and the method returns
                    ' Nothing.
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToByte("0")
                        Else
                            Obj_Value = Convert.ToByte(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToByte(ObjVal_Data)
                    End If

                ' Enum values have no empty-string guard, so "" throws and returns Nothing. The
                ' enum's numeric value is narrowed to Byte, so a value above 255 also returns
                ' Nothing.
                Case NSDStrcInfo.NSD_FieldType.Type_Enum
                    Obj_Value = Convert.ToByte(ObjVal_Data)

                Case NSDStrcInfo.NSD_FieldType.Type_Byte
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToByte("0")
                        Else
                            Obj_Value = Convert.ToByte(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToByte(ObjVal_Data)
                    End If

                ' The SByte range is -128 to 127. For example, "200" overflows and returns
                ' Nothing, and "" gives 0.
                Case NSDStrcInfo.NSD_FieldType.Type_SByte
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToSByte("0")
                        Else
                            Obj_Value = Convert.ToSByte(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToSByte(ObjVal_Data)
                    End If

                ' Type_UShort and Type_Short produce the same .NET types as Type_UInt16 and
                ' Type_Int16 further down, and they follow the same empty-string-to-zero rule.
                Case NSDStrcInfo.NSD_FieldType.Type_UShort
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToUInt16("0")
                        Else
                            Obj_Value = Convert.ToUInt16(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToUInt16(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_Short
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToInt16("0")
                        Else
                            Obj_Value = Convert.ToInt16(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToInt16(ObjVal_Data)
                    End If

                ' The pattern is the same for every numeric kind. For example, Type_UInteger with
                ' "" gives 0UI, with "42" gives 42UI, and with "-1" overflows and returns Nothing.
                Case NSDStrcInfo.NSD_FieldType.Type_UInteger
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToUInt32("0")
                        Else
                            Obj_Value = Convert.ToUInt32(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToUInt32(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_Integer
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToInt32("0")
                        Else
                            Obj_Value = Convert.ToInt32(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToInt32(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_ULong
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToUInt64("0")
                        Else
                            Obj_Value = Convert.ToUInt64(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToUInt64(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_Long
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToInt64("0")
                        Else
                            Obj_Value = Convert.ToInt64(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToInt64(ObjVal_Data)
                    End If

                ' Single, Double and Decimal strings are parsed with the current culture, so the
                ' decimal separator must match the machine's settings.
                Case NSDStrcInfo.NSD_FieldType.Type_Single
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToSingle("0")
                        Else
                            Obj_Value = Convert.ToSingle(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToSingle(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_Double
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToDouble("0")
                        Else
                            Obj_Value = Convert.ToDouble(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToDouble(ObjVal_Data)
                    End If

                ' A string is accepted only if it is exactly one character long. Both "" and "ab"
                ' throw, so the method returns Nothing.
                Case NSDStrcInfo.NSD_FieldType.Type_Char
                    Obj_Value = Convert.ToChar(ObjVal_Data)

                ' Convert.ToString turns Nothing into an empty string, so a String field never
                ' receives Nothing from this branch.
                Case NSDStrcInfo.NSD_FieldType.Type_String
                    Obj_Value = Convert.ToString(ObjVal_Data)

                ' Booleans go through IsBool with False as its second argument.
                Case NSDStrcInfo.NSD_FieldType.Type_Boolean
                    Obj_Value = IsBool(ObjVal_Data, False)

                Case NSDStrcInfo.NSD_FieldType.Type_Date
                    ' When the flag is set, the result is a String produced by NSDDate.DateFormat
                    ' in "yyyy/MM/dd", not a DateTime. Callers that store the result back into a
                    ' Date field must pass False. Convert.ToDateTime(Nothing) gives
                    ' DateTime.MinValue.
                    If BlnVal_DateChangeString = True Then
                        Dim Cls_Date As New NSDDate
                        Obj_Value = Cls_Date.DateFormat(Convert.ToDateTime(ObjVal_Data), "yyyy/MM/dd")
                        Cls_Date = Nothing
                    Else
                        Obj_Value = Convert.ToDateTime(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_Datetime
                    ' Same as the Date kind, but the format adds a 24-hour time with seconds.
                    If BlnVal_DateChangeString = True Then
                        Dim Cls_DateTime As New NSDDate
                        Obj_Value = Cls_DateTime.DateFormat(Convert.ToDateTime(ObjVal_Data), "yyyy/MM/dd HH:mm:ss")
                        Cls_DateTime = Nothing
                    Else
                        Obj_Value = Convert.ToDateTime(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_Decimal
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToDecimal("0")
                        Else
                            Obj_Value = Convert.ToDecimal(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToDecimal(ObjVal_Data)
                    End If

                ' The explicit-width kinds Int16 to UInt64 repeat the rules of Short to ULong
                ' above, with the same empty-string-to-zero handling.
                Case NSDStrcInfo.NSD_FieldType.Type_Int16
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToInt16("0")
                        Else
                            Obj_Value = Convert.ToInt16(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToInt16(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_Int32
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToInt32("0")
                        Else
                            Obj_Value = Convert.ToInt32(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToInt32(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_Int64
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToInt64("0")
                        Else
                            Obj_Value = Convert.ToInt64(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToInt64(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_UInt16
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToUInt16("0")
                        Else
                            Obj_Value = Convert.ToUInt16(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToUInt16(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_UInt32
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToUInt32("0")
                        Else
                            Obj_Value = Convert.ToUInt32(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToUInt32(ObjVal_Data)
                    End If

                Case NSDStrcInfo.NSD_FieldType.Type_UInt64
                    If TypeOf ObjVal_Data Is String Then
                        If String.IsNullOrEmpty(CStr(ObjVal_Data)) Then
                            Obj_Value = Convert.ToUInt64("0")
                        Else
                            Obj_Value = Convert.ToUInt64(ObjVal_Data)
                        End If
                    Else
                        Obj_Value = Convert.ToUInt64(ObjVal_Data)
                    End If

                ' Pointer-sized kinds are returned unchanged, with no conversion or empty-string
                ' handling.
                Case NSDStrcInfo.NSD_FieldType.Type_Intptr
                    Obj_Value = ObjVal_Data

                Case NSDStrcInfo.NSD_FieldType.Type_UIntptr
                    Obj_Value = ObjVal_Data

            End Select

        Catch ex As Exception
        Finally
            Cls_StrcInfo = Nothing
        End Try

        ' The result is Nothing when classification or conversion threw, or when no Case matched.
        Return Obj_Value

    End Function

    '''=========================================================================
    ''' <summary>
    ''' 各コントロールの変更前の値を保存し、更新ボタンを使用不能にする
    ''' </summary>
    '''=========================================================================
    Private Sub SetTextBoxChangeBeforeValue()

        ' These counters walk the tables (i), the text entries (j) and the check box entries (k).
        Dim i_cnt As Integer        'カウンタ
        Dim j_cnt As Integer
        Dim k_cnt As Integer

        Try

            ' For each table, the current value of every text entry and check box entry is stored
            ' in SetInputCheckObject as its baseline. After all tables, the write button is
            ' disabled. Call this right after the controls have been filled, so the stored values
            ' match what is on screen.
            If Cls_MainCtrlInfo IsNot Nothing Then

                For i_cnt = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length - 1

                    If Cls_MainCtrlInfo.Cls_OneTableInfo(i_cnt) IsNot Nothing Then
                        If Cls_MainCtrlInfo.Cls_OneTableInfo(i_cnt).Cls_TextBox IsNot Nothing Then

                            For j_cnt = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo(i_cnt).Cls_TextBox.Length - 1 Step 1

                                If Cls_MainCtrlInfo.Cls_OneTableInfo(i_cnt).Cls_TextBox(j_cnt) IsNot Nothing Then

                                    With Cls_MainCtrlInfo.Cls_OneTableInfo(i_cnt).Cls_TextBox(j_cnt)
                                        ' The baseline is cleared first, so an entry that has
                                        ' neither a TextBox nor a NumericUpDown keeps Nothing
                                        ' instead of a value from an earlier call.
                                        .SetInputCheckObject = Nothing
                                        If .SetTextBox IsNot Nothing Then
                                            ' Strings are immutable, so the stored reference keeps
                                            ' the old text after the user edits the box.
                                            .SetInputCheckObject = .SetTextBox.Text.Clone()
                                        ElseIf .SetNumericUpDown IsNot Nothing Then
                                            ' A NumericUpDown's Value is a Decimal, so it is
                                            ' stored boxed and later edits do not change the
                                            ' snapshot.
                                            .SetInputCheckObject = .SetNumericUpDown.Value
                                        End If
                                    End With

                                End If

                            Next j_cnt

                            ' Check boxes are handled only for tables whose text-box array exists,
                            ' because this loop sits inside that check.
                            For k_cnt = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo(i_cnt).Cls_CheckBox.Length - 1 Step 1

                                If Cls_MainCtrlInfo.Cls_OneTableInfo(i_cnt).Cls_CheckBox(k_cnt) IsNot Nothing Then


                                    With Cls_MainCtrlInfo.Cls_OneTableInfo(i_cnt).Cls_CheckBox(k_cnt)
                                        .SetInputCheckObject = Nothing
                                        If .SetCheckBox IsNot Nothing Then
                                            .SetInputCheckObject = .SetCheckBox.Checked
                                        End If
                                    End With

                                End If

                            Next

                        End If
                    End If

                Next i_cnt

            End If

            ' 更新ボタンを使用不能に設定する
            SetEnabled_WriteButton(False)


        Catch ex As Exception
        End Try
    End Sub

    '''=========================================================================
    ''' <summary>
    ''' 指定テーブルのデータバッファの内容をコントロールに設定する
    ''' </summary>
    '''=========================================================================
    Private Sub SetAnyCtrlToInitDataBuffer(ByVal IntVal_TableNo As NSDSystemTable.TableNo,
                                           ByRef ClsRef_TableInfo As Object)

        ' The requested table number is matched against Cls_MainCtrlInfo.Int_TableNo, and the
        ' position of the first match is used as the index into Cls_OneTableInfo. For example,
        ' with Int_TableNo = {5, 9}, a request for table 9 gives index 1.
        Dim Table_Cnt As Integer
        Dim Int_Table As NSD_PG_CtrlTableInfo

        Try

            ' Without control info there are no controls to fill, so the method returns.
            If Cls_MainCtrlInfo Is Nothing = True Then Exit Sub

            'テーブルのインデックス取得
            Int_Table = NSD_PG_CtrlTableInfo.Table_Unknown
            ' The loop index is stored in an NSD_PG_CtrlTableInfo variable, and Table_Unknown
            ' stays as the marker when no entry matches.
            For Table_Cnt = 0 To Cls_MainCtrlInfo.Int_TableNo.Length - 1 Step 1
                If Cls_MainCtrlInfo.Int_TableNo(Table_Cnt) = IntVal_TableNo Then
                    Int_Table = Table_Cnt

                    'テーブルＮＯが等しい場合
                    Exit For
                End If
            Next

            '対象テーブルの無い場合
            If Int_Table = NSD_PG_CtrlTableInfo.Table_Unknown Then Exit Sub

            ' The transfer object is given the table number, data style, that table's control
            ' info, the writer and the data file, and then called with the BufferToCtrl style.
            ' ClsRef_TableInfo supplies the values shown in the controls. Using disposes the
            ' object even if the call throws.
            Using Cls_ToBuffer As New NSDClass.NSD_ControlToBuffer_Info

                With Cls_ToBuffer
                    .SetTableNo = Cls_MainCtrlInfo.Int_TableNo(Int_Table)
                    .DataStyleNo = IntCls_DataStyleNo
                    .CtrlInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(Int_Table)
                    .SystemTableWrite = ClsPub_SystemTableWrite
                    .DataFile = ClsPub_DataFile
                    'コントロールの内容をデータバッファにセットする。
                    .SetCtrlToDataBuffer(NSDClass.NSD_PG_SetCtrlBuffStyle.BufferToCtrl, _
                                         ClsRef_TableInfo, 0L)
                End With

            End Using

        Catch ex As Exception
        End Try

    End Sub

    '''=========================================================================
    ''' <summary>
    ''' 読み込みデータ数を表示するラベルを設定する
    ''' </summary>
    '''=========================================================================
    Private Sub SetLbl_MaxDataCount(ByVal Int64_Count As Long)

        ' Setting Maximum to the count limits the record spinner to that count. If the spinner's
        ' current Value is above the new Maximum, NumericUpDown lowers it to the Maximum.
        Try
            'NUD_MAXDATAの設定
            NUD_DispData.Maximum = CDec(Int64_Count)
            ' The count is shown with thousands separators after a slash. For example, 12345 shows
            ' as "/12,345".
            Lbl_MaxDataCount.Text = "/" & Int64_Count.ToString("#,0")
        Catch ex As Exception
        End Try

    End Sub

    '''=========================================================================
    ''' <summary>
    ''' 登録数を表示するラベルを更新する
    ''' </summary>
    '''=========================================================================
    Private Sub SetLbl_WriteMaxDataCount()

        ' The count comes from the data file for Cls_FileInfo, using the USE_UNKNOWN kind. For
        ' example, 1500 records show as "登録数(1,500件)". If the call throws, the label keeps its old
        ' text.
        Try
            Lbl_WriteCount.Text = "登録数(" & _
                        ClsPub_DataFile.GetDataCount(Cls_FileInfo, NSDDataFile.NSD_DATA_USE_KIND.USE_UNKNOWN).ToString("#,0") & _
                        "件)"
        Catch ex As Exception
        End Try

    End Sub

    '''=========================================================================
    ''' <summary>
    ''' 新規or編集を表示するラベルと標題テキスト背景色を更新する
    ''' </summary>
    '''=========================================================================
    Private Sub SetLbl_EditKind()

        Try
            Dim Cls_Number As NSDTextBox
            Cls_Number = Nothing

            ' The number input box is taken from table 0 at the NoInput index, but only when every
            ' link in that chain exists. Otherwise Cls_Number stays Nothing and the box-related
            ' steps below are skipped.
            If Cls_MainCtrlInfo IsNot Nothing _
                AndAlso Cls_MainCtrlInfo.Cls_OneTableInfo(0) IsNot Nothing _
                AndAlso Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput) IsNot Nothing Then

                Cls_Number = Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput)
            End If

            ' An ID of 0 means no record is loaded, which is new mode. In that mode the label
            ' shows red "新規", the change-number menu is disabled and the number box is editable. A
            ' loaded record shows blue "編集", enables the menu and locks the number box.
            If Me.Int64Cls_ReadDataID(0) = 0 Then
                Lbl_EditKind.ForeColor = Color.Red
                Lbl_EditKind.Text = "新規"

                TSMI_ChangeNo.Enabled = False
                If Cls_Number IsNot Nothing Then Cls_Number.SetTextBox.ReadOnly = False
            Else
                Lbl_EditKind.ForeColor = Color.Blue
                Lbl_EditKind.Text = "編集"

                TSMI_ChangeNo.Enabled = True
                If Cls_Number IsNot Nothing Then Cls_Number.SetTextBox.ReadOnly = True

            End If

            'アクティブコントロールが標題以外の場合は背景白にする（枠は薄い黒の太線）
            If Cls_Number IsNot Nothing Then
                ' The box is drawn highlighted only when it is the active control. With no active
                ' control it is drawn as not focused.
                If Me.ActiveControl Is Nothing Then
                    Cls_Number.ChangeColor(False)
                Else
                    Cls_Number.ChangeColor(Me.ActiveControl.Equals(Cls_Number.SetTextBox))
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    '''=========================================================================
    ''' <summary>書き込みボタンを押した時の処理</summary>
    ''' <param name="sender">呼び出し元のオブジェクト情報</param>
    ''' <param name="e">イベント情報</param>
    '''=========================================================================
    Private Sub Btn_Write_Click(sender As System.Object, e As System.EventArgs)

        ' All writing is done by WriteData, and any exception it throws is swallowed here.
        Try
            WriteData()

        Catch ex As Exception
        End Try
    End Sub

    '''=========================================================================
    ''' <summary>検索用テキストボックスのプレビューキーダウン処理</summary>
    ''' <param name="sender">呼び出し元のオブジェクト情報</param>
    ''' <param name="e">キー押下イベント情報</param>
    '''=========================================================================
    Private Sub Txt_SearchTextBox_PreviewKeyDown(sender As System.Object, e As System.Windows.Forms.PreviewKeyDownEventArgs)
        ' This compares the full KeyData, including modifier keys, with the configured help key.
        ' The help list opens only while its button is enabled, so the key has the same
        ' availability as the button.
        Try
            'キーが押されたパターン
            Select Case e.KeyData
                Case ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_HELPList
                    If Btn_HelpList.Enabled = True Then
                        Btn_HelpList_Click_Sub()
                    End If

            End Select
        Catch ex As Exception
        End Try

    End Sub

    '''=========================================================================
    ''' <summary>検索用テキストボックスのキーダウン処理</summary>
    ''' <param name="sender">呼び出し元のオブジェクト情報</param>
    ''' <param name="e">キー押下イベント情報</param>
    '''=========================================================================
    Private Sub Txt_SearchTextBox_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)

        ' These variables hold the positions in the search-box array that the Up, Enter and Down
        ' branches use.
        Dim i_cnt As Integer
        Dim i_Index As Integer
        Dim j_Index As Integer
        Dim k_Index As Integer
        Dim l_Index As Integer
        Dim BlnLoc_Key_Enabled As Boolean
        Dim Int64_ReadDenpyoNo As Long
        Dim Txt_Cnt As Integer

        Try

            'キーが押されたパターン
            Select Case e.KeyCode

                '上に
                Case Keys.PageUp
                    ' PageUp and PageDown move the search-key selection by one and stop at either
                    ' end. For example, with three items and index 2 selected, PageDown does
                    ' nothing.
                    If Cmb_SearchKeyName.SelectedIndex = 0 Then Exit Sub
                    Cmb_SearchKeyName.SelectedIndex -= 1

                '下に
                Case Keys.PageDown
                    If Cmb_SearchKeyName.SelectedIndex >= Cmb_SearchKeyName.Items.Count - 1 Then Exit Sub
                    Cmb_SearchKeyName.SelectedIndex += 1


                Case Keys.Up
                    ' The sending box is found by reference. If it is not in the array, i_Index
                    ' stays -1 and the backward search below does not run.
                    i_Index = -1

                    For j_Index = 0 To Cls_SearchTextBox.Length - 1
                        If Cls_SearchTextBox(j_Index).SetTextBox Is sender Then
                            i_Index = j_Index
                            Exit For
                        End If
                    Next j_Index

                    'トップラインの場合
                    If i_Index = 0 Then Exit Sub

                    '表示されている一つ上のTextBoxを捜す
                    k_Index = -1

                    ' The search walks backwards to the nearest visible box, skipping hidden ones.
                    ' For example, with boxes 0 to 3, box 2 hidden and focus in box 3, focus moves
                    ' to box 1.
                    For l_Index = i_Index - 1 To 0 Step -1
                        If Cls_SearchTextBox(l_Index).SetTextBox.Visible = True Then
                            k_Index = l_Index
                            Exit For
                        End If
                    Next

                    If k_Index <> -1 Then Cls_SearchTextBox(k_Index).SetTextBox.Focus()
                    ' The method exits here, so Up never falls through to the search logic below.
                    Exit Sub

                'リターン時
                Case Keys.Enter, Keys.Down
                    '下か、リターンの場合
                    '次のTextBoxにフォーカスを

                    i_Index = -1
                    ' If the sender is not found, i_Index stays -1 and the forward search starts
                    ' at box 0.
                    For i_cnt = 0 To Cls_SearchTextBox.Length - 1
                        If Cls_SearchTextBox(i_cnt).SetTextBox Is sender Then
                            i_Index = i_cnt
                            Exit For
                        End If
                    Next i_cnt

                    ' j_Index stays -1 only when no box after the sender is visible. In that case
                    ' the key acts as "submit" and runs the search instead of moving focus.
                    j_Index = -1
                    For k_Index = i_Index + 1 To Cls_SearchTextBox.Length - 1
                        If Cls_SearchTextBox(k_Index).SetTextBox.Visible = True Then
                            j_Index = k_Index
                            Exit For
                        End If
                    Next k_Index

                    'Visible状態のコントロールが無い時
                    If j_Index = -1 Then

                        '------------------------------------------------------------------
                        'データの読み込み処理
                        '------------------------------------------------------------------

                        BlnLoc_Key_Enabled = False

                        '読み込むコメントのコメントＮＯを取得する
                        Int64_ReadDenpyoNo = GetSearchDataList()

                        ' A result of 0 from GetSearchDataList means nothing was found, so the
                        ' form is cleared with ClearData(True, False). Any other value is loaded
                        ' through DataReadAndDisp, and its False result is not acted on.
                        If Int64_ReadDenpyoNo = 0 Then
                        Else
                            BlnLoc_Key_Enabled = True
                        End If

                        If BlnLoc_Key_Enabled = True Then
                            If DataReadAndDisp(Int64_ReadDenpyoNo) = False Then
                            End If

                        Else
                            '------------------------------------------------------------------
                            'データが存在しない時の処理
                            '------------------------------------------------------------------
                            ClearData(True, False)

                        End If


                        ' After loading or clearing, focus goes to the first entry in table 0 that
                        ' has an enabled TextBox or NumericUpDown, with the TextBox checked first
                        ' within each entry. For example, if entry 0's TextBox is disabled and
                        ' entry 1's NumericUpDown is enabled, entry 1's NumericUpDown gets focus.
                        For Txt_Cnt = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox.Length - 1 Step 1
                            If Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Txt_Cnt).SetTextBox IsNot Nothing _
                                    AndAlso Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Txt_Cnt).SetTextBox.Enabled = True Then

                                Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Txt_Cnt).SetTextBox.Focus()
                                Exit For

                            ElseIf Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Txt_Cnt).SetNumericUpDown IsNot Nothing _
                                    AndAlso Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Txt_Cnt).SetNumericUpDown.Enabled = True Then

                                Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Txt_Cnt).SetNumericUpDown.Focus()
                                Exit For
                            End If
                        Next

                    Else

                        '見つけた次のテキストボックスにフォーカスする
                        Cls_SearchTextBox(j_Index).SetTextBox.Focus()

                    End If
                ' These modifier, IME, lock and cursor keys, like every key that reaches Case
                ' Else, take no action in this handler.
                Case Keys.RButton Or Keys.MButton Or Keys.Back, Keys.LButton Or Keys.RButton Or Keys.MButton Or Keys.Back,
                     Keys.ShiftKey, Keys.ControlKey, Keys.Menu, Keys.Pause, Keys.Capital, Keys.KanaMode,
                     Keys.RButton Or Keys.MButton Or Keys.ShiftKey, Keys.JunjaMode, Keys.FinalMode, Keys.HanjaMode,
                     Keys.RButton Or Keys.Back Or Keys.ShiftKey, Keys.Escape, Keys.IMEConvert, Keys.IMENonconvert, Keys.IMEAccept, Keys.IMEModeChange,
                     Keys.Space, Keys.End, Keys.Home, Keys.Left, Keys.Right

                Case Else


            End Select

        Catch ex As Exception
        End Try

    End Sub

    '''=========================================================================
    ''' <summary>テキストボックスにフォーカスが発生した時の処理</summary>
    ''' <param name="sender">呼び出し元のオブジェクト情報</param>
    ''' <param name="e">フォーカス発生イベント情報</param>
    '''=========================================================================
    Private Sub TextBox_GotFocus(sender As System.Object, e As System.EventArgs)

        Try
            ' The sender is cast to NSDTextBox for key setup and border highlighting. Any other
            ' sender type throws, so the rest of the handler is skipped.
            Cls_KeyInfo.SetKeyEnabled(CType(sender, NSDTextBox), True, True)
            TextBox_BorderColor(CType(sender, NSDTextBox), True, False)

            'コードのテキストボックスにフォーカスが入った時の処理

            If Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).Equals(sender) = True Then
                ' When the number box gains focus, its current text is saved in
                ' StrCls_NoInputTextBoxGotFocusText, so the value from before editing stays
                ' available to other code in the form.
                StrCls_NoInputTextBoxGotFocusText = Cls_MainCtrlInfo.Cls_OneTableInfo(0).Cls_TextBox(Cls_SpeciallyIndexInfo.IntCls_TextIndex_NoInput).SetTextBox.Text
            End If

            ' In the address and body boxes, the HELP key is enabled in addition to the keys set
            ' above.
            If sender Is Cls_Address_TextBox Then
                'HELPのみファンクションキー対象とする
                Cls_KeyInfo(Cls_FKey.Int_Key_HELPList) = True
            ElseIf sender Is Cls_Text_TextBox Then
                'HELPのみファンクションキー対象とする
                Cls_KeyInfo(Cls_FKey.Int_Key_HELPList) = True
            End If

            ' Delete is reset to False on every focus change. It is turned on only when the code
            ' box gets focus while a record is loaded. For example, on a new record with ID 0 it
            ' stays False even in the code box.
            BlnCls_Delete_Enabled = False
            If sender Is Cls_Code_TextBox Then
                If Int64Cls_ReadDataID(0) = 0 Then Exit Sub

                BlnCls_Delete_Enabled = True
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
