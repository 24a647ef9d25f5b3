' Prepares the form for the table named by Tbl_MessageInfo when it loads, and handles its move,
' resize, paint and closing events. When BlnCls_CallDenpyouInput is False, the load also reads the
' command line, initialises system and program info, checks the data folder, seeds a default mail
' account file and sets up the data files. In both modes it then loads the table's file info,
' finds the table number, builds the function-key bar, search key combo and search text boxes,
' scales the controls and restores the last search key. The helpers depend on call order:
' SetSearchKeyName reads Cls_FileInfo, which must already be loaded, and it creates
' Cls_SearchTextBox, which RestTextStdFont later resets. BlnCls_Restart links the two handlers: a
' load that sets it closes the form without the exit confirmation.
Imports AldaVel.NSDSystemTable
Imports NSDDataFile
Imports NSDSearchDataInfo

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

#Region "データを定義"
    '自分のテーブルとテーブル名リスト

    '呼び出し検索データのファイル情報
    '各項目の情報
    'メインジャンプ元のカラムNoをバッファーに保存

    '入力項目共通情報管理クラス

    '項目情報で表すクラス

    'キー情報で表すクラス
    'システムで繰り返し使うキー

    '項目説明ラベルのコントロール管理クラス

    ''各テキストボックスのコントロール

    '検索キー情報

    '表示srコントロールのフォント調整バッファー
    '検索もとのコード値を読み込む数（ＭＡＸ数）
    ''[検索名称]コントロールに設定している情報（検索選択画面を呼び出す為に情報）

    '項目情報のバッファー

    '入金入力の呼び出しによる起動かを保存

    '再起動フラグ
    ' プログラムは終了するが、設定は保存しない。（再起動時に使用）

    '1度だけロックするフラグ
    '起動中のフラグ（起動中・起動完了(true)）
    '初期データセットしたかのフラグ（初期データをセットしない・初期データをセットした(true)）

    '初期データ
    '初期データを設定するテーブルNo

    'データを登録して再設定ボタンを一時不活性にするリスト（暫定）

    '中央で作成しているデータの読み込み可能・書込み可能などのデータ
    '検索キーのデータをリフレッシュするかフラグ

#End Region


