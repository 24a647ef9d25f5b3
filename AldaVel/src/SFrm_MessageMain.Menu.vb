' Handles the main form's menu items and buttons: deleting the shown record, ending the program,
' keeping the size menus' check marks in line with saved settings, saving new sizes, opening
' settings dialogs, the log file, help, and the memo and body editors. Delete_ReadData turns five
' display groups red while its confirmation is open and restores their colours in a Finally block.
' After a successful delete it removes the entry from Cls_SearchKeyList and shows the entry that
' now sits at the same position. The size handlers work in a fixed order: ReadProgramIni refreshes
' ClsPub_PgInfo, one field is set from the clicked item's Tag, WriteProgramIni saves it, and then
' fonts are changed or the program restarts. Most handlers wrap their work in Try with an empty
' Catch, so a failure leaves the form as it was and shows no message.
Option Explicit On

Imports NSDCtrl

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

#Region "コントロール・フォームイベント"

#Region "コントロールの値クリアボタンイベント"

    ''' <summary>
    ''' 選択データを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Delete_ReadData()
        ' Element 0 of Int64Cls_ReadDataID holds the ID of the shown record, and zero means
        ' nothing is shown. In that case the method stops with a notice before it builds any
        ' message or touches any colours, so the colour restore in the inner Finally is never
        ' needed on this path.
        Try
            '--------------------------------------------
            '表示データがあるかチェック
            '--------------------------------------------
            If (Me.Int64Cls_ReadDataID(0) = 0) Then
                '削除するデータがない
                NSDMsgBox("削除するデータがありません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, Nothing)
                Me.Refresh()
                Exit Sub
            End If
            '--------------------------------------------

            '--------------------------------------------
            'スケジュールデータ削除メッセージ作成
            '--------------------------------------------
            Dim StrMsg As String
            ' The confirmation shows the code and subject as they currently stand in the text
            ' boxes, not values read back from the data file.
            Dim StrCode As String = Cls_Code_TextBox.SetTextBox.Text
            Dim StrSubject As String = Cls_Subject_TextBox.SetTextBox.Text
            '削除メッセージ作成
            StrMsg = Nothing
            StrMsg = "スケジュール№：" & StrCode
            StrMsg &= vbCrLf
            StrMsg &= "件名：" & StrSubject
            '改行
            StrMsg &= vbCrLf
            'データ削除メッセージ
            StrMsg &= "を削除します。"
            '改行
            StrMsg &= vbCrLf
            '削除確認メッセージ
            StrMsg &= "よろしいですか？"
            '--------------------------------------------

            '--------------------------------------------
            '関係コントロールグループの操作完了
            '--------------------------------------------
            Dim Obj_DispGrp_InfoX() As Object = New Object(4) {}
            '全てActivationを消す
            Dim Cls_DispGrp_Color_Save() As Drawing.Color
            ' New Object(4) gives five elements (indexes 0 to 4). These colour arrays are sized
            ' from it, so index IntCnt in every parallel array refers to the same group.
            ReDim Cls_DispGrp_Color_Save(Obj_DispGrp_InfoX.Length - 1)
            Dim Cls_DispGrp_Color_InBack() As Drawing.Color
            ReDim Cls_DispGrp_Color_InBack(Obj_DispGrp_InfoX.Length - 1)
            ' Each group gets its own ArrayList of NSD_PG_Ctrl_Color_Info entries, one for each
            ' Label or CheckBox turned red. The Finally block walks these lists to put the old
            ' colours back.
            Dim Obj_DispGrp_CtrlColorX() As ArrayList = New ArrayList(4) {}

            ' The inner Try keeps all remaining work under one Finally. The early Exit Sub when
            ' the user answers No, and any exception raised after this point, both still restore
            ' the group and child colours.
            Try
                Dim IntCnt As Integer = 0
                For IntCnt = 0 To Obj_DispGrp_InfoX.Length - 1
                    Select Case IntCnt
                        Case 0
                            Obj_DispGrp_InfoX(IntCnt) = GB_Main
                        Case 1
                            Obj_DispGrp_InfoX(IntCnt) = GB_Deadline
                        Case 2
                            Obj_DispGrp_InfoX(IntCnt) = GB_SenderDay
                        Case 3
                            Obj_DispGrp_InfoX(IntCnt) = P_Day01
                        Case 4
                            Obj_DispGrp_InfoX(IntCnt) = P_Day02
                    End Select
                    ' Only an NSDGroupBox has its GBBackColor and BackColor saved and set to
                    ' red. The restore loop in Finally uses the same type test, so it never writes
                    ' back a colour that was not saved. The elements are typed Object, so these
                    ' members are bound at run time.
                    If (TypeOf Obj_DispGrp_InfoX(IntCnt) Is NSDGroupBox) Then
                        With Obj_DispGrp_InfoX(IntCnt)
                            Cls_DispGrp_Color_InBack(IntCnt) = .GBBackColor
                            .GBBackColor = Color.Red
                            Cls_DispGrp_Color_Save(IntCnt) = .BackColor
                            .BackColor = Color.Red
                        End With
                    End If
                    Obj_DispGrp_CtrlColorX(IntCnt) = New ArrayList
                    Dim IntCnt2 As Integer = 0
                    ' Only the group's direct child controls are scanned. Labels or check boxes
                    ' nested inside a further container inside the group keep their colour.
                    ' Controls is reached late-bound through Object.
                    For IntCnt2 = 0 To Obj_DispGrp_InfoX(IntCnt).Controls.Count - 1
                        Dim B_Flag As Boolean = False
                        If (TypeOf Obj_DispGrp_InfoX(IntCnt).Controls(IntCnt2) Is Label) Then
                            'ラベルコントロール
                            B_Flag = True
                        ElseIf (TypeOf Obj_DispGrp_InfoX(IntCnt).Controls(IntCnt2) Is CheckBox) Then
                            'チェックボックスコントロール
                            B_Flag = True
                        End If

                        If (B_Flag = True) Then
                            '色情報を記録する
                            Dim ObjX As New NSD_PG_Ctrl_Color_Info
                            ObjX.ObjCls_Ctrl = Obj_DispGrp_InfoX(IntCnt).Controls(IntCnt2)
                            ' The current back colour is stored before it is set to red two lines
                            ' below, so the restore writes back the colour the control had before
                            ' this method ran.
                            ObjX.Cls_Color = ObjX.ObjCls_Ctrl.BackColor
                            Obj_DispGrp_CtrlColorX(IntCnt).Add(ObjX)
                            ObjX.ObjCls_Ctrl.BackColor = Color.Red
                        End If
                    Next
                    ' The group is repainted here so the red highlight is already visible while
                    ' the modal confirmation box blocks the form.
                    Obj_DispGrp_InfoX(IntCnt).Refresh()
                Next
                Me.Refresh()

                '--------------------------------------------
                'メッセージ確認
                '--------------------------------------------
                If (NSDMsgBox(StrMsg, MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.No) Then
                    'キャンセル
                    Me.Refresh()
                    ' Leaving here skips the delete, but the outer Finally still runs and undoes
                    ' the red highlight.
                    Exit Sub
                End If
                '--------------------------------------------

                '削除
                Dim LongDataID As Long = Me.Int64Cls_ReadDataID(0)
                ' B_Result stays False unless Delete_DataFile reports True. It then decides both
                ' the icon of the result message and whether the search list is updated.
                Dim B_Result As Boolean = False
                ' The record is deleted from the file identified by Cls_FileInfo.FileNo, using the
                ' ID taken from element 0 of Int64Cls_ReadDataID.
                If (ClsPub_DataFile.Delete_DataFile(Me.Cls_FileInfo.FileNo, LongDataID)) Then
                    '削除しました。
                    StrMsg = "削除しました。"
                    B_Result = True
                Else
                    '削除に失敗しました。
                    StrMsg = "削除に失敗しました。"
                End If
                ' The same message call serves both outcomes. On success it shows an Information
                ' icon, and on failure an Error icon.
                Call NSDMsgBox(StrMsg, MessageBoxButtons.OK, Nothing, If(B_Result, MessageBoxIcon.Information, MessageBoxIcon.Error), MessageBoxDefaultButton.Button1, Nothing)

                ' After a successful delete, the search list decides what is shown next. With no
                ' list, or a list of at most one entry (the deleted one), the ID is reset, the
                ' screen is cleared and the record count label is refreshed from the file.
                ' Otherwise the deleted entry is dropped from the list and a neighbour is shown.
                Me.Refresh()

                '削除に成功
                If (B_Result = True) Then
                    '    -1)削除したコードが検索リストの最後で有る場合
                    '    　表示ボタンを右から左へ移動
                    '    -2)Cls_SearchKeyListから現在表示部分を削除

                    If (Me.Cls_SearchKeyList Is Nothing) Then
                        'データは無い
                        Me.Int64Cls_ReadDataID(0) = Nothing
                        '現データクリア
                        Call ClearData(True, False)
                        '登録データ数
                        SetLbl_MaxDataCount(ClsPub_DataFile.GetDataCount(Me.Cls_FileInfo, NSDDataFile.NSD_DATA_USE_KIND.USE_UNKNOWN))
                    ElseIf (Me.Cls_SearchKeyList.Length <= 1) Then
                        'データは無い
                        Me.Int64Cls_ReadDataID(0) = Nothing
                        '現データクリア
                        Call ClearData(True, False)
                        '登録データ数
                        SetLbl_MaxDataCount(ClsPub_DataFile.GetDataCount(Me.Cls_FileInfo, NSDDataFile.NSD_DATA_USE_KIND.USE_UNKNOWN))
                    Else
                        '-2)Cls_SearchKeyListから現在表示部分を削除
                        'コピー用
                        Dim ClsSearchKeyX() As NSDDataFile.NSD_DATA_SearchKeyInfo = Nothing
                        'ひとつ少なくする
                        ReDim ClsSearchKeyX(Me.Cls_SearchKeyList.Length - 2)
                        ' NUD_DispData is not kept at the shown position, so the shown (deleted)
                        ' entry is found by its record number. Not in the list: nothing is removed.
                        Dim IntDispPos As Integer = Array.FindIndex(Me.Cls_SearchKeyList, Function(ClsKey) ClsKey.Int64_RecodeNo = Me.Int64Cls_ReadDataID(0))
                        ' When the record number is not found, the copy array is widened back to
                        ' the full length so that no entry is dropped.
                        If (IntDispPos < 0) Then ReDim ClsSearchKeyX(Me.Cls_SearchKeyList.Length - 1)
                        Dim IntCntTo As Integer = 0
                        Dim IntCnt3 As Integer = 0
                        ' When the displayed entry was found, the copy array is one shorter and
                        ' exactly that index is skipped.
                        For IntCnt3 = 0 To Me.Cls_SearchKeyList.Length - 1
                            ' IntCntTo advances only for copied entries. Example: with five
                            ' entries and the shown one at index 2, the copy receives old indexes
                            ' 0, 1, 3 and 4 at new indexes 0 to 3. With IntDispPos at -1 nothing
                            ' is skipped.
                            If (Not (IntCnt3 = IntDispPos)) Then
                                ClsSearchKeyX(IntCntTo) = Me.Cls_SearchKeyList(IntCnt3)
                                IntCntTo += 1
                            End If
                        Next
                        ' The deleted record leaves the screen: the entry now at its place is shown.
                        Me.Cls_SearchKeyList = ClsSearchKeyX
                        ' The position is clamped to the new list. Deleting index 2 of five shows
                        ' new index 2 (formerly 3). Deleting index 4 of five gives Min(4, 3) = 3,
                        ' the new last entry. An entry that was not found (-1) becomes Max(0, -1)
                        ' = 0, the first entry.
                        Call Disp_SearchData(NSDClass.NSD_PG_SearchDataNoStyle.Data_First, Math.Max(0, Math.Min(IntDispPos, ClsSearchKeyX.Length - 1)))
                    End If
                End If

            Catch ex As Exception
            Finally
                '--------------------------------------------
                '関係コントロールグループの操作完了
                '--------------------------------------------
                Dim IntCnt As Integer = 0
                ' The restore walks the groups in the same order as the save loop, so each
                ' parallel array index still points at its own group's saved GBBackColor and
                ' BackColor.
                For IntCnt = 0 To Obj_DispGrp_InfoX.Length - 1
                    If (TypeOf Obj_DispGrp_InfoX(IntCnt) Is NSDGroupBox) Then
                        With Obj_DispGrp_InfoX(IntCnt)
                            .GBBackColor = Cls_DispGrp_Color_InBack(IntCnt)
                            .BackColor = Cls_DispGrp_Color_Save(IntCnt)
                        End With
                    End If
                    Dim IntCnt2 As Integer = 0
                    For IntCnt2 = 0 To Obj_DispGrp_CtrlColorX(IntCnt).Count - 1
                        Dim ObjX As NSD_PG_Ctrl_Color_Info = CType(Obj_DispGrp_CtrlColorX(IntCnt)(IntCnt2), NSD_PG_Ctrl_Color_Info)
                        ' Each recorded Label or CheckBox gets back the colour captured before it
                        ' turned red. The references are then cleared so the lists do not keep the
                        ' controls alive.
                        ObjX.ObjCls_Ctrl.BackColor = ObjX.Cls_Color
                        ObjX.Cls_Color = Nothing
                        ObjX.ObjCls_Ctrl = Nothing
                        ObjX = Nothing
                    Next
                    Obj_DispGrp_CtrlColorX(IntCnt).Clear()
                    ' The list is cleared and released. The next call to Delete_ReadData builds
                    ' fresh lists.
                    Obj_DispGrp_CtrlColorX(IntCnt) = Nothing
                    Obj_DispGrp_InfoX(IntCnt).Refresh()
                Next
                ' A final form repaint makes the restored colours visible at once, whether the
                ' delete ran, was cancelled or failed.
                Me.Refresh()
            End Try

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "プログラムを終了するボタン"
    ''' <summary>
    ''' 終了イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_End.Click
        ' Shutdown is left to PgEnd. Any exception it raises is caught and ignored here.
        Try
            '終了処理
            Call PgEnd()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "表示/非表示ボタン"
    ''' <summary>
    ''' 表示/非表示イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_Visible_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_Visible.Click
        ' Re-reading the stored settings on each click keeps the size menus' check marks in line
        ' with the values in ClsPub_PgInfo.
        Try
            '画面情報チェック
            Call SetChecked_TSMI_Visible_Info()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 表示/非表示の、表示に従い、チェック状態を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetChecked_TSMI_Visible_Info()

        Try

            '--------------------------
            '画面サイズ
            '--------------------------
            Dim IntCnt As Integer = 0
            ' There are four flags, but only the first three are read by the display-size items.
            ' The loop sets only the flag whose index equals the integer value of Int_DispSize.
            ' For example, a value of 1 checks only TSMI_Size_Middle. A value of 3 or more checks
            ' no item.
            Dim B_ChkFlag(3) As Boolean

            Dim NSD_DispSizeInfo As NSDClass.NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize
            '初期化
            ReDim B_ChkFlag(3)
            For IntCnt = 0 To B_ChkFlag.Length - 1
                If (CType(NSD_DispSizeInfo, Integer) = IntCnt) Then
                    B_ChkFlag(IntCnt) = True
                End If
            Next
            TSMI_Size_Normal.Checked = B_ChkFlag(0)
            TSMI_Size_Middle.Checked = B_ChkFlag(1)
            TSMI_Size_Large.Checked = B_ChkFlag(2)

            '--------------------------
            '入力文字サイズ
            '--------------------------
            Dim NSD_TextSizeInfo As NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_InputTextSize

            '初期化
            ReDim B_ChkFlag(5)
            ' The ReDim to six flags clears them, one for each input-size item. The integer value
            ' of Int_InputTextSize picks the single True flag. For example, 0 marks item 01 and 5
            ' marks item 06.
            For IntCnt = 0 To B_ChkFlag.Length - 1
                If (CType(NSD_TextSizeInfo, Integer) = IntCnt) Then
                    B_ChkFlag(IntCnt) = True
                End If
            Next
            'サイズの言葉を設定
            TSMI_InputTxtSize_01.Text = "標準"
            ' Items 02 to 06 are labelled with the point size that GetTextFontSize returns for the
            ' current display size and the constants SIZE_01 to SIZE_05. Their captions therefore
            ' change with the display size, while item 01 keeps a fixed label.
            TSMI_InputTxtSize_02.Text = GetTextFontSize(NSD_DispSizeInfo, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_01).ToString & "Point"
            TSMI_InputTxtSize_03.Text = GetTextFontSize(NSD_DispSizeInfo, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_02).ToString & "Point"
            TSMI_InputTxtSize_04.Text = GetTextFontSize(NSD_DispSizeInfo, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_03).ToString & "Point"
            TSMI_InputTxtSize_05.Text = GetTextFontSize(NSD_DispSizeInfo, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_04).ToString & "Point"
            TSMI_InputTxtSize_06.Text = GetTextFontSize(NSD_DispSizeInfo, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_05).ToString & "Point"

            ' At most one of the six items ends up checked. If the stored value is outside 0 to 5,
            ' none is checked.
            TSMI_InputTxtSize_01.Checked = B_ChkFlag(0)
            TSMI_InputTxtSize_02.Checked = B_ChkFlag(1)
            TSMI_InputTxtSize_03.Checked = B_ChkFlag(2)
            TSMI_InputTxtSize_04.Checked = B_ChkFlag(3)
            TSMI_InputTxtSize_05.Checked = B_ChkFlag(4)
            TSMI_InputTxtSize_06.Checked = B_ChkFlag(5)

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "入力文字サイズ変更"
    ''' <summary>
    ''' 入力文字サイズ変更イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_InputTxtSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_InputTxtSize_01.Click, TSMI_InputTxtSize_02.Click, TSMI_InputTxtSize_03.Click, TSMI_InputTxtSize_04.Click, TSMI_InputTxtSize_05.Click, TSMI_InputTxtSize_06.Click
        ' All six size items share this handler. Each item's Tag must convert to
        ' NSD_TEXT_INPUT_TEXT_SIZE. Otherwise the cast throws, nothing is written and the
        ' fonts stay as they were.
        Try
            'プログラム・システム設定を取得する
            Call ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, ClsPub_PgInfo)

            '最新のプログラム設定数値を変更する
            ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_InputTextSize = CType(CType(sender, ToolStripMenuItem).Tag, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE)
            '画面情報をプログラムiniに書き込む
            Call WriteProgramIni(ClsPub_PgInfo, StrPub_ProgramIniFileName, StrPub_SystemIniFileName, True)
            '画面の文字のフォントサイズを変更する
            Call ChangeDispFontSize()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 画面の文字のフォントサイズを変更する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeDispFontSize()
        ' One font size is computed once and shared. The family of each box's current font is
        ' kept, and only the size changes.
        Try
            Dim SngFontSize As Single = GetTextFontSize(NSDClass.NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE.CONTROL_STATE_STYLE_NONE, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.TEXT_INPUT_TEXT_SIZE_NONE)
            ' When no table info exists for IntPrv_MainCtrlInfoNo, the main text boxes are
            ' skipped, but the search boxes below are still updated.
            If (Not (Me.Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo) Is Nothing)) Then
                Dim IntCnt As Integer = 0
                For IntCnt = 0 To Me.Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_TextBox.Length - 1
                    If (Not (Me.Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_TextBox(IntCnt) Is Nothing)) Then
                        With Me.Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_TextBox(IntCnt)
                            ' A box whose SetTextBox is Nothing keeps its font, but its
                            ' InputTextSize is still set to the newly saved value.
                            If (Not (.SetTextBox Is Nothing)) Then
                                .SetInputFont = New System.Drawing.Font(.SetTextBox.Font.FontFamily, SngFontSize)
                            End If
                            .InputTextSize = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_InputTextSize
                        End With
                    End If
                Next
            End If

            '検索条件
            Dim IntCnt2 As Integer = 0
            ' Unlike the loop above, the search boxes are not checked for Nothing. The first
            ' failure is caught by the empty Catch and ends the loop, leaving the remaining boxes
            ' unchanged.
            For IntCnt2 = 0 To Cls_SearchTextBox.Length - 1
                With Cls_SearchTextBox(IntCnt2)
                    .SetInputFont = New System.Drawing.Font(.SetTextBox.Font.FontFamily, SngFontSize)
                    .InputTextSize = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_InputTextSize
                End With
            Next

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "表示色の変更ボタン"
    ''' <summary>
    ''' 表示色ダイアログ表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_DispColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_DispColor.Click
        Try
            ' The dialog's result is not inspected. Using disposes it as soon as it closes.
            Using frmColor As New Dialog_Color
                With frmColor
                    .ShowDialog(Me)
                End With
            End Using
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "画面サイズ変更"
    ''' <summary>
    ''' 画面サイズ変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_Size_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Size_Normal.Click, TSMI_Size_Middle.Click, TSMI_Size_Large.Click
        ' There are two confirmations. A Yes to the first saves the new display size at once. A No
        ' to the second keeps the saved value, which is only applied at the next start.
        Try
            'メッセージする
            If (NSDMsgBox("画面サイズを変更する場合は、プログラムの再起動が必要になります。" & vbCrLf & _
                          "画面サイズを変更します。よろしいですか？", MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.Yes) Then

                'プログラム・システムiniを取得
                ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, ClsPub_PgInfo)
                '最新のプログラム設定数値を変更する
                ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize = CType(CType(sender, ToolStripMenuItem).Tag, NSDClass.NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE)
                '画面情報をプログラムiniに書き込む
                Call WriteProgramIni(ClsPub_PgInfo, StrPub_ProgramIniFileName, StrPub_SystemIniFileName, True)

                ' BlnCls_Restart is set before Application.Restart, which closes the application's
                ' forms and starts a new instance, so the flag is already True while the forms
                ' close.
                If (NSDMsgBox("プログラムを再起動します。" & vbCrLf & _
                              "よろしいですか？", MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.Yes) Then

                    'プログラム終了時再起動を行う
                    BlnCls_Restart = True
                    '再起動
                    Application.Restart()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "ツールメニュー"
    ''' <summary>
    ''' ツール選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_Tool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Tool.Click
        ' The check runs each time the Tools menu is clicked. The log item is enabled only when a
        ' log file name is configured and that file exists at that moment.
        Try
            'ログファイルを開くを使用可・不可にする
            Dim B_Enabled As Boolean = False
            If (Not String.IsNullOrEmpty(ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName)) Then
                Using ClsFile As New NSDFile
                    If (ClsFile.IsFile(ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName)) Then
                        B_Enabled = True
                    End If
                End Using
            End If
            TSMI_OpenLogFile.Enabled = B_Enabled

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "アカウント設定ボタン"
    ''' <summary>
    ''' アカウント設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_Account_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Account.Click
        Try
            ' The account dialog gets this form as its parent, the account file name and three
            ' colours from the system colour settings. Its result is not acted on, and the form is
            ' repainted after it closes.
            Using FrmAccount As New Account
                With FrmAccount
                    .MyParentForm = Me
                    .FileName = GetServerAccountInfoFileName()
                    .TxtGotFocusColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_InputTextBackColor
                    .GotFocus_LabelColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
                    .TxtForColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TextForColor
                    If (.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then

                    End If
                    Me.Refresh()
                End With
            End Using

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "送信者アドレス"
    ''' <summary>
    ''' 送信者アドレス設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_EAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EAddress.Click
        Try
            ' Cls_EmailAddress is held in a field and not wrapped in Using, so the same dialog
            ' instance is shown on every click and is not disposed here. It is shown without an
            ' owner form.
            With Cls_EmailAddress
                If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    'OK
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "ログを開く"
    ''' <summary>
    ''' ログファイルを開く
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_OpenLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_OpenLogFile.Click
        ' The same two checks as in TSMI_Tool_Click are repeated at click time, because the file
        ' can disappear after the menu was opened. Process.Start then opens the file with the
        ' program associated with it.
        Try
            Dim StrLogFile As String = ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName
            If (Not String.IsNullOrEmpty(StrLogFile)) Then
                Using ClsFile As New NSDFile
                    If (ClsFile.IsFile(StrLogFile)) Then
                        System.Diagnostics.Process.Start(StrLogFile)
                    End If
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "オプション"
    ''' <summary>
    ''' オプション画面を表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_Option_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Option.Click
        Try

            ' The dialog result is not used. The Finally repaints the form whether the dialog
            ' closed normally or threw.
            Using FrmOption As New Dialog_Option
                With FrmOption
                    .MyParentForm = Me
                    If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    End If
                End With
            End Using

        Catch ex As Exception
        Finally
            Me.Refresh()
        End Try
    End Sub
#End Region

#Region "専用検索キーの更新"
    ''' <summary>
    ''' 専用検索キーの更新
    ''' ツールメニューイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SearchKeyRefresh_TSMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchKeyRefresh_TSMI.Click
        Try
            ' The key refresh dialog receives no data from this form, and its result is ignored.
            Using FrmDay As New Dialog_KeyRefresh
                With FrmDay
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "帳票№訂正ボタン"
    ''' <summary>
    ''' 変わり帳票№変更機能
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_ChangeNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_ChangeNo.Click
        Try
            Using FrmChangeNo As New Dialog_ChangeNo
                With FrmChangeNo
                    .MyParentForm = Me
                    ' The dialog title is the menu text cut before its accelerator part. For
                    ' example, "Renumber(&R)" becomes "Renumber". If there is no "(&", the cut is
                    ' made at the first "(", and text with neither bracket is used unchanged.
                    Dim StrMenuText1 As String = TSMI_ChangeNo.Text
                    Dim IntNo As Integer = StrMenuText1.IndexOf("(&")
                    If (IntNo = -1) Then
                        IntNo = StrMenuText1.IndexOf("(")
                    End If
                    If (IntNo <> -1) Then
                        StrMenuText1 = StrMenuText1.Substring(0, IntNo)
                    End If
                    .TitleName = StrMenuText1
                    ' The dialog receives both the whole ID array and its first element, the
                    ' record currently shown.
                    .RecodeNoS = Me.Int64Cls_ReadDataID
                    .RecodeNo = Me.Int64Cls_ReadDataID(0)
                    .TableNo = Me.IntCls_MainTableNo
                    Dim ClsDataReadWriteInfo As New NSD_PG_DataReadWriteInfo
                    ' Init_DataReadWriteInfo fills the read/write info, and only its list of table
                    ' file numbers is passed on.
                    Call Me.Init_DataReadWriteInfo(ClsDataReadWriteInfo)
                    .FileNoS = ClsDataReadWriteInfo.Int_TableFileNoList
                    .FileInfo = Me.Cls_FileInfo
                    .ChangeDataStyle = Dialog_ChangeNo.NSD_ChangeDataStyle.Style_OneTableData
                    If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                        '更新しました

                        '再表示する
                        Dim LngDataIdX As Long = Me.Int64Cls_ReadDataID(0)
                        ' After the dialog changes the record, it is read again by the ID in
                        ' element 0 so the screen shows the stored values.
                        Call DataReadAndDisp(LngDataIdX)
                    End If
                End With
            End Using

        Catch ex As Exception
        Finally
            Me.Refresh()
        End Try
    End Sub
#End Region

#Region "ヘルプメニュー選択"
    ''' <summary>
    ''' ヘルプ（Contents)選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_HELP_Contents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_HELP_Contents.Click
        Try
            ' CheckAndSetLastMark makes sure the application path ends in a backslash before the
            ' help page path is appended. A missing file is ignored silently.
            Dim StrFile As String = CheckAndSetLastMark(GetAppPath, "\") & "HELP\HELP.HTM"
            If (System.IO.File.Exists(StrFile) = True) Then
                System.Diagnostics.Process.Start(StrFile)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ヘルプ（ホームページ)選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_HELP_HP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_HELP_HP.Click
        Try
            ' Process.Start on the address string opens it with the system's default handler. A
            ' failure is caught and ignored.
            System.Diagnostics.Process.Start(StrPub_NSD_WebAddress)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ヘルプ(バージョン情報)選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TSMI_HELP_Version_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_HELP_Version.Click
        Try
            ' The About form is shown modally and disposed by Using when it closes.
            Using FrmAbout As New SFrm_About
                Call FrmAbout.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "メモボタン処理"
    ''' <summary>
    ''' メモエリアダイアログを開く
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Btn_Memo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Memo.Click
        Try
            'メモダイアログを開く
            Using FrmMemo As New Dialog_Memo
                With FrmMemo
                    ' The memo control is found by its special index and cast to NSDTextBox.
                    ' If the cast fails, the dialog never opens and no message is shown.
                    Dim NSDTBX As NSDTextBox = CType(Me.Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo).Cls_CtrlList(Cls_SpeciallyIndexInfo.IntCls_TextIndex_Memo), NSDTextBox)
                    ' The memo text is copied into the dialog and written back only on OK, so
                    ' Cancel leaves the memo box unchanged.
                    .MemoText = NSDTBX.SetTextBox.Text
                    If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                        '入力があったので戻す
                        NSDTBX.SetTextBox.Text = .MemoText
                    End If
                End With
            End Using

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "本文ボタン処理"
    ''' <summary>
    ''' 入力補助用フォーム
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Btn_Text_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Text.Click
        Try

            'フォーム表示
            Using FrmMemo As New Dialog_Memo
                With FrmMemo
                    .MyParentForm = Me
                    .Title = "本文"
                    .MemoText = Me.Txt_Text.Text
                    ' On OK the edited body is written to Txt_Text and then passed through
                    ' TextBox_LostFocus_Sub for Cls_Text_TextBox. On Cancel both steps are
                    ' skipped, but the form is still repainted.
                    If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                        Me.Txt_Text.Text = .MemoText
                        Call TextBox_LostFocus_Sub(Cls_Text_TextBox)
                    End If
                    Me.Refresh()
                End With
            End Using
        Catch ex As Exception
        End Try
    End Sub
#End Region

#End Region

End Class
