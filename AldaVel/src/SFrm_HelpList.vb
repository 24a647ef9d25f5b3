Option Explicit On

''' <summary>
''' List of the records of one data file (for the schedules "スケジュール一覧"). The rows are the
''' entries of the search key SearchInfoNo for the used kinds of the filter, the columns are the
''' key's display info, and the row colour is the record field DataColorFieldName. Typing in the
''' search box narrows the rows to those whose first column starts with (SetLikeString: contains)
''' the text. OK puts the chosen rows' keys into SearchKeyList; a delete or colour change of the
''' record CallReadID is reported in CallChangeDataStyle.
''' </summary>
Public Class SFrm_HelpList

    ' **********************************************************************************
    '   概　要  ：ヘルプ一覧
    '   備　考  ：
    ' **********************************************************************************

    ''' <summary>一覧の結果（Event_HelpListResult）</summary>
    Public Enum NSD_HELPLIST_RESULT_STYLE
        ''' <summary>
        ''' Raised with Event_HelpListResult by OK_Button_Click after SearchKeyList holds at least
        ''' one key, just before the form closes with DialogResult.OK.
        ''' </summary>
        Style_OK
        ''' <summary>
        ''' Raised by Cancel_Button_Click. The form then closes with DialogResult.Cancel whatever
        ''' the handlers do, because their exceptions are swallowed there.
        ''' </summary>
        Style_Cancel
    End Enum

    ''' <summary>一覧の中で呼び出し元のデータ（CallReadID）に行った変更</summary>
    Public Enum NSD_CALLS_DATACHANGE_STYLE
        ''' <summary>変更なし</summary>
        Style_NoChange
        ''' <summary>データを変更した（色）</summary>
        Style_DataChange
        ''' <summary>データを削除した</summary>
        Style_DataDelete
    End Enum

    ''' <summary>一覧に出す使用区分</summary>
    Public Enum NSD_HELP_USEDKIND_STYLE
        ''' <summary>使用中のみ</summary>
        STYLE_OK
        ''' <summary>使用中と停止中</summary>
        STYLE_OK_STOP
    End Enum

    ''' <summary>使用区分（状態）の選択の表示位置</summary>
    Public Enum NSD_USEDKIND_LABEL_STATE_STYLE
        ''' <summary>右端</summary>
        STATE_RIGHT
    End Enum

    '========================================================
    '   プロパティー
    '========================================================
    '呼び出し元のフォーム
    Public Property MyParentForm As Form
    'タイトル
    Public Property Title As String
    'ファイル情報
    Public Property FileInfo As NSDDataFile.NSD_DataFileInfo
    '検索キー番号
    Public Property SearchInfoNo As Integer
    'リンク元のテーブルNo
    Public Property LinkSourceTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_Unknown
    '使用区分（状態）で絞り込むか
    Public Property UseKind As Boolean
    '使用区分をテキストボックスで表示するか
    Public Property UseKindTextBox As Boolean
    '文字サイズの拡張率
    Public Property FontSizeRate As Single()
    '複数選択
    Public Property MultiSelect As Boolean
    '一覧に出す使用区分
    Public Property UsedKindStyle As NSD_HELP_USEDKIND_STYLE = NSD_HELP_USEDKIND_STYLE.STYLE_OK
    '使用区分の名称（項目名・使用中・停止中）
    Public Property UsedDispName_Title As String
    ''' <summary>
    ''' Shown as the in-use entry of Cmb_UsedKind, and as the usage cell of every row read under a
    ''' kind other than USE_STOP.
    ''' </summary>
    Public Property UsedDispName_Ok As String
    ''' <summary>
    ''' Shown as the stopped entry of Cmb_UsedKind, and as the usage cell of rows read under
    ''' USE_STOP.
    ''' </summary>
    Public Property UsedDispName_STOP As String
    '検索文字を含む行を出す（False：検索文字で始まる行）
    Public Property SetLikeString As Boolean
    '使用区分に「全て」を加える
    Public Property UsedAddAll As Boolean
    '使用区分の選択の表示位置
    Public Property UsedLabelState As NSD_USEDKIND_LABEL_STATE_STYLE
    '検索キーを一覧で変えられる
    Public Property UsedChangeSearch As Boolean
    '入力しながら検索する
    Public Property AutoSearch As Boolean
    '検索キーを変えたら検索し直す
    Public Property AutoSearchChangeSearchKind As Boolean
    '削除・色ボタンを使う
    Public Property SetDeleteButton As Boolean
    ''' <summary>
    ''' Shows Btn_Color at load. Recolouring also needs DataColorFieldName to name a field of the
    ''' record, because SetSelectedDataColor writes the colour into that field.
    ''' </summary>
    Public Property SetColorButton As Boolean
    '行の背景色を付ける
    Public Property SetLineBackColor As Boolean
    '行の色のフィールド名
    Public Property DataColorFieldName As String
    '呼び出し元で表示中のデータID
    Public Property CallReadID As Long
    '選択されたデータの検索キー
    Public Property SearchKeyList As NSDDataFile.NSD_DATA_SearchKeyInfo()
    '呼び出し元のデータに行った変更
    Public Property CallChangeDataStyle As NSD_CALLS_DATACHANGE_STYLE
    '一覧を開いたコントロール
    Public Property Caller As Object

    ''' <summary>テーブルNo（ファイル情報から）</summary>
    Public ReadOnly Property TableNo() As NSDSystemTable.TableNo
        Get
            ' Read from FileInfo on each access, so it follows whatever FileInfo currently holds.
            Return CType(Me.FileInfo.TableNo, NSDSystemTable.TableNo)
        End Get
    End Property

    ''' <summary>OK・キャンセルで閉じた時</summary>
    Public Event Event_HelpListResult(ByVal sender As Object, ByVal e As NSD_HELPLIST_RESULT_STYLE)

    '========================================================
    '   ローカル変数
    '========================================================
    '一覧の１行の情報（ListViewItem.Tag）
    Private Class NSD_HelpRowInfo
        ''' <summary>
        ''' Key of the record behind the row. SetSearchKeyList, DeleteSelectedData and
        ''' SetSelectedDataColor all reach the record through it, using Int64_RecodeNo as the ID.
        ''' </summary>
        Public SearchKey As NSDDataFile.NSD_DATA_SearchKeyInfo
        ''' <summary>
        ''' Text of the record's DataColorFieldName field as read by LoadList. It presets the colour
        ''' dialog and stays Nothing when no colour field is set.
        ''' </summary>
        Public ColorName As String
    End Class

    '読み込んだ全ての行（検索文字で絞り込む前）
    Private Cls_AllItems As New List(Of ListViewItem)
    '使用区分の選択毎の使用区分（Cmb_UsedKindと同じ順）
    Private Cls_UsedKindList As New List(Of NSDDataFile.NSD_DATA_USE_KIND())
    '初期設定中
    Private BlnCls_Init As Boolean = False

    '========================================================================================
    '   [  機能 ]   フォームロード処理
    '   [注意点]
    '========================================================================================
    Private Sub SFrm_HelpList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Blocks the two combo SelectedIndexChanged handlers, which would otherwise call
            ' LoadList while the combos are being filled and Cls_UsedKindList is still incomplete.
            Me.BlnCls_Init = True
            Me.Text = Me.Title
            ' Reset on every load, so a reused form starts with no recorded change and no chosen
            ' keys.
            Me.CallChangeDataStyle = NSD_CALLS_DATACHANGE_STYLE.Style_NoChange
            Me.SearchKeyList = Nothing

            '検索キー
            Me.Cmb_SearchKind.Items.Clear()
            For Each ClsSearch As NSDDataFile.NSD_SEARCH_DATA_NAME_INFO In Me.FileInfo.SearchInfo
                Me.Cmb_SearchKind.Items.Add(ClsSearch.Name)
            Next
            ' A number outside the search keys falls back to the first key. For example,
            ' SearchInfoNo 5 with three search keys becomes 0. LoadList and GetSearchKeyList index
            ' FileInfo by this value.
            If Me.SearchInfoNo < 0 OrElse Me.SearchInfoNo >= Me.Cmb_SearchKind.Items.Count Then Me.SearchInfoNo = 0
            Me.Cmb_SearchKind.SelectedIndex = Me.SearchInfoNo
            Me.Cmb_SearchKind.Enabled = Me.UsedChangeSearch

            '使用区分
            Dim EnmOk() As NSDDataFile.NSD_DATA_USE_KIND = {NSDDataFile.NSD_DATA_USE_KIND.USE_OK}
            Dim EnmStop() As NSDDataFile.NSD_DATA_USE_KIND = {NSDDataFile.NSD_DATA_USE_KIND.USE_STOP}
            ' Without STYLE_OK_STOP the "all" entry is the in-use kind alone, so stopped records
            ' are never listed in that style.
            Dim EnmAll() As NSDDataFile.NSD_DATA_USE_KIND = EnmOk
            If Me.UsedKindStyle = NSD_HELP_USEDKIND_STYLE.STYLE_OK_STOP Then
                EnmAll = New NSDDataFile.NSD_DATA_USE_KIND() {NSDDataFile.NSD_DATA_USE_KIND.USE_OK, NSDDataFile.NSD_DATA_USE_KIND.USE_STOP}
            End If
            Me.Cmb_UsedKind.Items.Clear()
            Me.Cls_UsedKindList.Clear()
            ' Cmb_UsedKind and Cls_UsedKindList are filled in step, so a combo index picks its
            ' kinds directly. With UsedAddAll the three entries map to {OK, STOP}, {OK} and
            ' {STOP}.
            If Me.UseKind = True AndAlso Me.UsedKindStyle = NSD_HELP_USEDKIND_STYLE.STYLE_OK_STOP Then
                If Me.UsedAddAll = True Then
                    Me.Cmb_UsedKind.Items.Add("全て")
                    Me.Cls_UsedKindList.Add(EnmAll)
                End If
                Me.Cmb_UsedKind.Items.Add(Me.UsedDispName_Ok)
                Me.Cls_UsedKindList.Add(EnmOk)
                Me.Cmb_UsedKind.Items.Add(Me.UsedDispName_STOP)
                Me.Cls_UsedKindList.Add(EnmStop)
            Else
                ' With the selector hidden the list holds one entry. LoadList reaches it through
                ' index 0, because the empty combo's SelectedIndex is -1.
                Me.Cls_UsedKindList.Add(EnmAll)
                Me.Lbl_UsedKind.Visible = False
                Me.Cmb_UsedKind.Visible = False
            End If
            Me.Lbl_UsedKind.Text = Me.UsedDispName_Title & "："
            ' Setting the index raises SelectedIndexChanged, but BlnCls_Init is still True, so no
            ' list load happens yet.
            If Me.Cmb_UsedKind.Items.Count > 0 Then Me.Cmb_UsedKind.SelectedIndex = 0

            Me.LV_List.MultiSelect = Me.MultiSelect
            Me.Btn_Delete.Visible = Me.SetDeleteButton
            Me.Btn_Color.Visible = Me.SetColorButton

            ' Cleared before LoadList so that later combo changes reload the list. The Finally
            ' clears it again if a step above throws.
            Me.BlnCls_Init = False
            ' The list is built once, after every combo and option is set, because LoadList reads
            ' both combo selections and the filter settings.
            Call Me.LoadList()
            Me.ActiveControl = Me.Txt_Search

            'ウィンドウ表示位置
            Using ClsPosition As New NSDClass.NSD_WindowsStartPosition
                ' Positioning comes after the list is loaded. Any exception in Load is swallowed,
                ' leaving the form in whatever state it had reached.
                Call ClsPosition.SetPosition(Me, NSDClass.NSD_WindowsStartPosition.NSD_FORM_START_POSITION.POSITION_CENTER)
            End Using
        Catch ex As Exception
        Finally
            Me.BlnCls_Init = False
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   一覧を読み込む（列・行）
    '   [注意点]   列は検索キーの表示情報で、ヘルプ一覧に出す項目のみ
    '========================================================================================
    Private Sub LoadList()
        ' ClsDisp is the display info of the current search key. Its arrays FieldNames,
        ' DispListStyle, DispNames, Width and DispDataInfo are read with the same index.
        Dim ClsDisp As NSDDataFile.NSD_SEARCH_DATA_DISPLAY_NAME_INFO = Me.FileInfo.SearchHelpDispInfo(Me.SearchInfoNo)
        Dim IntFields As New List(Of Integer)

        '列
        Me.LV_List.Columns.Clear()
        For IntCnt As Integer = 0 To ClsDisp.FieldNames.Length - 1
            ' Only fields whose DispListStyle has the Style_HelpList bit become columns. IntFields
            ' keeps their indexes, so each row's cells line up with the columns.
            If (ClsDisp.DispListStyle(IntCnt) And NSDSystemTable.NSDSearch_ItemName.NSDDispListStyle.Style_HelpList) <> 0 Then
                Me.LV_List.Columns.Add(ClsDisp.DispNames(IntCnt), ClsDisp.Width(IntCnt))
                IntFields.Add(IntCnt)
            End If
        Next
        ' The usage column is added whenever stopped records can be listed, even when the usage
        ' selector itself is hidden.
        Dim BlnUsedColumn As Boolean = (Me.UsedKindStyle = NSD_HELP_USEDKIND_STYLE.STYLE_OK_STOP)
        If BlnUsedColumn = True Then Me.LV_List.Columns.Add(Me.UsedDispName_Title, 60)

        '行
        Me.Cls_AllItems.Clear()
        ' Math.Max turns the -1 of a hidden, empty combo into 0, which is the single entry Load
        ' added for that case.
        Dim IntUsedIndex As Integer = Math.Max(Me.Cmb_UsedKind.SelectedIndex, 0)
        Using ClsColor As New NSDHtmlColor
            For Each EnmKind As NSDDataFile.NSD_DATA_USE_KIND In Me.Cls_UsedKindList(IntUsedIndex)
                Dim ClsKeys() As NSDDataFile.NSD_DATA_SearchKeyInfo = Me.GetSearchKeyList(EnmKind)
                ' A kind with no keys, or whose key search failed, adds no rows and does not stop
                ' the other kinds.
                If ClsKeys Is Nothing Then Continue For
                For Each ClsKey As NSDDataFile.NSD_DATA_SearchKeyInfo In ClsKeys
                    Dim ObjData As Object = Nothing
                    Dim IntChangeCount As Integer = 0
                    Dim LngChangeNo() As Long = Nothing
                    ' A record that cannot be read is left out of the list rather than shown
                    ' empty.
                    If ClsPub_DataFile.Read_DataFile(ObjData, IntChangeCount, Me.FileInfo.FileNo, ClsKey.Int64_RecodeNo, LngChangeNo) = False Then Continue For

                    Dim ClsItem As ListViewItem = Nothing
                    For Each IntField As Integer In IntFields
                        Dim StrText As String = GetFieldText(ObjData, ClsDisp.FieldNames(IntField), ClsDisp.DispDataInfo(IntField))
                        ' The first displayed field becomes the item text, which SetFilter
                        ' compares with the search text. The other fields become subitems in
                        ' column order.
                        If ClsItem Is Nothing Then ClsItem = New ListViewItem(StrText) Else ClsItem.SubItems.Add(StrText)
                    Next
                    ' With no Style_HelpList field the row still gets an empty first cell, so such
                    ' rows match only an empty search.
                    If ClsItem Is Nothing Then ClsItem = New ListViewItem("")
                    If BlnUsedColumn = True Then
                        ' The usage cell is decided by the kind the key was found under, not by a
                        ' field of the record.
                        ClsItem.SubItems.Add(If(EnmKind = NSDDataFile.NSD_DATA_USE_KIND.USE_STOP, Me.UsedDispName_STOP, Me.UsedDispName_Ok))
                    End If

                    Dim ClsRow As New NSD_HelpRowInfo
                    ClsRow.SearchKey = ClsKey
                    If String.IsNullOrEmpty(Me.DataColorFieldName) = False Then
                        ClsRow.ColorName = GetFieldText(ObjData, Me.DataColorFieldName, Nothing)
                        '行の背景色
                        If Me.SetLineBackColor = True AndAlso String.IsNullOrEmpty(ClsRow.ColorName) = False Then
                            ClsItem.BackColor = ClsColor.GetColor(ClsRow.ColorName)
                        End If
                    End If
                    ' The tag ties the row to its key. Every handler that acts on selected rows
                    ' casts the tag back to NSD_HelpRowInfo.
                    ClsItem.Tag = ClsRow
                    Me.Cls_AllItems.Add(ClsItem)
                Next
            Next
        End Using

        ' All rows are kept in Cls_AllItems and only then filtered, so a later change of the
        ' search text needs no new read.
        Call Me.SetFilter()
    End Sub

    '========================================================================================
    '   [  機能 ]   使用区分の検索キーを全て取得する
    '   [注意点]   検索キーは「使用区分(2桁)＋値」なので、使用区分の範囲で取得する
    '========================================================================================
    Private Function GetSearchKeyList(ByVal EnmVal_UseKind As NSDDataFile.NSD_DATA_USE_KIND) As NSDDataFile.NSD_DATA_SearchKeyInfo()
        ' Returns Nothing when the key search fails, and LoadList then skips that kind.
        GetSearchKeyList = Nothing
        Dim ClsSearch As NSDDataFile.NSD_SEARCH_DATA_NAME_INFO = Me.FileInfo.SearchInfo(Me.SearchInfoNo)
        '範囲 例) 使用区分10の時 "10"～"11"
        Dim ClsArg As NSDDataFile.NSD_SEARCH_ARGUMENT_INFO = ClsPub_DataFile.GetArgumentInfo(Me.FileInfo, Me.SearchInfoNo, 0, CInt(EnmVal_UseKind).ToString("00"), ClsSearch, (CInt(EnmVal_UseKind) + 1).ToString("00"), -1)
        Dim ClsList() As NSDDataFile.NSD_DATA_SearchKeyInfo = Nothing
        ' The keys are kept in the order this search returns them, and LoadList adds rows in that
        ' order.
        If ClsPub_DataFile.GetInputSearchKeyData(ClsArg, {NSDDataFile.NSD_SEARCH_GET_STYLE.GET_GT_EQUAL}, ClsSearch, Me.SearchInfoNo, ClsList, 0, NSDDataFile.NSD_SEARCH_GET_STYLE_LARGE_SMALL.STYLE_SMALL, False) = True Then
            GetSearchKeyList = ClsList
        End If
    End Function

    '========================================================================================
    '   [  機能 ]   データの項目の表示文字
    '   [注意点]   値の表示変換情報があれば名称にする
    '========================================================================================
    Private Shared Function GetFieldText(ByVal ObjVal_Data As Object, ByVal StrVal_FieldName As String, ByVal ObjVal_DispInfo As Object) As String
        ' Fields are looked up by name at run time, so a name that matches no public field of the
        ' record yields an empty cell instead of an error.
        Dim ClsField As Reflection.FieldInfo = ObjVal_Data.GetType().GetField(StrVal_FieldName)
        If ClsField Is Nothing Then Return ""
        Dim ObjValue As Object = ClsField.GetValue(ObjVal_Data)
        If ObjValue Is Nothing Then Return ""
        If TypeOf ObjValue Is Date Then
            ' Date.MinValue counts as no date and shows empty. Other dates show as year/month/day
            ' with zero-padded month and day.
            If CDate(ObjValue) = Date.MinValue Then Return ""
            Return CDate(ObjValue).ToString("yyyy/MM/dd")
        End If
        Dim StrValue As String = ObjValue.ToString
        ' The display info arrives as Object and may be of another type or Nothing. In that case,
        ' as for the colour field, the raw text is returned.
        Dim ClsInfo As NSDSystemTable.NSDSearch_ItemName_DispDataInfo = TryCast(ObjVal_DispInfo, NSDSystemTable.NSDSearch_ItemName_DispDataInfo)
        If ClsInfo IsNot Nothing AndAlso ClsInfo.DataValue IsNot Nothing Then
            ' The value text must equal a DataValue entry exactly. For a stored 1, the text "1" is
            ' looked up and the name at the same index of DispValueName is shown; with no match
            ' the raw text is returned.
            Dim IntIndex As Integer = Array.IndexOf(ClsInfo.DataValue, StrValue)
            If IntIndex >= 0 Then Return ClsInfo.DispValueName(IntIndex)
        End If
        Return StrValue
    End Function

    '========================================================================================
    '   [  機能 ]   検索文字で行を絞り込む
    '   [注意点]   先頭の列（検索キーの項目）で比べる
    '========================================================================================
    Private Sub SetFilter()
        ' Trimmed, so a search of only spaces lists every row.
        Dim StrSearch As String = Me.Txt_Search.Text.Trim
        Me.LV_List.BeginUpdate()
        ' Items are cleared before being re-added from Cls_AllItems, because a ListViewItem can
        ' belong to only one list at a time.
        Me.LV_List.Items.Clear()
        For Each ClsItem As ListViewItem In Me.Cls_AllItems
            ' Both matching modes ignore case under the current culture. For example, "ab" keeps
            ' "Abc" in either mode but keeps "xAb" only with SetLikeString.
            Dim BlnAdd As Boolean = (StrSearch.Length = 0)
            If BlnAdd = False Then
                If Me.SetLikeString = True Then
                    BlnAdd = (ClsItem.Text.IndexOf(StrSearch, StringComparison.CurrentCultureIgnoreCase) >= 0)
                Else
                    BlnAdd = ClsItem.Text.StartsWith(StrSearch, StringComparison.CurrentCultureIgnoreCase)
                End If
            End If
            If BlnAdd = True Then Me.LV_List.Items.Add(ClsItem)
        Next
        ' The first remaining row is selected so OK or a keyboard move works without a click. With
        ' no rows nothing is selected, and OK then reports no selection.
        If Me.LV_List.Items.Count > 0 Then Me.LV_List.Items(0).Selected = True
        Me.LV_List.EndUpdate()
        ' Shows the filtered row count with thousands separators, for example 1234 rows as
        ' "1,234件".
        Me.Lbl_Count.Text = Me.LV_List.Items.Count.ToString("#,0") & "件"
    End Sub

    '========================================================================================
    '   [  機能 ]   検索キーの変更
    '   [注意点]
    '========================================================================================
    Private Sub Cmb_SearchKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_SearchKind.SelectedIndexChanged
        Try
            ' Selecting the index during Load raises this event; the flag keeps it from reading
            ' FileInfo before setup is done.
            If Me.BlnCls_Init = True Then Exit Sub
            ' Stored first because LoadList and GetSearchKeyList both read SearchInfoNo, and OK
            ' later returns keys of this search key.
            Me.SearchInfoNo = Me.Cmb_SearchKind.SelectedIndex
            ' Clearing the box raises TextChanged, which may filter the old rows first. LoadList
            ' then rebuilds the rows and filters again.
            If Me.AutoSearchChangeSearchKind = False Then Me.Txt_Search.Clear()
            Call Me.LoadList()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   使用区分の変更
    '   [注意点]
    '========================================================================================
    Private Sub Cmb_UsedKind_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_UsedKind.SelectedIndexChanged
        Try
            If Me.BlnCls_Init = True Then Exit Sub
            ' A different usage choice means different key ranges, so the rows are read again
            ' rather than just refiltered.
            Call Me.LoadList()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   入力しながら検索
    '   [注意点]
    '========================================================================================
    Private Sub Txt_Search_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Search.TextChanged
        Try
            ' Without AutoSearch the filter is applied only from OK_Button_Click, while the search
            ' box has focus.
            If Me.AutoSearch = True Then Call Me.SetFilter()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   検索文字の入力でのキー操作（↓：一覧へ）
    '   [注意点]
    '========================================================================================
    Private Sub Txt_Search_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt_Search.KeyDown
        Try
            ' Down moves focus to the list, where SetFilter has already selected the first row.
            If e.KeyCode = Keys.Down Then Me.LV_List.Focus()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   OKボタン・行のダブルクリック
    '   [注意点]
    '========================================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click, LV_List.DoubleClick
        Try
            '入力しながら検索しない時は、検索文字でのEnterで検索する
            If Me.AutoSearch = False AndAlso Me.ActiveControl Is Me.Txt_Search AndAlso sender Is Me.OK_Button Then
                Call Me.SetFilter()
                Me.LV_List.Focus()
                Exit Sub
            End If
            ' With no row selected, no event is raised and the form stays open; SearchKeyList is
            ' then an empty array.
            If Me.SetSearchKeyList() = False Then
                NSDMsgBox("データを選択してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)
                Exit Sub
            End If
            ' Raised before closing, so handlers can read SearchKeyList and CallChangeDataStyle
            ' while the form is still open.
            RaiseEvent Event_HelpListResult(Me, NSD_HELPLIST_RESULT_STYLE.Style_OK)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   選択されている行の検索キーをSearchKeyListにセット
    '   [戻値]     True:１行以上選択されている
    '   [注意点]
    '========================================================================================
    Private Function SetSearchKeyList() As Boolean
        Dim ClsKeys As New List(Of NSDDataFile.NSD_DATA_SearchKeyInfo)
        ' Keys are taken in SelectedItems order. Only rows visible under the current filter can be
        ' selected.
        For Each ClsItem As ListViewItem In Me.LV_List.SelectedItems
            ClsKeys.Add(CType(ClsItem.Tag, NSD_HelpRowInfo).SearchKey)
        Next
        ' Always an array, empty when nothing is selected, and it replaces the Nothing set in
        ' Load.
        Me.SearchKeyList = ClsKeys.ToArray()
        Return ClsKeys.Count > 0
    End Function

    '========================================================================================
    '   [  機能 ]   キャンセルボタン
    '   [注意点]
    '========================================================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            ' Exceptions from the event handlers are swallowed here, so the dialog still closes as
            ' cancelled.
            RaiseEvent Event_HelpListResult(Me, NSD_HELPLIST_RESULT_STYLE.Style_Cancel)
        Catch ex As Exception
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '========================================================================================
    '   [  機能 ]   削除ボタン
    '   [注意点]
    '========================================================================================
    Private Sub Btn_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Delete.Click
        Try
            If Me.LV_List.SelectedItems.Count = 0 Then
                NSDMsgBox("削除するデータを選択してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)
                Exit Sub
            End If
            ' The count is shown in the question, and the default button is the second one, No.
            If NSDMsgBox("選択されている" & Me.LV_List.SelectedItems.Count & "件のデータを削除します。よろしいですか？", MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, Nothing) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub
            ' A partial failure still reloads the list inside DeleteSelectedData, so the deleted
            ' rows disappear before the message appears.
            If Me.DeleteSelectedData() = False Then
                NSDMsgBox("削除に失敗しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   選択されている行のデータを削除する
    '   [戻値]     True:全て削除できた
    '   [注意点]
    '========================================================================================
    Friend Function DeleteSelectedData() As Boolean
        DeleteSelectedData = True
        ' Each selected record is deleted in turn. A failure marks the result False but does not
        ' stop the rest.
        For Each ClsItem As ListViewItem In Me.LV_List.SelectedItems
            Dim LngID As Long = CType(ClsItem.Tag, NSD_HelpRowInfo).SearchKey.Int64_RecodeNo
            If ClsPub_DataFile.Delete_DataFile(Me.FileInfo.FileNo, LngID) = False Then
                DeleteSelectedData = False
            ElseIf LngID = Me.CallReadID Then
                Me.CallChangeDataStyle = NSD_CALLS_DATACHANGE_STYLE.Style_DataDelete
            End If
        Next
        ' Reloading drops the deleted rows and reapplies the current filter, after which the
        ' selection moves to the first row.
        Call Me.LoadList()
    End Function

    '========================================================================================
    '   [  機能 ]   色ボタン
    '   [注意点]
    '========================================================================================
    Private Sub Btn_Color_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Color.Click
        Try
            If Me.LV_List.SelectedItems.Count = 0 Then
                NSDMsgBox("色を設定するデータを選択してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)
                Exit Sub
            End If
            Using FrmColor As New Dialog_HelpListColor
                ' The dialog starts with the first selected row's colour, but the chosen colour is
                ' applied to every selected row.
                FrmColor.SelectStrColor = CType(Me.LV_List.SelectedItems(0).Tag, NSD_HelpRowInfo).ColorName
                If FrmColor.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                If Me.SetSelectedDataColor(FrmColor.SelectStrColor) = False Then
                    NSDMsgBox("色の設定に失敗しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                End If
            End Using
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   選択されている行のデータの色を変えて書き込む
    '   [戻値]     True:全て書き込めた
    '   [注意点]
    '========================================================================================
    Private Function SetSelectedDataColor(ByVal StrVal_Color As String) As Boolean
        SetSelectedDataColor = True
        For Each ClsItem As ListViewItem In Me.LV_List.SelectedItems
            ' Single-element arrays are used because Write_DataFile takes arrays of records,
            ' change counts, file numbers and IDs.
            Dim LngIDs() As Long = {CType(ClsItem.Tag, NSD_HelpRowInfo).SearchKey.Int64_RecodeNo}
            Dim ObjDatas(0) As Object
            Dim IntChangeCounts(0) As Integer
            Dim LngChangeNo() As Long = Nothing
            ' Each record is read again before writing, so only the colour field differs. The
            ' change count read with it is passed back with the write.
            Dim BlnResult As Boolean = ClsPub_DataFile.Read_DataFile(ObjDatas(0), IntChangeCounts(0), Me.FileInfo.FileNo, LngIDs(0), LngChangeNo)
            If BlnResult = True Then
                ' The colour is set by field name through reflection, so DataColorFieldName must
                ' name a String field of the record type.
                ObjDatas(0).GetType().GetField(Me.DataColorFieldName).SetValue(ObjDatas(0), StrVal_Color)
                BlnResult = ClsPub_DataFile.Write_DataFile(ObjDatas, IntChangeCounts, {Me.FileInfo.FileNo}, LngIDs, Nothing)
            End If
            If BlnResult = False Then
                SetSelectedDataColor = False
            ElseIf LngIDs(0) = Me.CallReadID AndAlso Me.CallChangeDataStyle <> NSD_CALLS_DATACHANGE_STYLE.Style_DataDelete Then
                Me.CallChangeDataStyle = NSD_CALLS_DATACHANGE_STYLE.Style_DataChange
            End If
        Next
        ' Reloading shows the new background colours and refreshes each row's ColorName.
        Call Me.LoadList()
    End Function
End Class