#Region "起動時初期処理"


    Private Sub SFrm_Main_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Any exception ends the rest of the load with an error message. Finally still resumes
        ' layout, including after Exit Sub.
        Try
            ' Paired with ResumeLayout in Finally, so the many control and size changes below
            ' cause one layout pass at the end.
            Me.SuspendLayout()
            ' Program-wide system setup runs only on a standalone launch; when
            ' BlnCls_CallDenpyouInput is True, the form uses the shared state as it already
            ' stands.
            If BlnCls_CallDenpyouInput = False Then
                SetStartResetFlag()
                SetSystemLProgramName(CstClsStr_SystemName)
                'システム情報を作成
                System_Initialize(CstClsStr_SystemName, True)
            End If

            '再起動用のデータを設定・取得
            BlnCls_Restart = False

            ' The FormClosing handler sets this flag on entry and clears it on every exit, so it
            ' starts False here.
            Me.BlnCls_FormClosing = False
            'プログラム起動時に設定する設定（PerformAutoScaleで使用しているフォントをGoシステムの入力フォントに変えるため、印刷時は位置がずれないように注意する）
            Init_PGControl(Me)

            BlnCls_Start = False

            ' Each shared helper object below is created only when it is still Nothing, so an
            ' instance that already exists is reused.
            If Cls_ControlInfo Is Nothing Then
                Cls_ControlInfo = New NSDClass.NSD_ControlInfo
            End If

            Dim AL_LogOnUserList As ArrayList = Nothing
            If BlnCls_CallDenpyouInput = False Then
                StrPub_PgCommandLineValue = System.Environment.GetCommandLineArgs()
                ' GetCommandLineArgs puts the executable path at index 0, so a launch with no
                ' arguments gives a count of 1 (upper bound 0 plus 1).
                IntPub_PgCommandLineValueCount = StrPub_PgCommandLineValue.GetUpperBound(0) + 1

                'ログインボーダーに戻ってきたかの判断値の設定
                IntPub_PgLoaderCheckValue_Minus1 = -1
                '起動時ログインボーダーからコマンドライン指定する値
                IntPub_PgLoaderSetNoValue_01 = 1    'ログインの設定がある
                IntPub_PgLoaderSetNoValue_02 = 2    'プログラム連携してあるプログラム
                IntPub_PgLoaderSetNoValue_03 = 3    '各種設定プログラム　（例）他システム連携設定など
                IntPub_PgLoaderSetNoValue_04 = 5    '管理者モードでCLな処理でコマンドラインを判断


                'Debugか確認
                If Fnc_IsRunDebug() = True Then
                    'Debug中なら終了する
                    End
                End If

                SplashScreen1.SetInitMessage("IMAGE OFF")
                SplashScreen1.SetInitMessage("プログラムの初期データを読み込み中。")

                Dim TDateNow As Date = Now
                'システムで動作している更新日付
                Dim IntSystemNowUpdateDate As Integer = IntPub_ProgramSerialNo
                'システムで動作している更新日付（ダミー）
                Dim IntSystemNowUpdateDateDummy As Integer = IntPub_ProgramSerialNoDummy
                ' Gets the current time and the two serial numbers read just above;
                ' AL_LogOnUserList is passed in still set to Nothing.
                Fnc_RegInputShow(TDateNow, IntSystemNowUpdateDate, IntSystemNowUpdateDateDummy, _
                                  False, False, AL_LogOnUserList)

                ' The program info that SetDefaultPgInfo fills is read by the data folder check
                ' and by almost every step after it.
                Pg_Initialize(Me, Cls_Main_Init.NSD_Program_Style.PG_DataWrite)

                SetDefaultPgInfo(ClsPub_PgInfo)

                ' If the data folder cannot be set, the form shows an error, then closes as a
                ' restart without saving settings and stops loading.
                If IsSetOkMainDataFolder(ClsPub_PgInfo, False, NSDPGName.NSD_ANY_CLIENT.NSD_OK_CLIENT_STYLE.STYLE_NoCheck) = False Then
                    'SplashScreen1のメッセージ表示を消す
                    SplashScreen1.SetInitMessage("IMAGE OFF")
                    'ﾀﾞｲｱﾛｸﾞ表示
                    NSDMsgBox("データ用フォルダーが設定できません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                    '画像表示オフから戻さないと基盤のプログラムを終了したときに誤ってオフになってしまう
                    SplashScreen1.SetInitMessage("IMAGE ON")

                    ' With BlnCls_Restart True, FormClosing skips its exit question, so the Close
                    ' below is never cancelled by the user.
                    BlnCls_Restart = True
                    BlnCls_WriteProgramIni_NotSave = True
                    ' Close is called from inside Load; Exit Sub still runs the Finally block, so
                    ' layout is resumed.
                    Me.Close()
                    Exit Sub
                End If

                ' Runs only after the data folder check has passed, because the account file path
                ' comes from the program info.
                Call SetInit_MailAccountInfo()

                SplashScreen1.SetInitMessage("IMAGE ON")
            Else
                '入金入力呼び出しから計上するときの設定
                Me.ToolStripSeparator1.Visible = False
                Me.TSMI_End.Visible = False
                Me.TSMI_End.Enabled = False
                Me.TSMI_Visible.Visible = False
                Me.TSMI_Visible.Enabled = False
                Me.TSMI_HELP.Visible = False
                Me.TSMI_HELP.Enabled = False
            End If

            If Cls_SpeciallyIndexInfo Is Nothing Then
                Cls_SpeciallyIndexInfo = New NSDClass.NSD_ControlToBuffer_Info.NSD_CONTROL_SPECIALLY_INDEX_INFO
            End If

            If ClsPub_Table Is Nothing Then
                ClsPub_Table = New NSDSystemTable
            End If
            With ClsPub_Table
                ' Turns on display names for the income kind and turns them off for the pay kind
                ' on the shared table object.
                .SetUsedDispName(True, NSDDataFile.NSD_DATA_USE_KIND.KIND_INCOME, "ON")
                .SetUsedDispName(True, NSDDataFile.NSD_DATA_USE_KIND.KIND_PAY, "OFF")
            End With

            '自分のテーブル名
            StrCls_MyTableName = ClsPub_Table.TableName.Tbl_MessageInfo
            ' Every occurrence of "台帳" is removed, not only a trailing one; for example "ABC台帳"
            ' gives "ABC".
            StrCls_MyTableListName = StrCls_MyTableName.Replace("台帳", "")

            If BlnCls_CallDenpyouInput = False Then
                '各種設定をデータファイル側にセット
                Using CData As New Cls_Main_Init
                    ' The data files are pointed at the system and client data folders only on a
                    ' standalone launch.
                    CData.InitDataFileInfo(ClsPub_PgInfo.Str_SystemDataFolder, ClsPub_PgInfo.Str_SystemClientDataFolder, _
                                              Cls_Main_Init.NSD_Program_Style.PG_DataWrite)
                End Using
            End If

            'すべてのファイル情報を取得
            Cls_FileInfo = ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo)

            ' A failed search-key file check only sets a flag here, so the search key data is
            ' refreshed later instead of during load.
            If ClsPub_DataFile.Is_CheckSearchKeyFile(Cls_FileInfo) = False Then
                BlnCls_RefreshSearchKey = True
            End If

            Int32Cls_ReadDataID_MaxCount = 0

            '各データにある必要データIDを削除
            ClearReadID()


            Dim ii As Integer
            ' Linear search for the UseTableName entry whose FileNo matches this table. Its
            ' position becomes IntCls_MainTableNo; for example, a match at entry 3 gives table
            ' number 3. With no match, the field keeps its previous value.
            For ii = 0 To ClsPub_DataFile.UseTableName.Count - 1
                If Cls_FileInfo.FileNo = CType(ClsPub_DataFile.UseTableName(ii), NSD_DataFileInfoName).FileNo Then
                    IntCls_MainTableNo = CType(ii, TableNo)
                    Exit For
                End If
            Next

            '書込み先のテーブルオブジェクトを作成
            If ClsPub_SystemTableWrite Is Nothing Then
                ClsPub_SystemTableWrite = New NSDSystemTableWrite
                ' The shared write object is initialised once, with no input info and both indexes
                ' set to -1.
                ClsPub_SystemTableWrite.Init_InputInfo(Nothing, -1, -1)
            End If

            If Cls_KeyInfo Is Nothing Then
                Cls_KeyInfo = New NSDClass.NSD_ControlFKeyInfo
            End If

            '■■■機能キーに登録するLabel,Button■■■
            Cls_FKey = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo
            ' Layout properties and the five keys are set first, then SetKeyPanel is called; the
            ' help and copy keys are disabled only after that.
            With Cls_KeyInfo
                '親フォームの設定
                .ParentForm = Me
                .StdHeight = 35
                .InitWidth = 80
                .FKey_BeforeBrackets = "["
                .FKey_AfterBrackets = "]"
                .DispStyle = NSDClass.NSD_ControlFKeyInfo.NSD_FKey_Disp_Style.Style_Name_FKey
                .KeyPanel = Me.P_KeyInfo

                .SetKeyInfo(Cls_FKey.Int_Key_HELPList, "支援")    '支援
                .SetKeyInfo(Cls_FKey.Int_Key_NEWData, "新規")          '新規
                .SetKeyInfo(Cls_FKey.Int_Key_Write, "登録")      '登録
                .SetKeyInfo(Cls_FKey.Int_Key_LookFolder, "コピー") 'コピー
                'F10
                Dim StrButtonName As String = Nothing
                ' F10 ends the program on a standalone launch and only closes the form when called
                ' from another screen.
                If BlnCls_CallDenpyouInput = False Then
                    StrButtonName = "終了"   '終了
                Else
                    StrButtonName = "閉じる" ' 閉じる
                End If
                .SetKeyInfo(Cls_FKey.Int_Key_END, StrButtonName)
                .SetKeyPanel()

                '使用できない項目に設定
                .SetEnabled(Cls_FKey.Int_Key_HELPList) = False      '支援
                .SetEnabled(Cls_FKey.Int_Key_LookFolder) = False    'コピー
            End With

            '支援ラベルを作成
            Call SetHelpList(True)

            '他のフォームの情報を取得
            Call SetOtherFormInfo(True)

            '変数の初期化（一緒にコントロールの初期化）
            Call SetTextBoxInitInfo()
            ' Must run after Cls_FileInfo is loaded above, and before RestTextStdFont, which
            ' resets the search boxes it creates.
            Call SetSearchKeyName()

            Call Init_Control()


            If Cls_InputCommon Is Nothing Then
                Cls_InputCommon = New NSDInputCommon
            End If

            ' Cls_InputCommon gets the table number found by the loop above and the shared write
            ' object; IntPrv_MainCtrlInfoNo selects which table's control info it works on.
            Cls_InputCommon.MainTableNo = IntCls_MainTableNo
            Cls_InputCommon.SystemTableWrite = ClsPub_SystemTableWrite
            Cls_InputCommon.OneCtrlInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(IntPrv_MainCtrlInfoNo)

            '■■■コントロールのサイズを最新のサイズにする■■■
            Using cCtrlState As New NSDClass.NSD_ControlStateInfo
                ' The initial control state is captured before the display-size style is applied.
                ' NUD_DispData is kept at its size, and SngPub_DispSizeRate stores the scale rate
                ' used for the chosen display size.
                cCtrlState.GetInitState(Me)
                'サイズ変更されないコントロール
                cCtrlState.AddNotSizeChangeCtrl(NUD_DispData)
                cCtrlState.SetStateStyle(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize)
                SngPub_DispSizeRate = cCtrlState.GetStateRate(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize)

            End Using


            Dim ii2 As Integer
            Dim Cls_HelpLabel As NSDLabel
            ' After scaling, each help label recalculates its automatic size.
            If Not Cls_HelpLabelList Is Nothing Then
                For ii2 = 0 To Cls_HelpLabelList.Count - 1
                    Cls_HelpLabel = CType(Cls_HelpLabelList(ii2), NSDLabel)
                    Cls_HelpLabel.AutoSizeRefresh()
                Next
            End If
            Call RestTextStdFont()

            Using cStartPosition As New NSDClass.NSD_WindowsStartPosition
                cStartPosition.SetPosition(Me, NSDClass.NSD_WindowsStartPosition.NSD_FORM_START_POSITION.POSITION_CENTER)
            End Using

            ' The saved per-table key number is used as a position in the combo. A value outside
            ' the item range (the key setup has changed) keeps the first key that SetSearchKeyName selected.
            If ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_Help_SearchKeyNo(IntCls_MainTableNo) >= -1 AndAlso ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_Help_SearchKeyNo(IntCls_MainTableNo) < Me.Cmb_SearchKeyName.Items.Count Then
                ' A stored -1 is also accepted, and it leaves the combo with no selection. For
                ' example, with four items, a stored 2 selects the third item and a stored 5 keeps
                ' index 0.
                Me.Cmb_SearchKeyName.SelectedIndex = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_Help_SearchKeyNo(IntCls_MainTableNo)
            End If

            ' The input is cleared only after scaling and the search key choice are done. Fonts
            ' are changed next, and the key panel is rebuilt last so it matches the new sizes.
            Call ClearData(True, False)
            Call SetLbl_WriteMaxDataCount()

            Call SetBeforeSearchText()

            Call SetChecked_TSMI_Visible_Info()

            Call ChangeDispFontSize()
            Call Cls_KeyInfo.ReSetKeyPanel(P_KeyInfo)

            '初期データをセットする場合Enabledにする
            If BlnCls_SetInitData = True Then
                ' IntCls_InitGoodsTableNo and Cls_InitGoodsInfo are paired by index, so
                ' Cls_InitGoodsInfo needs at least as many entries. The write button is enabled
                ' only when Is_WriteOkData accepts the buffered data.
                If Cls_WriteIDList Is Nothing Then
                    Cls_WriteIDList = New ArrayList
                End If
                Cls_WriteIDList.Clear()

                Dim IntLoop As Integer
                For IntLoop = 0 To IntCls_InitGoodsTableNo.Length - 1
                    SetAnyCtrlToInitDataBuffer(IntCls_InitGoodsTableNo(IntLoop), Cls_InitGoodsInfo(IntLoop))
                Next
                Call SetNewNoInputText()

                If Is_WriteOkData() = True Then
                    Call SetEnabled_WriteButton(True)
                End If
            End If


            'チェックデータ読込み対応
            If Cls_CheckDataReadWriteInfo Is Nothing Then
                ' The read/write info object is created once and then initialised on every load.
                Cls_CheckDataReadWriteInfo = New NSD_PG_DataReadWriteInfo
            End If

            'チェックデータ読込み・書き込み対応
            Call Init_DataReadWriteInfo(Cls_CheckDataReadWriteInfo)
        Catch ex As Exception
            ' Any failure above is reported with the exception text; the steps after the failing
            ' one are skipped.
            Call NSDMsgBox("画面の初期設定に失敗しました。" & vbCrLf & ex.Message, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        Finally
            Me.ResumeLayout()
        End Try
    End Sub

    '管理者ツールからSMTPの情報を設定する
    Private Sub SetInit_MailAccountInfo()
        Try
            ' The default account file is written only when no file exists yet, so an existing
            ' file is never overwritten.
            Dim StrFileName As String = GetServerAccountInfoFileName()

            Using cFile As New NSDFile
                If cFile.IsFile(StrFileName) = False Then
                    Dim SendInfo As New NSDSystemTable.NSDSTbl_Account
                    With SendInfo
                        ' All values are stored as strings. 587 is the standard SMTP submission
                        ' port, and the single timeout value is copied to both the TCP receive and
                        ' TCP send timeouts.
                        .PortNo = CStr(587)
                        .TimeOut = CStr(60000)
                        .TcpClientReceiveTimeout = .TimeOut
                        .TcpClientSendTimeout = .TimeOut
                        .SendStyle = Convert.ToString(0)
                        .SmtpClientAttestationType = Convert.ToString(0)
                        .SmtpClientSSL = "False"
                        .SmtpClientSTARTTLS = "False"
                        .TcpClientAttestationType = Convert.ToString(0)
                        .TcpClientSSL = "False"
                        .TcpClientSTARTTLS = "False"
                        .TcpClientReceiveBufferSize = "8192"
                        .TcpClientSendBufferSize = "8192"
                    End With

                    Using cWriteFile As New NSDInfoFile
                        ' The file is written with encryption on. Any failure in this routine is
                        ' ignored, so the form keeps loading without the file.
                        cWriteFile.Cryptography = True
                        cWriteFile.WriteInfo(StrFileName, SendInfo, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)
                    End Using
                End If
            End Using
        Catch ex As Exception

        End Try

    End Sub


    '後に使うのでラベルを調整して初期状態にする
    Private Sub RestTextStdFont()
        Try
            Dim ii As Integer
            Dim jj As Integer
            ' Only tables marked in Bln_Used and text boxes that are not Nothing are reset. Every
            ' search box is reset without a check, so Cls_SearchTextBox must already have been
            ' built by SetSearchKeyName.
            For ii = 0 To Cls_MainCtrlInfo.Cls_OneTableInfo.Length - 1
                If Cls_MainCtrlInfo.Bln_Used(ii) = True Then
                    With Cls_MainCtrlInfo.Cls_OneTableInfo(ii)
                        For jj = 0 To .Cls_TextBox.Length - 1
                            If Not .Cls_TextBox(jj) Is Nothing Then
                                .Cls_TextBox(jj).ResetStdFont()
                            End If
                        Next
                    End With
                End If
            Next

            For ii = 0 To Cls_SearchTextBox.Length - 1
                Cls_SearchTextBox(ii).ResetStdFont()
            Next
        Catch ex As Exception

        End Try
    End Sub

    'テキストボックスの初期設定情報
    Private Sub SetTextBoxInitInfo()
        Try

            '表示フォントの大きさの幅を割合で保存する
            ReDim SngCls_FontRate(5)

            ' The 50x50 bitmap only supplies a Graphics object. The width of "Aあ" is measured at
            ' each of the six input text sizes (0 to 5) for the current display size.
            Using cBitmap As New Bitmap(50, 50)
                Dim cGraphics As Graphics = Nothing
                Try
                    cGraphics = Graphics.FromImage(cBitmap)
                    Dim IntLoop As Integer
                    For IntLoop = 0 To SngCls_FontRate.Length - 1
                        Using cFont As New System.Drawing.Font(Me.Font.FontFamily, _
                                GetTextFontSize(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize, CType(IntLoop, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE)))
                            Dim sz As SizeF = cGraphics.MeasureString("Aあ", cFont)
                            SngCls_FontRate(IntLoop) = sz.Width
                        End Using
                    Next

                Catch ex As Exception

                Finally
                    If Not cGraphics Is Nothing Then
                        cGraphics.Dispose()
                        cGraphics = Nothing
                    End If
                End Try
            End Using


            Dim ii As Integer
            ' The loop runs downward so that entry 0 still holds its raw width while it divides
            ' the others. For example, widths 20, 24 and 30 become 1, 1.2 and 1.5.
            For ii = SngCls_FontRate.Length - 1 To 1 Step -1
                SngCls_FontRate(ii) = SngCls_FontRate(ii) / SngCls_FontRate(0)
            Next

            SngCls_FontRate(0) = 1
        Catch ex As Exception

        End Try

    End Sub


    Private Sub SetSearchKeyName()
        Dim jj As Integer
        Dim ii As Integer
        Dim KCount As Integer
        Try
            ' The combo is cleared first. If SearchInfo is Nothing, the routine leaves it empty
            ' and Cls_SearchTextBox is not rebuilt.
            Me.Cmb_SearchKeyName.Items.Clear()

            With Cls_FileInfo
                If .SearchInfo Is Nothing Then
                    Exit Sub
                End If

                KCount = 0
                For ii = 0 To .SearchInfo.Length - 1
                    'ヘルプ項目とするか
                    If (.SearchInfo(ii).SearchHelpDispInfo.DispListStyle(0) And NSDSystemTable.NSDSearch_ItemName.NSDDispListStyle.Style_HelpList) <> 0 Then
                        ' The list is sized up to the current index, so each entry sits at the
                        ' same index as its SearchInfo entry and skipped entries stay Nothing. The
                        ' combo position can therefore differ from Int_Index; for example, if keys
                        ' 0 and 2 are flagged, combo items 0 and 1 carry Int_Index 0 and 2.
                        ReDim Preserve Cls_HelpComboBoxList(ii)
                        Cls_HelpComboBoxList(ii) = New NSD_HelpSelectDispInfo

                        Cls_HelpComboBoxList(ii).Cls_SearchDataNameInfo = .SearchInfo(ii)

                        Cls_HelpComboBoxList(ii).Name = CType(Cls_HelpComboBoxList(ii).Cls_SearchDataNameInfo.Name.Clone, String)
                        Cls_HelpComboBoxList(ii).Int_Index = ii
                        Me.Cmb_SearchKeyName.Items.Add(Cls_HelpComboBoxList(ii))
                    End If
                Next
                If Not Me.Cmb_SearchKeyName.Items.Count = 0 Then
                    Me.Cmb_SearchKeyName.SelectedIndex = 0
                End If
            End With

            KCount = 0
            Cls_SearchFieldInfo = Nothing
            With Cls_FileInfo
                ' KCount ends as the highest field index over all keys. For example, keys with 1,
                ' 3 and 2 fields give KCount 2, so three search boxes are created.
                ReDim Cls_SearchFieldInfo(.SearchInfo.Length - 1)
                For ii = 0 To .SearchInfo.Length - 1
                    Cls_SearchFieldInfo(ii) = New NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO

                    '必要な項目が最大いくつ必要か
                    If KCount < .SearchInfo(ii).FieldNames.Length - 1 Then
                        KCount = .SearchInfo(ii).FieldNames.Length - 1
                    End If

                    ReDim Preserve Cls_SearchFieldInfo(ii).Item(.SearchInfo(ii).FieldNames.Length - 1)
                    For jj = 0 To .SearchInfo(ii).FieldNames.Length - 1
                        Cls_SearchFieldInfo(ii).Item(jj) = New NSDDataFile.NSD_SEARCH_KEY_FIELD_INFO

                        With Cls_SearchFieldInfo(ii).Item(jj)
                            ' Each field name is copied from the file info, and any earlier search
                            ' value is cleared.
                            .FieldName = CType(Cls_FileInfo.SearchInfo(ii).FieldNames(jj).Clone, String)
                            .SearchData = Nothing
                        End With
                    Next
                Next
            End With


            ReDim Cls_SearchTextBox(KCount)

            For ii = 0 To Cls_SearchTextBox.Length - 1
                Cls_SearchTextBox(ii) = New NSDTextBox

                ' Box indexes 0 to 4 are bound to Txt_Search01 to Txt_Search05.
                Select Case ii
                    Case 0
                        Cls_SearchTextBox(ii).SetTextBox = Me.Txt_Search01
                    Case 1
                        Cls_SearchTextBox(ii).SetTextBox = Me.Txt_Search02
                    Case 2
                        Cls_SearchTextBox(ii).SetTextBox = Me.Txt_Search03
                    Case 3
                        Cls_SearchTextBox(ii).SetTextBox = Me.Txt_Search04
                    Case 4
                        Cls_SearchTextBox(ii).SetTextBox = Me.Txt_Search05
                End Select
                ' Only the first search box is visible at first; the others start hidden.
                Select Case ii
                    Case 0
                    Case Else
                        'テキストボックスは表示を消す
                        Cls_SearchTextBox(ii).SetTextBox.Visible = False
                End Select

                ' Each box's label is placed in GB_Search. Properties are set before
                ' InitControl_TextBox_SetStdInfo applies the standard settings at the end of the
                ' loop.
                Cls_SearchTextBox(ii).AddLabelCtrl(GB_Search, False)
                With Cls_SearchTextBox(ii)
                    .InputString = NSDTextBox.INPUT_STRING.ALL
                    .GotFocusSelectedText = True
                    .BackColorChange = True
                    .LabelColorChange = True
                    .SetToolStripStatusLabel = Me.ToolStripStatusLabel1
                    .SetToolStripStatusLabel2 = Me.ToolStripStatusLabel2
                    .InputTextChangeWidth = False


                    .InputTextSize = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_InputTextSize

                End With

                'Enter、カーソルキーを使用してコントロールを移動するイベント(KeyDownイベントではプレビューキー入力を検出できないのでPreviewKeyDown)
                '(テンキー入力の有無を使用していないコントロールでも検出したい為、KeyDownイベントを追加する)
                AddHandler Cls_SearchTextBox(ii).SetTextBox.KeyDown, AddressOf Txt_SearchTextBox_KeyDown
                AddHandler Cls_SearchTextBox(ii).SetTextBox.PreviewKeyDown, AddressOf Txt_SearchTextBox_PreviewKeyDown

                '初期設定
                Call InitControl_TextBox_SetStdInfo(Cls_SearchTextBox(ii))
            Next

        Catch ex As Exception

        End Try
    End Sub

    'イメージのバッファー
    Private Sub SetImageList()
        Try
            ImageList1.Images.Clear()
            ImageList1.Images.Add(System.Drawing.Image.FromFile(""))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moving the form repaints all of it, which also redraws the menu underline drawn in the Paint
    ''' handler.
    ''' </summary>
    Private Sub SFrm_Main_Move(sender As Object, e As System.EventArgs) Handles Me.Move
        Try
            Me.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    '画面サイズの変更が終わった場合
    Private Sub SFrm_Main_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        ' After a resize ends, the whole form is repainted once rather than on every size step.
        Try
            Me.Refresh()
        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "基本メニュー選択時処理"

    '色つける
    Private Sub SFrm_Main_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            ' The menu underline is drawn on each form repaint, using that paint event's graphics.
            PaintMenuUnderLine(Me.MenuStrip1, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The exit question appears only on a standalone launch, when the program-end message setting
    ''' is on and BlnCls_Restart is False. Answering No cancels the close; Exit Try still runs
    ''' Finally.
    ''' </summary>
    Private Sub SFrm_Main_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Me.BlnCls_FormClosing = True
            If Me.BlnCls_CallDenpyouInput = False Then

                If ClsPub_PgInfo.Cls_SystemInfo.Bln_PgEndMsg = True Then
                    If BlnCls_Restart = False Then
                        If NSDMsgBox("プログラムを終了します。" & ControlChars.CrLf & _
                                     "よろしいですか？", System.Windows.Forms.MessageBoxButtons.YesNo, _
                            Nothing, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button1, Nothing) = System.Windows.Forms.DialogResult.No Then
                            e.Cancel = True
                            Me.Refresh()
                            Exit Try
                        End If
                    End If
                End If

            End If

        Catch ex As Exception

        Finally
            ' Cleared on every path, so BlnCls_FormClosing is True only while this handler is
            ' running.
            Me.BlnCls_FormClosing = False
        End Try
    End Sub

#End Region

End Class
