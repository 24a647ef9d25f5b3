Option Explicit On

''' <summary>
''' Rebuilds the search-key files of the data files from their records (ツール>検索キーの再構築).
''' With AutoRefresh the dialog rebuilds the keys of AutoRefreshFileInfo as soon as it is shown
''' and closes itself; the main form opens it so when the key check failed at start.
''' </summary>
Public Class Dialog_KeyRefresh

    ' **********************************************************************************
    '   概　要  ：検索キーの再構築
    '   備　考  ：
    ' **********************************************************************************

    '自動で再構築するか
    Public Property AutoRefresh As Boolean
    '自動で再構築するファイル情報
    Public Property AutoRefreshFileInfo As NSDDataFile.NSD_DataFileInfo

    '一覧に表示している台帳のファイル情報（CLB_Tableと同じ順）
    Private Cls_FileInfoList As New List(Of NSDDataFile.NSD_DataFileInfo)

    '========================================================================================
    '   [  機能 ]   フォームロード処理
    '   [注意点]   自動の時は指定のファイルだけ、それ以外は登録されている全台帳を表示する
    '========================================================================================
    Private Sub Dialog_KeyRefresh_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Cls_FileInfoList and CLB_Table must keep the same order, because RefreshSearchKey
            ' maps a checked index straight to a list entry.
            Me.Cls_FileInfoList.Clear()
            ' Auto mode lists only the given file, even if it has no SearchInfo. If AutoRefresh is
            ' True but no file info was given, the full list is shown instead.
            If Me.AutoRefresh = True AndAlso Me.AutoRefreshFileInfo IsNot Nothing Then
                Me.Cls_FileInfoList.Add(Me.AutoRefreshFileInfo)
            Else
                ' Each table in use is looked up by its FileNo through ClsPub_DataFile's indexer.
                For Each ClsName As NSDDataFile.NSD_DataFileInfoName In ClsPub_DataFile.UseTableName
                    Dim ClsInfo As NSDDataFile.NSD_DataFileInfo = ClsPub_DataFile(ClsName.FileNo)
                    '検索キーの無いファイルは除く
                    If ClsInfo IsNot Nothing AndAlso ClsInfo.SearchInfo IsNot Nothing Then
                        Me.Cls_FileInfoList.Add(ClsInfo)
                    End If
                Next
            End If
            For Each ClsInfo As NSDDataFile.NSD_DataFileInfo In Me.Cls_FileInfoList
                ' Every item starts checked and sits at the same index as its entry in
                ' Cls_FileInfoList.
                Me.CLB_Table.Items.Add(ClsInfo.Name, True)
            Next

            ' In auto mode the list and both buttons are disabled, so the run can be neither
            ' changed nor cancelled. The Shown handler enables Cancel again only after a failure.
            If Me.AutoRefresh = True Then
                Me.Lbl_Info.Text = "検索キーに異常があります。検索キーを再構築します。"
                Me.CLB_Table.Enabled = False
                Me.OK_Button.Enabled = False
                Me.Cancel_Button.Enabled = False
            End If

            'ウィンドウ表示位置
            Using ClsPosition As New NSDClass.NSD_WindowsStartPosition
                Call ClsPosition.SetPosition(Me, NSDClass.NSD_WindowsStartPosition.NSD_FORM_START_POSITION.POSITION_CENTER)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   フォーム表示後処理
    '   [注意点]   自動の時は表示したら再構築して閉じる
    '========================================================================================
    Private Sub Dialog_KeyRefresh_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' In manual mode nothing happens here; work starts only from the 実行 button.
            If Me.AutoRefresh = False Then Exit Sub
            ' The form is painted before the rebuild, which runs on the UI thread and would
            ' otherwise leave the window unpainted until it finished.
            Me.Refresh()
            If Me.RefreshSearchKey() = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                ' After a failure the dialog stays open with Cancel as the only way out, since OK
                ' and the list stay disabled.
                NSDMsgBox("検索キーの再構築に失敗しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                Me.Cancel_Button.Enabled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   実行ボタンクリック処理
    '   [注意点]
    '========================================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' With nothing checked the rebuild is not started. RefreshSearchKey itself would
            ' report success for an empty selection.
            If Me.CLB_Table.CheckedIndices.Count = 0 Then
                NSDMsgBox("再構築する台帳を選択してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)
                Exit Sub
            End If
            ' On success the dialog closes. On failure it stays open, so the user can change the
            ' selection and run again.
            If Me.RefreshSearchKey() = True Then
                NSDMsgBox("検索キーの再構築が終了しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, Nothing)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                NSDMsgBox("検索キーの再構築に失敗しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   キャンセルボタンクリック処理
    '   [注意点]
    '========================================================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        'フォームを閉じる：キャンセル
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '========================================================================================
    '   [  機能 ]   チェックされている台帳の検索キーを再構築する
    '   [戻値]     True:全て再構築できた
    '   [注意点]
    '========================================================================================
    Private Function RefreshSearchKey() As Boolean
        ' Starts as True. Any failed file sets it to False, but the loop still goes on to the
        ' remaining files.
        RefreshSearchKey = True
        Me.PB_Refresh.Minimum = 0
        ' The maximum is the checked count, and each file adds 1 whether it worked or not. For
        ' example, with 3 files checked the bar runs 0→1→2→3 and ends full even after a failure.
        Me.PB_Refresh.Maximum = Me.CLB_Table.CheckedIndices.Count
        Me.PB_Refresh.Value = 0
        For Each IntIndex As Integer In Me.CLB_Table.CheckedIndices
            ' A checked index in CLB_Table is also the index into Cls_FileInfoList, because Load
            ' added both in the same order.
            Dim ClsInfo As NSDDataFile.NSD_DataFileInfo = Me.Cls_FileInfoList(IntIndex)
            Me.Lbl_State.Text = ClsInfo.Name & "の検索キーを再構築しています。"
            ' The form is repainted so the label names the file now being rebuilt.
            Me.Refresh()
            ' Each file has its own Try, so an exception from one rebuild counts as a failure
            ' without stopping the others.
            Try
                If ClsPub_DataFile.ReCreateSearchKeyFile(ClsInfo) = False Then
                    RefreshSearchKey = False
                End If
            Catch ex As Exception
                RefreshSearchKey = False
            End Try
            Me.PB_Refresh.Value += 1
        Next
        ' The final label reflects whether every checked file succeeded.
        If RefreshSearchKey = True Then
            Me.Lbl_State.Text = "検索キーの再構築が終了しました。"
        Else
            Me.Lbl_State.Text = "検索キーの再構築に失敗しました。"
        End If
    End Function
End Class
