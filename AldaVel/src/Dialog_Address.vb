' Loads a list of names and email addresses from an info file into a list view and lets the user
' add, edit, delete and reorder the entries, rewriting the whole file after each change. FileName
' must be set before the dialog is shown, because the Load handler reads the file through
' SetControl. Each row's Tag holds its record object. WriteData saves those Tag objects in row
' order, so what gets written is the records, not the displayed text. Adding and editing go
' through Dialog_AddressDetails, which is handed this list view and the colour settings. Closing
' releases the parent reference and the info file object.
Imports NSDCtrl

Public Class Dialog_Address

    ''' <summary>
    ''' Declared without a type, so it is an Object; calls made on it, such as Refresh in the Move
    ''' handler, are late-bound.
    ''' </summary>
    Private Cls_ParentForm = Nothing                            '親フォーム
    Private StrCls_FileName As String = Nothing                 'ファイル名
    ''' <summary>
    ''' Created in the Load handler and disposed in FormClosed. SetControl sets its file path and
    ''' the Cryptography flag, and WriteData reuses the same instance to write.
    ''' </summary>
    Private Cls_InfoF As NSDInfoFile = Nothing      'ユーザーファイルにて使用
    ''' <summary>
    ''' RGB packs the channels into an OLE colour integer, and FromOle turns that into a Color. Here
    ''' the channels give a light yellow, and the next line gives pure blue.
    ''' </summary>
    Private Cls_GotFocusColor As System.Drawing.Color = ColorTranslator.FromOle(RGB(255, 255, 128))
    Private Cls_GotFocus_LabelColor As System.Drawing.Color = ColorTranslator.FromOle(RGB(0, 0, 255))
    Private Cls_TextBoxForColor As System.Drawing.Color = Color.Black

    'ダイアログコントロールの座標列挙
    Public Enum NSD_CTRL_XY
        P_Edit_X = 17
        P_Edit_Y = 12
        LV_Address_X = 17
        LV_Address_Y = 43
        LV_Address_Height = 265
        LV_Address_Height2 = 296
    End Enum

    'Eメールアドレスの表示スタイル
    Public Enum NSD_EADDRESS_DISP_STYLE
        STYLE_INPUT = 0
        STYLE_HELP_LIST = 1
    End Enum

    '「OK」ボタンを押した時の処理
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Any exception from closing is swallowed, so a failed close leaves the dialog open with
        ' no message.
        Try
            OK_Button_Click_Sub()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub OK_Button_Click_Sub()
        Try
            ' Setting DialogResult is what makes ShowDialog return OK to the caller.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    '「キャンセル」ボタンを押した時の処理
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            Cancel_Button_Click_Sub()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Cancel_Button_Click_Sub()
        '□■□■ LVを空にすることで親フォームへ値を渡さない。
        ClearLVAddressItem()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '定義ファイル名プロパティ
    Public Property FileName() As String
        Get
            Return StrCls_FileName
        End Get
        Set(ByVal value As String)
            StrCls_FileName = value
        End Set
    End Property

    'テキストボックスフォーカス時背景色プロパティ
    Public Property TxtGotFocusColor() As System.Drawing.Color
        Get
            Return Cls_GotFocusColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Cls_GotFocusColor = value
        End Set
    End Property

    'テキストボックスフォーカス時前景色プロパティ
    Public Property GotFocus_LabelColor() As System.Drawing.Color
        Get
            Return Cls_GotFocus_LabelColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Cls_GotFocus_LabelColor = value
        End Set
    End Property

    'テキストボックス前景色プロパティ
    Public Property TxtForColor() As System.Drawing.Color
        Get
            Return Cls_TextBoxForColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Cls_TextBoxForColor = value
        End Set
    End Property

    '一覧プロパティ
    Public ReadOnly Property EM_LV() As ListView
        Get
            ' Returns the control itself, so the caller sees the live items and their Tag records.
            Return LV_Address
        End Get
    End Property

    '親フォームプロパティ
    Public Property MyParentForm() As Object
        Get
            Return Cls_ParentForm
        End Get
        Set(ByVal value As Object)
            Cls_ParentForm = value
        End Set
    End Property

    '起動時の処理
    Private Sub Dialog_Address_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' A new instance is only needed when none exists. FormClosed sets the field back to
            ' Nothing, so showing the same dialog again creates a fresh one.
            If Cls_InfoF Is Nothing Then
                Cls_InfoF = New NSDInfoFile
            End If
            ' All loading happens here, so FileName has to be set before the form loads.
            SetControl(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Dialog_Address_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Cls_ParentForm IsNot Nothing Then
                ' Drops the reference only; the parent form itself is not closed or disposed.
                Cls_ParentForm = Nothing
            End If

            If Cls_InfoF IsNot Nothing Then
                Cls_InfoF.Dispose()
                Cls_InfoF = Nothing
            End If

        Catch ex As Exception

        End Try
    End Sub


    Private Sub Dialog_Address_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            If Cls_ParentForm IsNot Nothing Then
                ' Repaints the parent on every move of this dialog. If the object has no Refresh
                ' method, the late-bound call throws and the error is swallowed.
                Cls_ParentForm.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region " [Method] "

    '-------------------------------------------------------------------------------
    '　機能：コントロール設定処理
    '　引数：Boolean　BlnVal_Set - True 　：コントロール設定
    '　　　：　　　　　　　　　　- False　：コントロール解放
    '　戻値：
    '-------------------------------------------------------------------------------
    Private Sub SetControl(ByVal BlnVal_Set As Boolean)
        ' Because the constant is True, any True argument takes the loading branch and False
        ' returns at once.
        Const BlnStyle_Edit As Boolean = True   '内容編集画面
        Try
            If BlnVal_Set = False Then
                Exit Sub

            ElseIf BlnVal_Set = BlnStyle_Edit Then

                ' Empties any rows left over from an earlier load before new rows are added.
                ClearLVAddressItem()

                With LV_Address
                    .SetAutoNo = True
                    .DBuffered = True
                    ' Columns are rebuilt on every load, so their order is fixed here: number,
                    ' name, then address.
                    .Columns.Clear()

                    Dim LstCols_1 As ColumnHeader = .Columns.Add("№")
                    Dim LstCols_2 As ColumnHeader = .Columns.Add("名前")
                    Dim LstCols_3 As ColumnHeader = .Columns.Add("メールアドレス")
                    LstCols_1.Width = 40
                    LstCols_2.Width = 200
                    LstCols_3.Width = 250
                    LstCols_1.TextAlign = HorizontalAlignment.Right
                    .ColumnTextAlign(NSDListView.NSD_LV_GETVALUE.LV_COL_VAL, 0, NSDListView.NSD_LVCFMT.LVCFMT_RIGHT)

                End With

                ' The title is set in code, so the designer's text is always replaced.
                Me.Text = "メールアドレス設定"

                'Eメールアドレスリストを取得
                Cls_InfoF.FilePath = StrCls_FileName
                Cls_InfoF.Cryptography = True
                Dim TblList As NSDSystemTable.NSDSTbl_MailAddressList = New NSDSystemTable.NSDSTbl_MailAddressList()
                ' A missing file leaves the list empty without an error. A file that
                ' cannot be read is reported below and the dialog closes, so no edit overwrites it.
                If Cls_InfoF.ReadInfo(TblList, GetType(NSDSystemTable.NSDSTbl_MailAddressList), Nothing) = False AndAlso System.IO.File.Exists(StrCls_FileName) Then
                    Throw New System.IO.IOException(StrCls_FileName)
                End If
                ' A missing file or an empty list leaves the view empty, but the dialog stays open
                ' for adding entries.
                If TblList IsNot Nothing AndAlso TblList.List IsNot Nothing AndAlso TblList.List.Length > 0 Then

                    Dim IntCnt As Integer = Nothing
                    For IntCnt = 0 To TblList.List.Length - 1
                        Dim AddressInfo_ As NSDSystemTable.NSDSTbl_MailAddress = TblList.List(IntCnt)
                        ' Only the two text columns are passed in; the number column comes from
                        ' the auto-number add.
                        Dim StrList(1) As String
                        StrList(0) = AddressInfo_.Str_Name
                        StrList(1) = AddressInfo_.Str_EAddress

                        'オートナンバーありで追加
                        Dim LvItem As ListViewItem = LV_Address.ItemAdd_StartAutoNo(StrList)
                        'Tagにアドレス情報を設定
                        LvItem.Tag = AddressInfo_
                    Next
                End If

                With LV_Address
                    '自動番号リフレッシュ
                    .AutoNoRefresh()
                    'フォーカスセット
                    If .Items.Count > 0 Then
                        ' The first row is selected only when there are rows. Selecting it raises
                        ' SelectedIndexChanged, which sets the button states.
                        .Items(0).Selected = True
                        .Focus()
                    End If
                End With

            End If

        Catch ex As Exception
            ' Any failure during loading, including the IOException thrown above, is shown to the
            ' user, and the dialog then closes with Cancel.
            Call NSDMsgBox("メールアドレスの読込に失敗しました。" & vbCrLf & ex.Message, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sets every Tag to Nothing before clearing the rows. Clear only runs when there are rows, so
    ''' an empty list is left untouched.
    ''' </summary>
    Private Sub ClearLVAddressItem()
        Try
            With LV_Address
                '念のため、すべてのItemsのTagをクリアする
                If .Items.Count > 0 Then
                    Dim IntCnt As Integer = Nothing
                    For IntCnt = 0 To .Items.Count - 1
                        .Items(IntCnt).Tag = Nothing
                    Next
                    .Items.Clear()
                End If

            End With
        Catch ex As Exception

        End Try
    End Sub

#Region "ボタン（「追加」、「削除」）"

    '「新規」ボタンを押した時の処理
    Private Sub Btn_Add_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Add.Click
        Try
            ' Adding does not depend on the selection; the details dialog opens in add style every
            ' time.
            SetOneEmail(Dialog_AddressDetails.NSD_EDIT_STYLE.STYLE_ADD)
        Catch ex As Exception

        End Try
    End Sub

    '「編集」ボタンを押した時の処理
    Private Sub Btn_Edit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Edit.Click
        Try
            ' Without a selection nothing happens. The selected item is not passed; the details
            ' dialog gets the whole list view through EM_LV.
            If LV_Address.SelectedItems IsNot Nothing Then
                If LV_Address.SelectedItems.Count = 0 Then
                    Return
                End If
                '単一アドレスの変更
                SetOneEmail(Dialog_AddressDetails.NSD_EDIT_STYLE.STYLE_EDIT)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both styles hand the details dialog this list view. In edit style nothing here changes the
    ''' list, so WriteData saves whatever state the rows and their Tag records are in after the
    ''' details dialog returns.
    ''' </summary>
    Private Sub SetOneEmail(ByVal IntVal_Style As Dialog_AddressDetails.NSD_EDIT_STYLE)
        Try
            ' Using disposes the details dialog once it has returned, whatever the result.
            Using DiaAddDetails_ As Dialog_AddressDetails = New Dialog_AddressDetails
                With DiaAddDetails_
                    .MyParentForm = Cls_ParentForm
                    .EditStyle = IntVal_Style
                    .EM_LV = LV_Address
                    .TxtGotFocusColor = Cls_GotFocusColor
                    .GotFocus_LabelColor = Cls_GotFocus_LabelColor
                    .TxtForColor = Cls_TextBoxForColor

                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If IntVal_Style = Dialog_AddressDetails.NSD_EDIT_STYLE.STYLE_ADD Then
                            '複数選択の解除
                            If LV_Address.Items.Count <> 0 AndAlso LV_Address.SelectedItems IsNot Nothing AndAlso LV_Address.SelectedItems.Count <> 0 Then
                                ' Clears the old selection so that afterwards only the new row is
                                ' selected.
                                LV_Address.SelectedItems.Clear()
                            End If

                            Dim ItmAddress As ListViewItem = Nothing

                            Dim StrList(1) As String
                            StrList(0) = .AddressInfo.Str_Name
                            StrList(1) = .AddressInfo.Str_EAddress

                            'オートナンバーありで追加
                            ItmAddress = LV_Address.ItemAdd_StartAutoNo(StrList)

                            'Tagにアドレス情報を設定
                            ItmAddress.Tag = .AddressInfo

                            ItmAddress.Selected = True
                            LV_Address.Focus()
                        End If
                        'ファイルへの書き込み
                        WriteData()
                    End If
                End With
            End Using
        Catch ex As Exception

        End Try
    End Sub

    '「削除」ボタンを押した時の処理
    Private Sub Btn_Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Delete.Click
        Try
            With LV_Address
                If .SelectedItems IsNot Nothing Then
                    If .SelectedItems.Count > 0 Then
                        Dim TmpCls_AddressInfo As NSDSystemTable.NSDSTbl_MailAddress = Nothing
                        Dim StrVal_Msg As String = Nothing

                        If .SelectedItems.Count = 1 Then
                            ' With a single selection, the Tag is read as a record so the prompt
                            ' can show its name. This relies on every row having a record in its
                            ' Tag, as rows from loading and adding do.
                            TmpCls_AddressInfo = .SelectedItems(0).Tag
                            StrVal_Msg = "「" & TmpCls_AddressInfo.Str_Name & "」を削除します。"
                        Else
                            StrVal_Msg = "選択している" & .SelectedItems.Count.ToString & "行を削除します。"
                        End If

                        ' Button1 is Yes, so pressing Enter confirms the delete.
                        If NSDMsgBox(StrVal_Msg & vbCrLf & "よろしいですか？", MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = Windows.Forms.DialogResult.Yes Then
                            ' When every row is selected, all rows are cleared at once. Otherwise
                            ' the selected rows are collected first and removed afterwards,
                            ' because removing inside the index loop would shift the indexes it is
                            ' walking.
                            If .SelectedItems.Count = .Items.Count Then
                                '全選択している場合
                                Dim IntCnt As Integer = Nothing
                                For IntCnt = 0 To .Items.Count - 1
                                    .Items(IntCnt).Tag = Nothing
                                Next
                                .Items.Clear()
                            Else
                                Dim LvItem_Values() As ListViewItem = Nothing
                                Dim IntVal_Idx As Integer = 0
                                Dim IntCnt As Integer = Nothing

                                For IntCnt = 0 To .Items.Count - 1
                                    If .Items(IntCnt).Selected = True Then
                                        ' The array grows by one slot for each selected row. For
                                        ' example, with rows A, B, C, D and B and D selected, it
                                        ' ends as [B, D].
                                        ReDim Preserve LvItem_Values(IntVal_Idx)
                                        LvItem_Values(IntVal_Idx) = .Items(IntCnt)
                                        IntVal_Idx += 1
                                        .Items(IntCnt).Tag = Nothing
                                    End If
                                Next

                                ' Removes the collected rows one by one, which leaves the
                                ' unselected rows in their original order.
                                For IntCnt = 0 To LvItem_Values.Length - 1
                                    .Items.Remove(LvItem_Values(IntCnt))

                                    LvItem_Values(IntCnt).Tag = Nothing

                                    LvItem_Values(IntCnt) = Nothing
                                Next
                                LvItem_Values = Nothing

                            End If

                            'ファイルへの書き込み
                            WriteData()

                            '自動番号更新
                            .AutoNoRefresh()
                            'メールアドレス管理ボタンの状態設定
                            Button_Enabled()

                        End If
                    End If
                End If
            End With

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "LVボタン"

    '「上へ」ボタンを押した時の処理
    Private Sub Btn_Up_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Up.Click
        Try
            With LV_Address
                ' The list view control moves the selected rows itself; their Tag records move
                ' with them, so the new order is what gets saved.
                .SelectedItemMoveUpAndDown(NSDListView.NSD_LV_ITEM_MOVE_STYLE.NSD_ITM_UP)
            End With
            ' The file is rewritten even when the move changed nothing.
            WriteData()
        Catch ex As Exception

        End Try
    End Sub

    '「下へ」ボタンを押した時の処理
    Private Sub Btn_Down_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Down.Click
        Try
            With LV_Address
                .SelectedItemMoveUpAndDown(NSDListView.NSD_LV_ITEM_MOVE_STYLE.NSD_ITM_DOWN)
            End With
            ' As with Up, the saved order follows the rows after the move.
            WriteData()
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Edit and Delete are enabled only while at least one row is selected.
    ''' </summary>
    Private Sub Button_Enabled()
        'ボタンのイネーブル制御
        Try
            Dim BlnVal_BtnEnabled As Boolean = False

            With LV_Address

                If .SelectedItems IsNot Nothing AndAlso .SelectedItems.Count > 0 Then
                    BlnVal_BtnEnabled = True
                End If

                Btn_Edit.Enabled = BlnVal_BtnEnabled
                Btn_Delete.Enabled = BlnVal_BtnEnabled

            End With

        Catch ex As Exception

        Finally

        End Try
    End Sub

    Private Sub LV_Address_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV_Address.MouseDoubleClick
        Try
            ' PerformClick raises Click only when the button can be selected, so a double-click
            ' does nothing while Edit is disabled.
            Btn_Edit.PerformClick()
        Catch ex As Exception

        Finally

        End Try
    End Sub

    '項目の選択時の処理
    Private Sub LV_Address_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_Address.SelectedIndexChanged
        Try
            Dim BlnVal_Btn_Up, BlnVal_Btn_Down As Boolean
            BlnVal_Btn_Up = False
            BlnVal_Btn_Down = False

            With LV_Address

                ' Up and Down start enabled, and each is turned off if the selection includes the
                ' first row or the last row. For example, with five rows, selecting rows 0 and 2
                ' disables Up only. Selecting the only row of a one-row list disables both.
                If .SelectedItems IsNot Nothing AndAlso .SelectedItems.Count > 0 Then

                    '上下ボタンのチェック
                    BlnVal_Btn_Up = True
                    BlnVal_Btn_Down = True
                    Dim IntCnt_X As Integer = Nothing
                    '念のため
                    For IntCnt_X = 0 To .SelectedItems.Count - 1
                        '先頭項目を含んでいる場合は上ボタンを非活性にする
                        If .SelectedItems(IntCnt_X).Equals(.Items(0)) Then
                            BlnVal_Btn_Up = False
                        End If
                        '最下行を含んでいる場合は下ボタンを非活性にする
                        If .SelectedItems(IntCnt_X).Equals(.Items(.Items.Count - 1)) Then
                            BlnVal_Btn_Down = False
                        End If
                    Next
                End If
            End With
            Btn_Up.Enabled = BlnVal_Btn_Up
            Btn_Down.Enabled = BlnVal_Btn_Down

            ' The Edit and Delete states are refreshed on every selection change as well.
            Button_Enabled()

        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Saves the whole list after every change. The current file is first copied to the backup and
    ''' then deleted; if the new list then cannot be written, the file is put back from the backup.
    ''' A failure is shown to the user.
    ''' </summary>
    Private Sub WriteData()
        Try
            Using NsdFile As New NSDFile
                Dim StrVal_BakFile As String = Nothing
                '一度書き込んだファイルを削除
                If NsdFile.IsFile(StrCls_FileName) = True Then
                    'バックアップファイル作成
                    StrVal_BakFile = StrCls_FileName & ".BK"
                    System.IO.File.Copy(StrCls_FileName, StrVal_BakFile, True)
                    ' The old file is removed before the new list is written.
                    NsdFile.DeleteFile(StrCls_FileName)
                End If

                ' An empty list leaves no file on disk, only the backup.
                If LV_Address.Items.Count = 0 Then
                    Return
                End If
                Dim TblList As NSDSystemTable.NSDSTbl_MailAddressList = Nothing

                Try
                    TblList = New NSDSystemTable.NSDSTbl_MailAddressList
                    With LV_Address
                        ' ReDim takes the upper bound, so three rows give List(2), which holds
                        ' indexes 0 to 2.
                        ReDim TblList.List(.Items.Count - 1)
                        Dim IntCnt As Integer = Nothing
                        For IntCnt = 0 To .Items.Count - 1
                            ' The Tag records are copied in row order, so reordering the rows
                            ' changes the saved order.
                            TblList.List(IntCnt) = .Items(IntCnt).Tag
                        Next
                    End With

                    'ファイルへの書き込み
                    If Cls_InfoF.WriteInfo(StrCls_FileName, TblList, GetType(NSDSystemTable.NSDSTbl_MailAddressList), Nothing) = False Then
                        ' A False return from WriteInfo is turned into an exception so that the
                        ' restore step below runs.
                        Throw New System.IO.IOException(StrCls_FileName)
                    End If
                Catch ex As Exception
                    '書込に失敗した場合は、バックアップから元のファイルを戻す
                    If StrVal_BakFile IsNot Nothing Then System.IO.File.Copy(StrVal_BakFile, StrCls_FileName, True)
                    ' Rethrows so the outer handler shows the save error.
                    Throw
                Finally
                    ' Clears the array slots and the table, but the record objects themselves are
                    ' still held in the rows' Tags.
                    If TblList IsNot Nothing Then
                        If TblList.List IsNot Nothing Then
                            Dim IntCnt As Integer = Nothing
                            For IntCnt = 0 To TblList.List.Length - 1
                                TblList.List(IntCnt) = Nothing
                            Next
                            TblList.List = Nothing
                        End If
                        TblList = Nothing
                    End If

                End Try
            End Using

        Catch ex As Exception
            ' The list view keeps its changes after a failed save, so what is on screen can differ
            ' from the file.
            Call NSDMsgBox("メールアドレスの保存に失敗しました。" & vbCrLf & ex.Message, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        Finally

        End Try
    End Sub

#End Region

End Class
