Namespace Global.NSDClass
    ''' <summary>
    ''' コントロールとデータバッファー（テーブルのレコード）の間でデータを転送する
    ''' </summary>
    ''' <remarks>
    ''' The table's input definition (SystemTableWrite, an NSDSystemTableWrite taken late bound)
    ''' gives for each field index its record field name (Str_InsideName), its control kind and,
    ''' through TableCtrlIndex, its position in CtrlInfo.Cls_TextBox or Cls_CheckBox. The field
    ''' is found by that name in the record object. A field with combo box contents
    ''' ("value:text:code|...") shows the value in its control and keeps the code in the record.
    ''' </remarks>
    Public Class NSD_ControlToBuffer_Info
        Implements IDisposable

        ''' <summary>
        ''' Any control kind other than this value is handled as a text box entry.
        ''' </summary>
        Private Const CstInt_Kind_CheckBox As Integer = 1           'NSD_INPUT_CONTROL_KIND.Kind_CheckBox
        ''' <summary>
        ''' These are bit flags, tested with And against Int_Specially_InputStyle, so one item can
        ''' carry several of them.
        ''' </summary>
        Private Const CstInt_Style_SetComboBoxValue As Integer = &H1 'NSD_INPUT_SPECIALLY_STYLE
        Private Const CstInt_Style_CodeNo As Integer = &H10000
        Private Const CstInt_Style_Memo As Integer = &H20000

        ''' <summary>テーブル番号（NSDSystemTable.TableNo）</summary>
        Public Property SetTableNo As Integer
        ''' <summary>入力パターン番号</summary>
        Public Property DataStyleNo As Integer
        ''' <summary>対象テーブルのコントロール</summary>
        Public Property CtrlInfo As Global.NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo
        ''' <summary>入力用テーブル定義（NSDSystemTableWrite）</summary>
        Public Property SystemTableWrite As Object
        ''' <summary>データファイル</summary>
        Public Property DataFile As Global.NSDDataFile
        ''' <summary>リストボタンのイメージ</summary>
        Public Property DropDownComboButtonImage As System.Drawing.Bitmap
        ''' <summary>特定項目のインデックス（InitControl_OneTextBoxItemで設定する）</summary>
        Public Property SpeciallyIndexInfo As NSD_CONTROL_SPECIALLY_INDEX_INFO

        ''' <summary>
        ''' コントロールとバッファーの転送
        ''' </summary>
        ''' <param name="IntVal_Style">BufferToCtrl：レコード→コントロール、CtrlToBuffer：コントロール→レコード、
        ''' ClearCtrl：初期値（Str_InitValue）をレコードに入れてコントロールへ</param>
        ''' <param name="ObjRef_TableInfo">レコード（NSDTbl_*）</param>
        ''' <param name="Int64Val_DataRecodeNo">レコード番号（0は新規）</param>
        ''' <returns>転送できた場合True</returns>
        Public Function SetCtrlToDataBuffer(ByVal IntVal_Style As NSD_PG_SetCtrlBuffStyle, ByRef ObjRef_TableInfo As Object, ByVal Int64Val_DataRecodeNo As Long) As Boolean
            ' Any exception, including one from a late-bound member lookup, ends the transfer and
            ' gives False. Fields handled before the exception keep their new values.
            Try
                If CtrlInfo Is Nothing OrElse SystemTableWrite Is Nothing OrElse ObjRef_TableInfo Is Nothing Then Return False
                ' Both lookups are late bound on Object and are chosen by the table number and the
                ' input pattern number. The entry list and the control index list are read side by
                ' side by field index.
                Dim ObjInput As Object = SystemTableWrite.TableInputInfo(SetTableNo, DataStyleNo)
                Dim ObjIndex As Object = SystemTableWrite.TableCtrlIndex(SetTableNo, DataStyleNo)
                If ObjInput Is Nothing OrElse ObjIndex Is Nothing Then Return False
                ' One NSDStrcInfo instance serves every SetFieldValue call in this transfer.
                Dim Cls_StrcInfo As New NSDStrcInfo
                For IntField As Integer = 0 To ObjInput.Items.Length - 1
                    Dim ObjEntry As Object = ObjInput.Items(IntField)
                    If ObjEntry Is Nothing Then Continue For
                    ' If the definition gives no inside name, the name comes from the table's
                    ' field list at the same index. Fields that have neither name are skipped.
                    Dim StrName As String = ObjEntry.Str_InsideName
                    If String.IsNullOrEmpty(StrName) Then StrName = SystemTableWrite.GetTableFieldName(SetTableNo, IntField)
                    If String.IsNullOrEmpty(StrName) Then Continue For
                    ' GetField with only a name matches public fields, not properties. A name with
                    ' no matching field is skipped without error.
                    Dim Fld As Reflection.FieldInfo = ObjRef_TableInfo.GetType().GetField(StrName)
                    If Fld Is Nothing Then Continue For
                    ' This is the position in Cls_TextBox or Cls_CheckBox. The branches below
                    ' check that it is in range before using it.
                    Dim IntCtrl As Integer = ObjIndex.Items(IntField)
                    Dim StrContents As String = ObjEntry.Str_ComboBoxContents

                    ' 初期値をレコードへ
                    If IntVal_Style = NSD_PG_SetCtrlBuffStyle.ClearCtrl AndAlso String.IsNullOrEmpty(ObjEntry.Str_InitValue) = False Then
                        ' The init value is mapped from value to code before storing. Because
                        ' ClearCtrl then falls into the display branches below, the same value is
                        ' shown in the control.
                        SetFieldValue(Cls_StrcInfo, Fld, ObjRef_TableInfo, GetComboValue(StrContents, ObjEntry.Str_InitValue, 0, 2))
                    End If

                    If CInt(ObjEntry.Int_ControlKind) = CstInt_Kind_CheckBox Then
                        ' A missing array, an out-of-range index or a missing check box skips only
                        ' this field.
                        If CtrlInfo.Cls_CheckBox Is Nothing OrElse IntCtrl < 0 OrElse IntCtrl >= CtrlInfo.Cls_CheckBox.Length Then Continue For
                        Dim ClsCheck As Global.NSDCtrl.NSDCheckBox = CtrlInfo.Cls_CheckBox(IntCtrl)
                        If ClsCheck Is Nothing OrElse ClsCheck.SetCheckBox Is Nothing Then Continue For
                        If IntVal_Style = NSD_PG_SetCtrlBuffStyle.CtrlToBuffer Then
                            SetFieldValue(Cls_StrcInfo, Fld, ObjRef_TableInfo, ClsCheck.SetCheckBox.Checked)
                        Else
                            ' BufferToCtrl and ClearCtrl both reach here and show the record's
                            ' value.
                            ClsCheck.SetCheckBox.Checked = New NSD_CalcInfo().CBoolean(Fld.GetValue(ObjRef_TableInfo))
                        End If
                    Else
                        If CtrlInfo.Cls_TextBox Is Nothing OrElse IntCtrl < 0 OrElse IntCtrl >= CtrlInfo.Cls_TextBox.Length Then Continue For
                        Dim ClsText As Global.NSDCtrl.NSDTextBox = CtrlInfo.Cls_TextBox(IntCtrl)
                        If ClsText Is Nothing Then Continue For
                        If IntVal_Style = NSD_PG_SetCtrlBuffStyle.CtrlToBuffer Then
                            ' The control's value (a combo box index) is mapped to its code. For
                            ' example, with contents "0:A:X|1:B:Y" and SelectedIndex 1, the text
                            ' "1" matches the second item and "Y" is stored.
                            SetFieldValue(Cls_StrcInfo, Fld, ObjRef_TableInfo, GetComboValue(StrContents, GetCtrlText(ClsText), 0, 2))
                        Else
                            ' Here the mapping runs in reverse: a stored "Y" is looked up in part
                            ' 2 and gives "1", which SetCtrlText turns into SelectedIndex 1.
                            SetCtrlText(ClsText, GetComboValue(StrContents, GetFieldText(Fld.GetValue(ObjRef_TableInfo)), 2, 0))
                        End If
                    End If
                Next
                ' True is returned even when some fields were skipped.
                Return True
            Catch ex As Exception
            End Try
            Return False
        End Function

        ''' <summary>
        ''' コンボボックス内容（"値:表示:コード|..."）で、StrVal_Dataと一致する部分IntVal_Fromの項目の部分IntVal_Toを返す
        ''' </summary>
        ''' <returns>内容が無い・一致しない場合はStrVal_Dataのまま</returns>
        Private Function GetComboValue(ByVal StrVal_Contents As String, ByVal StrVal_Data As String, ByVal IntVal_From As Integer, ByVal IntVal_To As Integer) As String
            ' Empty contents or data pass the data through unchanged. A Nothing value from
            ' GetCtrlText also comes back as Nothing.
            If String.IsNullOrEmpty(StrVal_Contents) OrElse String.IsNullOrEmpty(StrVal_Data) Then Return StrVal_Data
            For Each StrItem As String In StrVal_Contents.Split("|"c)
                ' Appending "::" guarantees at least three parts, so indexes 0 to 2 are always
                ' valid. For example, "5" becomes {"5","",""}, and parts beyond the third are
                ' ignored.
                Dim StrPart() As String = (StrItem & "::").Split(":"c)
                ' Both sides are trimmed before comparing, and the first matching item wins.
                If StrPart(IntVal_From).Trim = StrVal_Data.Trim Then Return StrPart(IntVal_To).Trim
            Next
            Return StrVal_Data
        End Function

        ''' <summary>レコードの値の表示文字（日付はyyyy/MM/dd、未設定の日付は空）</summary>
        Private Function GetFieldText(ByVal ObjVal_Value As Object) As String
            If ObjVal_Value Is Nothing Then Return ""
            If TypeOf ObjVal_Value Is Date Then
                Dim DtmValue As Date = DirectCast(ObjVal_Value, Date)
                ' Date.MinValue is treated as an unset date and shows as empty text.
                If DtmValue = Date.MinValue Then Return ""
                Return New Global.NSDCtrl.NSDDate().DateFormat(DtmValue, "yyyy/MM/dd")
            End If
            ' Enums are written as their number, so a value of 2 gives "2" rather than the member
            ' name. This lets the text match combo contents and index parsing.
            If TypeOf ObjVal_Value Is [Enum] Then Return Convert.ToInt64(ObjVal_Value).ToString
            Return ObjVal_Value.ToString
        End Function

        ''' <summary>コントロールの入力値（コンボボックスは選択位置、数値入力は値）</summary>
        Private Function GetCtrlText(ByVal ClsVal_Text As Global.NSDCtrl.NSDTextBox) As String
            With ClsVal_Text
                ' The combo box is checked first. With nothing selected (-1) it falls through to
                ' the text box, then the numeric box, and finally Nothing.
                If .SetComboBox IsNot Nothing AndAlso .SetComboBox.SelectedIndex >= 0 Then Return .SetComboBox.SelectedIndex.ToString
                If .SetTextBox IsNot Nothing Then Return .SetTextBox.Text
                If .SetNumericUpDown IsNot Nothing Then Return .SetNumericUpDown.Value.ToString
            End With
            Return Nothing
        End Function

        ''' <summary>コントロールに値を表示する（コンボボックスは選択位置。同値ラベルはテキストの変更でNSDTextBoxが合わせる）</summary>
        Private Sub SetCtrlText(ByVal ClsVal_Text As Global.NSDCtrl.NSDTextBox, ByVal StrVal_Text As String)
            With ClsVal_Text
                ' Every control present receives the value; these checks are not exclusive of each
                ' other.
                If .SetTextBox IsNot Nothing Then .SetTextBox.Text = StrVal_Text
                Dim DecValue As Decimal
                If .SetNumericUpDown IsNot Nothing AndAlso Decimal.TryParse(StrVal_Text, DecValue) Then
                    ' The value is clamped to the control's range, so 150 with a maximum of 100
                    ' shows 100. Text that is not a number leaves the value unchanged.
                    .SetNumericUpDown.Value = Math.Min(Math.Max(DecValue, .SetNumericUpDown.Minimum), .SetNumericUpDown.Maximum)
                End If
                Dim IntIndex As Integer
                ' Only an integer inside the item range changes the selection. Otherwise the
                ' previous selection stays.
                If .SetComboBox IsNot Nothing AndAlso Integer.TryParse(StrVal_Text, IntIndex) _
                    AndAlso IntIndex >= 0 AndAlso IntIndex < .SetComboBox.Items.Count Then
                    .SetComboBox.SelectedIndex = IntIndex
                End If
            End With
        End Sub

        ''' <summary>値をフィールドの型に変換して設定する（変換できない値は設定しない）</summary>
        Private Sub SetFieldValue(ByVal Cls_StrcInfo As NSDStrcInfo, ByVal Fld As Reflection.FieldInfo, ByVal ObjVal_Record As Object, ByVal ObjVal_Value As Object)
            Try
                ' Nothing becomes an empty string, so string fields get "" and number fields get
                ' 0.
                Dim StrValue As String = If(ObjVal_Value Is Nothing, "", ObjVal_Value.ToString)
                Dim ObjSet As Object
                Select Case Cls_StrcInfo.GetOneFieldType(Fld)
                    Case NSDStrcInfo.NSD_FieldType.Type_Unknown
                        ' Fields whose type is not recognised are left unchanged.
                        Exit Sub
                    Case NSDStrcInfo.NSD_FieldType.Type_String
                        ObjSet = StrValue
                    Case NSDStrcInfo.NSD_FieldType.Type_Boolean
                        ' The Boolean conversion uses the original object, not its text.
                        ObjSet = New NSD_CalcInfo().CBoolean(ObjVal_Value)
                    Case NSDStrcInfo.NSD_FieldType.Type_Date
                        ObjSet = New Global.NSDCtrl.NSDDate().GetDateTime(StrValue.Trim)
                    Case NSDStrcInfo.NSD_FieldType.Type_Char
                        ' A Char field takes the first character only, or ChrW(0) for empty text.
                        ObjSet = If(StrValue.Length = 0, ChrW(0), StrValue(0))
                    Case NSDStrcInfo.NSD_FieldType.Type_Enum
                        ' CLng requires numeric text, so "3" gives enum value 3. Text such as a
                        ' member name throws and leaves the field unchanged.
                        ObjSet = [Enum].ToObject(Fld.FieldType, If(StrValue.Trim.Length = 0, 0L, CLng(StrValue)))
                    Case Else
                        ' 数値：空は0、桁区切りも可
                        Dim DecValue As Decimal = If(StrValue.Trim.Length = 0, 0D, Decimal.Parse(StrValue, Globalization.NumberStyles.Any))
                        ' ChangeType rounds to the nearest integer, ties to even, for integer
                        ' fields (2.5 becomes 2). A value outside the field's range throws, and
                        ' the field keeps its old value.
                        ObjSet = Convert.ChangeType(DecValue, Fld.FieldType)
                End Select
                Fld.SetValue(ObjVal_Record, ObjSet)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' テキストボックス一項目にテーブル定義の入力設定を行う（入力文字種・IME・最大文字数・読取専用・説明文・特定項目）
        ''' </summary>
        ''' <param name="IntVal_TextBoxIndex">Cls_TextBoxのインデックス</param>
        ''' <param name="IntVal_ItemRow">項目番号</param>
        ''' <param name="BlnVal_MustInput">必須入力の項目か（必須の判定は書込み時に定義のInt_NecessaryInputで行うため、ここでは使わない）</param>
        ''' <param name="BlnVal_MultiLine">複数行入力の項目か（複数行かどうかは画面の設計どおりとし、ここでは変えない）</param>
        ''' <param name="IntVal_BaseTextWidth">テキストボックスの幅（0は変更なし）</param>
        Public Function InitControl_OneTextBoxItem(ByVal IntVal_TextBoxIndex As Integer, ByVal IntVal_ItemRow As Integer, ByVal BlnVal_MustInput As Boolean, ByVal BlnVal_MultiLine As Boolean, ByVal IntVal_BaseTextWidth As Integer) As Boolean
            ' Bad indexes or a missing definition throw and return False.
            Try
                ' The item row indexes the definition entries, while IntVal_TextBoxIndex
                ' separately indexes Cls_TextBox.
                Dim ObjEntry As Object = SystemTableWrite.TableInputInfo(SetTableNo, DataStyleNo).Items(IntVal_ItemRow)
                Dim ClsText As Global.NSDCtrl.NSDTextBox = CtrlInfo.Cls_TextBox(IntVal_TextBoxIndex)
                If ObjEntry Is Nothing OrElse ClsText Is Nothing Then Return False
                With ClsText
                    .InputString = CType(CInt(ObjEntry.Txt_InputString), Global.NSDCtrl.NSDTextBox.INPUT_STRING)
                    .InputStyle = CType(CInt(ObjEntry.Int_InputStyle), Global.NSDCtrl.NSDTextBox.NSD_TEXT_INPUT_STYLE)
                    .StyleNo = DataStyleNo
                    ' A message the text box already has is kept, and the definition's explanation
                    ' fills it only when it is empty.
                    If String.IsNullOrEmpty(.InputCustomMsg) Then .InputCustomMsg = ObjEntry.Str_Explanation
                    If .SetTextBox IsNot Nothing Then
                        .SetTextBox.ImeMode = CType(CInt(ObjEntry.Txt_IMEMode), ImeMode)
                        ' A count of 0 or less leaves MaxLength as designed.
                        If CInt(ObjEntry.Int_MaxInputCount) > 0 Then .SetTextBox.MaxLength = CInt(ObjEntry.Int_MaxInputCount)
                        ' This can only turn ReadOnly on, never off.
                        If CBool(ObjEntry.Txt_ReadOnly) Then .SetTextBox.ReadOnly = True
                        If IntVal_BaseTextWidth > 0 Then .SetTextBox.Width = IntVal_BaseTextWidth
                    End If
                End With
                If SpeciallyIndexInfo IsNot Nothing Then
                    ' The number box is looked up in Cls_TextBox, the memo and the combo value box in
                    ' Cls_CtrlList (by field index).
                    Dim IntSpecially As Integer = CInt(ObjEntry.Int_Specially_InputStyle)
                    ' Each call overwrites the stored index, so when several items carry the same
                    ' flag, the last one initialised wins.
                    If (IntSpecially And CstInt_Style_CodeNo) <> 0 Then SpeciallyIndexInfo.IntCls_TextIndex_NoInput = IntVal_TextBoxIndex
                    If (IntSpecially And CstInt_Style_Memo) <> 0 Then SpeciallyIndexInfo.IntCls_TextIndex_Memo = IntVal_ItemRow
                    If (IntSpecially And CstInt_Style_SetComboBoxValue) <> 0 Then SpeciallyIndexInfo.IntCls_CmbValue_TextIndex = IntVal_ItemRow
                End If
                Return True
            Catch ex As Exception
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Only references are dropped. The image, data file and control wrappers are not disposed
        ''' here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            CtrlInfo = Nothing
            SystemTableWrite = Nothing
            DataFile = Nothing
            DropDownComboButtonImage = Nothing
            SpeciallyIndexInfo = Nothing
        End Sub

        ''' <summary>特定項目のインデックス（-1は該当なし）</summary>
        Public Class NSD_CONTROL_SPECIALLY_INDEX_INFO
            ''' <summary>番号入力のテキストボックス（Cls_TextBoxのインデックス）</summary>
            Public IntCls_TextIndex_NoInput As Integer = -1
            ''' <summary>メモ（Cls_CtrlListのインデックス）</summary>
            Public IntCls_TextIndex_Memo As Integer = -1
            ''' <summary>コンボボックス値（Cls_CtrlListのインデックス）</summary>
            Public IntCls_CmbValue_TextIndex As Integer = -1
        End Class
    End Class
End Namespace
