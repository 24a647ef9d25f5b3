''' <summary>
''' Runs a one-shot mail job. Main sets up the shared system and program state, finds the message
''' data file, searches it for schedules due up to today, sends each due message and then always
''' ends the process through PgEnd. GetSearchDataList fills the module field Cls_SearchKeyList,
''' which Send_AllMessage then reads; the order matters because an unset list is treated as "no
''' schedule". Each sent record is written back with its last-send time and next send day. All
''' outcomes are collected into one log text that is appended to the log file at the end.
''' IsLogDataNothingMsg and the stored last-log date limit the "no schedule" line to once a day
''' while the log file exists.
''' </summary>
Module Mdl_Main

    ''*******************************************************************************
    ''*      変数定義(モジュール内)
    ''*******************************************************************************

    ''*******************************************************************************
    ''*      変数設定(データベースFileInfo)
    ''*******************************************************************************
    ''メッセージデータファイル用
    Private Cls_FileInfo As NSDDataFile.NSD_DataFileInfo = Nothing

    ''' <summary>
    ''' Stays -1 until GetSearchDataList sets it to the next-send-date index of the message file's
    ''' search definitions.
    ''' </summary>
    Private IntCls_SearchInfoNo As Integer = -1
    ''' <summary>
    ''' Records found by GetSearchDataList. Send_AllMessage reads each entry's Int64_RecodeNo.
    ''' Nothing means no due schedule was found or the search failed.
    ''' </summary>
    Private Cls_SearchKeyList As NSDDataFile.NSD_DATA_SearchKeyInfo() = Nothing

    ''メインファイルのSystemTableNo
    Private IntCls_MainTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_MessageInfo

    ''日付クラス
    Private Cls_Date As NSDDate = Nothing

    ''メインプログラム

    '------------------------------------------------------------------------------------------
    '   処理概要:   メインルーチン(開始コマンド)
    '   引数値:
    '   戻り値:
    '------------------------------------------------------------------------------------------
    Sub Main()
        ' Every exception in the startup steps is swallowed, and Finally always runs PgEnd, which
        ' ends the process with End.
        Try
            ''日付クラス
            If Cls_Date Is Nothing Then
                ' Created once here. GetSearchDataList, GetNowDateTime, IsLogDataNothingMsg and
                ' the log write all call Cls_Date, so it must exist before any of them runs.
                Cls_Date = New NSDDate
            End If

            ''ユーザーコントロールの一括変換(表示リセット)フラグをセット
            Call SetStartResetFlag()

            ''システム共通情報にプログラム名をセット
            Call SetSystemLProgramName(CstClsStr_SystemName)

            ''システムを初期化する（システム名のセットに注意）
            Call System_Initialize(CstClsStr_SystemName, True)

            ' No form is created here; Pg_Initialize receives Nothing.
            Dim Frm_Form As Form = Nothing

            ''プログラムイニシャライズ処理
            Call Pg_Initialize(Frm_Form, Cls_Main_Init.NSD_Program_Style.PG_DataWrite)

            ''プログラム情報イニシャライズ処理
            Call SetDefaultPgInfo(ClsPub_PgInfo)

            ''共通フォルダのOKチェック
            If IsSetOkMainDataFolder(ClsPub_PgInfo, False, NSDPGName.NSD_ANY_CLIENT.NSD_OK_CLIENT_STYLE.STYLE_NoCheck) = False Then
                ''データフォルダがセットされていない
                Exit Sub
            End If

            ''プログラム終了時にdisposeすること
            If ClsPub_Table Is Nothing Then
                ' Created only if missing. Its TableName.Tbl_MessageInfo is needed below to look
                ' up the message data file, so it must exist before GetFileInfo is called.
                ClsPub_Table = New NSDSystemTable
            End If

            ''初期処理クラスを呼ぶ
            Using ClsMain_Init As New Cls_Main_Init

                ' InitDataFileInfo gets the system data folder and the client data folder from
                ' ClsPub_PgInfo, with the same PG_DataWrite style given to Pg_Initialize. The
                ' Using disposes the init object straight after.
                With ClsMain_Init

                    ''フォルダ情報と初期処理クラスのセット処理
                    .InitDataFileInfo(ClsPub_PgInfo.Str_SystemDataFolder, ClsPub_PgInfo.Str_SystemClientDataFolder, Cls_Main_Init.NSD_Program_Style.PG_DataWrite)

                End With

            End Using

            ''ファイルベース情報取得塔
            Cls_FileInfo = ClsPub_DataFile.GetFileInfo(ClsPub_Table.TableName.Tbl_MessageInfo)

            ''検索データの取得(スケジュールを検索)
            Call GetSearchDataList()

            ''メール送信
            Call Send_AllMessage()

        Catch ex As Exception
        Finally
            ' PgEnd runs on success, on the early Exit Sub when the data folder is not set, and
            ' after any swallowed exception. Because it ends the process, nothing runs after it.
            Call PgEnd()

        End Try

    End Sub


    '------------------------------------------------------------------------------------------
    '   処理概要:   プログラム終了処理
    '   引数値:     
    '   戻り値:     
    '------------------------------------------------------------------------------------------
    Private Sub PgEnd()
        ' Pg_End_Dispose and End sit in Finally, so the program terminates even if clearing the
        ' fields throws. End stops the process at once.
        Try

            If Cls_Date IsNot Nothing Then
                Cls_Date = Nothing
            End If

            ' Releases the message file info and the search result before Pg_End_Dispose runs.
            Cls_FileInfo = Nothing

            ''検索機能クラスのデータセット クラス
            Cls_SearchKeyList = Nothing


        Catch ex As System.Exception
        Finally
            ''フォームの終了処理
            Call Pg_End_Dispose()
            End

        End Try
    End Sub


    '------------------------------------------------------------------------------------------
    '   処理概要:   RegistryキーのRUN数を減らす
    '   引数値:
    '   戻り値:
    '------------------------------------------------------------------------------------------
    Private Sub CheckRegKey()

        ' Exceptions from any step here, including the registration check, are caught and ignored.
        Try
            ''コマンドラインの値をセット
            StrPub_PgCommandLineValue = System.Environment.GetCommandLineArgs
            ' The count is GetUpperBound(0) + 1. GetCommandLineArgs puts the program path first,
            ' so a run with no arguments gives 1.
            IntPub_PgCommandLineValueCount = StrPub_PgCommandLineValue.GetUpperBound(0) + 1

            ''デフォルトコマンドラインの値 = -1
            IntPub_PgLoaderCheckValue_Minus1 = -1
            ''デフォルトローダー起動の際に使用するシリアル№
            IntPub_PgLoaderSetNoValue_01 = 1
            IntPub_PgLoaderSetNoValue_02 = 2
            IntPub_PgLoaderSetNoValue_03 = 3
            IntPub_PgLoaderSetNoValue_04 = 5

            ' A run detected as debug stops the whole application with End before the registration
            ' check is reached.
            If Fnc_IsRunDebug() = True Then
                ''デバッグモードで起動されている場合アプリケーション終了
                End
            End If

            ' The current time and both serial numbers are copied into locals and handed together
            ' to Fnc_RegInputShow.
            Dim DateVal_Now As Date = Now
            Dim IntVal_Serial As Integer
            Dim IntVal_SerialDummy As Integer

            ''登録キーチェック処理
            IntVal_Serial = IntPub_ProgramSerialNo
            IntVal_SerialDummy = IntPub_ProgramSerialNoDummy

            ''登録確認
            Call Fnc_RegInputShow(DateVal_Now, IntVal_Serial, IntVal_SerialDummy, False, True, Nothing)

        Catch ex As Exception
        Finally

        End Try

    End Sub


    '------------------------------------------------------------------------------------------
    '   処理概要:   検索データの取得
    '   引数値:     
    '   戻り値:     
    '------------------------------------------------------------------------------------------
    Private Function GetSearchDataList() As Boolean
        ' Returns True only when the search call succeeds and fills Cls_SearchKeyList; every
        ' failure returns False.
        GetSearchDataList = False
        Try
            ''検索情報を取り込む
            Dim BlnVal_FlgSearchNG As Boolean = True

            ''検索項目数
            Dim IntVal_KeyColumnCount As Integer = 0

            ' The inner Try swallows errors. If one occurs before the search call,
            ' Cls_SearchKeyList keeps its earlier value, which is Nothing on the first call.
            Try
                ''FileInfo の SearchInfoを取得
                IntCls_SearchInfoNo = NSDSystemTable.NSDSearch_MessageInfo.NSD_SearchIndexNo.Index_Next_SenderYMD

                ' Today's date in yyyy/MM/dd is the upper end of the search range; the time of day
                ' is not part of the key.
                Dim StrVal_NowYMD As String = Cls_Date.DateFormat(Now, "yyyy/MM/dd")

                Dim CYRIBEX_SearchInfo As NSDDataFile.NSD_SEARCH_DATA_NAME_INFO = Cls_FileInfo.SearchInfo(IntCls_SearchInfoNo)

                ''項目数を取得
                IntVal_KeyColumnCount = Cls_FileInfo.SearchInfo(IntCls_SearchInfoNo).FieldNames.Length

                ' Each key field gets one compare style. The lower key must be exceeded (GET_GT)
                ' and the upper key may be matched (GET_LT_EQUAL), so the range is lower < key <=
                ' upper. If the index has no fields, these arrays are empty.
                Dim AryVal_CompareStyleGThan() As NSDDataFile.NSD_SEARCH_GET_STYLE = New NSDDataFile.NSD_SEARCH_GET_STYLE(IntVal_KeyColumnCount - 1) {}
                Dim AryVal_CompareStyleLThan() As NSDDataFile.NSD_SEARCH_GET_STYLE = New NSDDataFile.NSD_SEARCH_GET_STYLE(IntVal_KeyColumnCount - 1) {}
                Dim IntCnt As Integer
                For IntCnt = 0 To AryVal_CompareStyleGThan.Length - 1
                    ''項目に対し初期値を設定
                    AryVal_CompareStyleGThan(IntCnt) = NSDDataFile.NSD_SEARCH_GET_STYLE.GET_GT
                    AryVal_CompareStyleLThan(IntCnt) = NSDDataFile.NSD_SEARCH_GET_STYLE.GET_LT_EQUAL
                Next

                ''検索設定
                Dim AryStrVal_CompareString() As String = New String() {Convert.ToString(CInt(NSDDataFile.NSD_DATA_USE_KIND.USE_OK)).PadLeft(2, "0"), Convert.ToString(CInt(NSDDataFile.NSD_DATA_USE_KIND.USE_OK)).PadLeft(2, "0")}

                ' There are two key sets: index 0 is the lower bound and index 1 the upper bound.
                ' Both start with the USE_OK kind as two digits; for example, an enum value of 7
                ' would give "07".
                Dim Cls_SearchKeyInfo() As NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO = New NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO(1) {}

                Dim IntCntKey As Integer
                Dim IntCntColumn As Integer

                For IntCntKey = 0 To Cls_SearchKeyInfo.Length - 1
                    ''2段階の範囲指定で読み込むため、初期値は二組用意する必要がある。

                    ''CYRIBEX_SEARCH_KEY_FIELDS_INFO 項目
                    Cls_SearchKeyInfo(IntCntKey) = New NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO
                    ' Each key set holds one entry per field of the search index.
                    Cls_SearchKeyInfo(IntCntKey).Item = New NSDDataFile.NSD_SEARCH_KEY_FIELD_INFO(IntVal_KeyColumnCount - 1) {}

                    For IntCntColumn = 0 To IntVal_KeyColumnCount - 1
                        Cls_SearchKeyInfo(IntCntKey).Item(IntCntColumn) = New NSDDataFile.NSD_SEARCH_KEY_FIELD_INFO
                        With Cls_SearchKeyInfo(IntCntKey).Item(IntCntColumn)

                            ' Each field gets its own clone of the field name and a one-element
                            ' search value. Every field of the index receives the same combined
                            ' string.
                            .FieldName = Cls_FileInfo.SearchInfo(IntCls_SearchInfoNo).FieldNames(IntCntColumn).Clone
                            .SearchData = New Object(0) {}
                            .SearchData(0) = AryStrVal_CompareString(IntCntKey)

                            ' The lower bound appends "0000/00/00" and the upper bound appends
                            ' today. With prefix P, the range is P0000/00/00 < key <= Pyyyy/MM/dd,
                            ' which selects records of that use kind whose next send date is on or
                            ' before today. The yyyy/MM/dd layout keeps string order the same as
                            ' date order.
                            If IntCntKey = 0 Then
                                .SearchData(0) &= "0000/00/00"
                            Else
                                .SearchData(0) &= StrVal_NowYMD
                            End If

                        End With
                    Next
                Next

                Dim AryObj_SearchStartEndDate() As Object = New Object(1) {}

                ' ClsPub_DataFile converts each key set into the data-class form that
                ' GetArgumentInfo takes as start and end keys.
                AryObj_SearchStartEndDate(0) = ClsPub_DataFile.SetDataClassSearchKeyData(Cls_FileInfo, Cls_SearchKeyInfo(0))
                AryObj_SearchStartEndDate(1) = ClsPub_DataFile.SetDataClassSearchKeyData(Cls_FileInfo, Cls_SearchKeyInfo(1))

                ''検索用引数クラス
                Dim SearchArgument As NSDDataFile.NSD_SEARCH_ARGUMENT_INFO = New NSDDataFile.NSD_SEARCH_ARGUMENT_INFO

                ' Builds the search arguments for the chosen index from the lower key (element 0)
                ' and the upper key (element 1).
                SearchArgument = ClsPub_DataFile.GetArgumentInfo(Cls_FileInfo, _
                                                                           IntCls_SearchInfoNo, _
                                                                           0, _
                                                                           AryObj_SearchStartEndDate(0), _
                                                                           CYRIBEX_SearchInfo, _
                                                                           AryObj_SearchStartEndDate(1), _
                                                                           -1)

                ''スケジュールは現状でレコードは１行のみなので、最初一致した行で繰り返し処理終了
                Dim IntVal_LoadRecodeNO As Integer = 0

                ''検索入力クラス
                Dim BlnVal_SearchReturnOK As Boolean = ClsPub_DataFile.GetInputSearchKeyData(SearchArgument, _
                                                                                                          AryVal_CompareStyleGThan, _
                                                                                                          AryVal_CompareStyleLThan, _
                                                                                                          CYRIBEX_SearchInfo, _
                                                                                                          IntCls_SearchInfoNo, _
                                                                                                          Cls_SearchKeyList, _
                                                                                                          IntVal_LoadRecodeNO, _
                                                                                                          NSDDataFile.NSD_SEARCH_GET_STYLE_LARGE_SMALL.STYLE_SMALL, _
                                                                                                          False)

                ' Both conditions are required; a True return with no list still counts as
                ' failure. On failure the list is reset to Nothing so that Send_AllMessage takes
                ' its no-schedule path.
                If BlnVal_SearchReturnOK = True AndAlso Cls_SearchKeyList IsNot Nothing Then
                    ''検索情報取得成功
                    GetSearchDataList = True
                Else
                    Cls_SearchKeyList = Nothing
                End If

            Catch ex As Exception
            End Try

        Catch ex As Exception
        Finally

        End Try
    End Function


    '------------------------------------------------------------------------------------------
    '   処理概要:   すべてのスケジュールについて
    '               送信日時＜現在時刻（現在時刻の1分前から）の場合、送信
    '               送信日時を現在時刻にUpdate
    '               送信区分を単発→停止に変更
    '   引数値:     
    '   戻り値:     
    '------------------------------------------------------------------------------------------
    Private Function Send_AllMessage() As Boolean
        ' Returns False on every path. Outcomes are reported only through the log text.
        Send_AllMessage = False

        ''送信先情報クラス
        Dim Cls_Account As NSDSystemTable.NSDSTbl_Account = Nothing

        ''ファイル操作クラス
        Dim Cls_InfoFile As NSDInfoFile = Nothing

        ''メール送信クラス
        Dim Cls_PG_Main As NSD_PG_Main = Nothing

        Try
            ' These locals are always Nothing on entry, so new objects are always created. The
            ' Finally disposes Cls_InfoFile and Cls_PG_Main.
            If Cls_Account Is Nothing Then
                Cls_Account = New NSDSystemTable.NSDSTbl_Account
            End If

            If Cls_InfoFile Is Nothing Then
                Cls_InfoFile = New NSDInfoFile
            End If

            If Cls_PG_Main Is Nothing Then
                Cls_PG_Main = New NSD_PG_Main
            End If

            ' Collects every log line for this run. It stays Nothing when there is nothing to log,
            ' and only a non-empty value is written at the end.
            Dim StrVal_MailLog As String = Nothing

            ''日付判断用Now
            Dim DateVal_Now As Date = Now.Date

            ''スケジュールがない場合、１日に１回だけログを残す
            If Cls_SearchKeyList Is Nothing Then
                ' Without search results no mail is sent. The no-schedule line is built first,
                ' then dropped when IsLogDataNothingMsg reports it was already logged today.
                StrVal_MailLog = GetNowDateTime() + Chr(9) + "スケジュールなし。"
                If IsLogDataNothingMsg(DateVal_Now) = False Then
                    StrVal_MailLog = Nothing
                End If
            Else
                ''スケジュール情報の読込
                ''送信元となるアカウント情報の読込
                Cls_InfoFile.FilePath = GetServerAccountInfoFileName()
                ' The account file is read with decryption enabled before its fields are checked.
                Cls_InfoFile.Cryptography = True

                Cls_InfoFile.ReadInfo(Cls_Account, GetType(NSDSystemTable.NSDSTbl_Account), Nothing)

                Dim BlnVal_CheckOK As Boolean = False

                ''存在チェック
                With Cls_Account

                    ' Address, server, port, account name and password must all be non-empty
                    ' before any message is sent. UserName is not required here.
                    If String.IsNullOrEmpty(.EMailAddress) = False AndAlso _
                        String.IsNullOrEmpty(.MailServer) = False AndAlso _
                        String.IsNullOrEmpty(.PortNo) = False AndAlso _
                        String.IsNullOrEmpty(.AccountName) = False AndAlso _
                        String.IsNullOrEmpty(.PassWord) = False Then
                        BlnVal_CheckOK = True
                    End If
                End With

                ''情報が取得出来なかった場合エラーUP
                If BlnVal_CheckOK = False Then
                    ' With no usable account, no schedule is processed and this line is logged on
                    ' every run.
                    StrVal_MailLog = GetNowDateTime() + Chr(9) + "電子メールアカウントが設定されていません。"

                Else

                    Dim IntVal_Cnt As Integer

                    ''送信可能データ数
                    Dim IntVal_SendMailDataCount As Integer = 0

                    ' Each found record is read, checked and sent on its own. A failure on one
                    ' record is logged and the loop moves on to the next.
                    For IntVal_Cnt = 0 To Cls_SearchKeyList.Length - 1

                        With Cls_SearchKeyList(IntVal_Cnt)
                            Dim ObjVal_ReadData As Object = Nothing
                            ''データ読込用メッセージテーブル()
                            Dim ObjVal_ReadTable As NSDSystemTable.NSDTbl_MessageInfo
                            Dim IntVal_DataSize As Integer = 0

                            ' Reads the record by its number from the message file.
                            ' IntVal_DataSize receives the size that is reused when the record is
                            ' written back.
                            If ClsPub_DataFile.Read_DataFile(ObjVal_ReadData, _
                                                             IntVal_DataSize, _
                                                             Cls_FileInfo.FileNo, _
                                                             .Int64_RecodeNo, _
                                                             Nothing) = True Then

                                ''メッセージテーブルクラスへの変換
                                ObjVal_ReadTable = ObjVal_ReadData

                                ' Only records whose use kind is USE_OK are counted and sent.
                                ' Other records are skipped without a log line.
                                With ObjVal_ReadTable
                                    ''不要データ以外を検索
                                    If .Int_UseKind = NSDDataFile.NSD_DATA_USE_KIND.USE_OK Then
                                        ''単発送信(10)に一致する場合
                                        ''送信可能データ数をプラス
                                        IntVal_SendMailDataCount += 1

                                        ''送信先アドレスチェック
                                        If String.IsNullOrEmpty(.Str_SenderAddress) = True Then
                                            ' A missing recipient address is logged with the
                                            ' schedule number, and the record is left unchanged.
                                            StrVal_MailLog += GetNowDateTime() + Chr(9) + _
                                                                    "スケジュール№:" + .Str_No + _
                                                                    " 送信先が不明です。" + vbCrLf
                                            Continue For

                                        End If

                                        ''件名・本文の存在チェック
                                        If String.IsNullOrEmpty(.Str_Subject) = True AndAlso _
                                            String.IsNullOrEmpty(.Str_Text) = True Then
                                            ' A message is rejected only when subject and body are
                                            ' both empty; either one alone is enough to send.
                                            StrVal_MailLog += GetNowDateTime() + Chr(9) + _
                                                                    "スケジュール№:" + .Str_No + _
                                                                    " 件名と本文が入力されていません。" + vbCrLf
                                            Continue For

                                        End If

                                        ''送信先情報クラス
                                        Using Cls_Send As New NSD_PG_SendMail

                                            ' A new sender object is built for each record and set
                                            ' up with the checked account. A Continue For inside
                                            ' this Using still disposes it.
                                            With Cls_Send

                                                ''作成した送信用情報クラスを使用してメール送信クラスを設定する.
                                                .AccountInfo = Cls_Account

                                                ''メール送信元アドレスをセット
                                                Call .SetSenderAddress(Cls_Account.EMailAddress, Cls_Account.UserName)

                                                ''メール送信
                                                If .SendMail(ObjVal_ReadTable.Str_Subject, ObjVal_ReadTable.Str_Text, ObjVal_ReadTable.Str_SenderAddress, Nothing, Nothing, NSD_PG_SendMail.EmailSendDataStyle.Regular_Data) = True Then
                                                    ''例外発生時・処理中断時は前回送信日時について更新を行わない
                                                    ''データ再送のため

                                                    ObjVal_ReadTable.Str_Before_SenderYMD = GetNowDateTime()

                                                    ''前回送信日時をもとに次回送信日時を設定する
                                                    ''スケジュールは必ず単発10のため、送信区分を指定しておけば
                                                    ''送信区分に応じて処理を行ってくれる
                                                    Call Cls_PG_Main.SetNextSenderDay(ObjVal_ReadTable)

                                                    ''データセット クラス
                                                    Dim Cls_FileNo() As NSDDataFile.NSD_FILE_NO = Nothing
                                                    ' The write call takes parallel arrays, so each one
                                                    ' has a single element: this record, its read size,
                                                    ' the file number and its record number.
                                                    Dim ObjVal_WriteData() As Object
                                                    Dim IntVal_WriteSize() As Integer
                                                    Dim Int64_WriteRecodeNo() As Long

                                                    ReDim ObjVal_WriteData(0)
                                                    ReDim IntVal_WriteSize(0)
                                                    ReDim Cls_FileNo(0)
                                                    ReDim Int64_WriteRecodeNo(0)

                                                    ' The updated table, with its new last-send time and
                                                    ' next send day, replaces the record at the same
                                                    ' record number.
                                                    ObjVal_WriteData(0) = ObjVal_ReadTable
                                                    IntVal_WriteSize(0) = IntVal_DataSize
                                                    Cls_FileNo(0) = Cls_FileInfo.FileNo
                                                    Int64_WriteRecodeNo(0) = Cls_SearchKeyList(IntVal_Cnt).Int64_RecodeNo

                                                    With ClsPub_DataFile
                                                        ' If the write fails, the mail has already gone out
                                                        ' but the stored record keeps its old dates, so it
                                                        ' can match the search again on a later run. This
                                                        ' case gets its own log line.
                                                        If .Write_DataFile(ObjVal_WriteData, _
                                                                        IntVal_WriteSize, _
                                                                        Cls_FileNo, _
                                                                        Int64_WriteRecodeNo, Nothing) = False Then
                                                            StrVal_MailLog += GetNowDateTime() + Chr(9) + _
                                                                                "スケジュール№:" + ObjVal_ReadTable.Str_No + _
                                                                                " 送信しましたが、データの更新に失敗しました。" + vbCrLf
                                                            Continue For
                                                        End If
                                                    End With

                                                    ' The success line is added only after both the send
                                                    ' and the write-back succeed.
                                                    StrVal_MailLog += GetNowDateTime() + Chr(9) + _
                                                                        "スケジュール№:" + ObjVal_ReadTable.Str_No + _
                                                                        " 送信しました。" + vbCrLf

                                                Else
                                                    ' A failed send leaves the record unwritten. Its
                                                    ' stored next send date stays on or before today, so
                                                    ' a later run selects it again.
                                                    StrVal_MailLog += GetNowDateTime() + Chr(9) + _
                                                                        "スケジュール№:" + ObjVal_ReadTable.Str_No + _
                                                                        " 送信に失敗しました。" + vbCrLf

                                                End If

                                            End With

                                        End Using

                                    End If

                                End With

                            Else
                                ' A read failure is logged by record number, because the schedule
                                ' number is only known after reading.
                                StrVal_MailLog += GetNowDateTime() + Chr(9) + _
                                                                        "データID:" + .Int64_RecodeNo.ToString() + _
                                                                        " 読込に失敗しました。" + vbCrLf
                            End If

                        End With

                    Next
                    ''スケジュールデータはあったが送信対象データがなかったばあい１日１回ログをのこす
                    If IntVal_SendMailDataCount = 0 AndAlso _
                        IsLogDataNothingMsg(DateVal_Now) = True AndAlso _
                        String.IsNullOrEmpty(StrVal_MailLog) = True Then
                        ' Records were found but none was USE_OK. The no-schedule line is used
                        ' only when nothing else was logged and the once-a-day check allows it.
                        StrVal_MailLog = GetNowDateTime() + Chr(9) + "スケジュールなし。"
                    End If

                End If

            End If

            ''メール送信ログの書込
            If ClsPub_PgInfo.Cls_SystemInfo.Bln_LogFileName = True AndAlso _
                String.IsNullOrEmpty(StrVal_MailLog) = False Then

                ' AppendNLine's result is compared with 0, and any other value is treated as a
                ' successful write.
                Dim Lng64Val_WriteResult As Long = 0

                ''ログ情報がある場合のみ書き込み
                Using Cls_File As New NSDFile.NSDTextFile

                    ''改行を行い出力 書込結果の確認
                    Lng64Val_WriteResult = _
                                    Cls_File.AppendNLine(ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName, _
                                                        StrVal_MailLog, System.Text.Encoding.Default, vbCrLf, False)
                End Using

                If Lng64Val_WriteResult <> 0 Then
                    ' Stores today's date as the last log write and saves it to the ini file.
                    ' IsLogDataNothingMsg compares against this date, so any log write that day
                    ' suppresses later no-schedule lines, not only a no-schedule write.
                    ClsPub_PgInfo.Cls_SystemInfo.Str_BeforeLogFileWriteYMD = Cls_Date.DateFormat(DateVal_Now, "yyyy/MM/dd")
                    ''ログファイルへの書込日付情報をiniファイルに書き込む
                    WriteProgramIni(ClsPub_PgInfo, _
                                        StrPub_ProgramIniFileName, _
                                        StrPub_SystemIniFileName, False)
                End If


            End If

        Catch ex As Exception
        Finally
            ''情報ファイルをnothing
            If Cls_InfoFile IsNot Nothing Then
                ' Runs on every path, including exceptions, and releases the info file and the
                ' mail helper; Cls_Account is only dropped.
                Cls_InfoFile.Dispose()
                Cls_InfoFile = Nothing
            End If
            ''送信先情報を無効に
            If Cls_Account IsNot Nothing Then
                Cls_Account = Nothing
            End If
            ''メール送信クラス
            If Cls_PG_Main IsNot Nothing Then
                Cls_PG_Main.Dispose()
                Cls_PG_Main = Nothing
            End If

        End Try
    End Function


    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 処理概要：   ログファイルに記録を書き込む場合でも1日1回だけ書き込みを行う
    ''' （ただしログファイルが
    ''' 削除されている場合はその限りではない）
    ''' </summary>
    ''' <param name="DateVal_Now">
    ''' 処理時刻
    ''' </param>
    ''' <returns>
    ''' データを書き込むか、しないか
    ''' </returns>
    ''' ------------------------------------------------------------------------------------------
    Private Function IsLogDataNothingMsg(ByVal DateVal_Now As Date) As Boolean
        ' Defaults to True, meaning write. It becomes False only when logging is on, a valid
        ' last-write date exists, that date is today or later, and the log file still exists.
        IsLogDataNothingMsg = True
        Dim Cls_DateDiff As NSDDate.NSDDateDiff = Nothing

        Try
            If Cls_DateDiff Is Nothing Then
                Cls_DateDiff = New NSDDate.NSDDateDiff
            End If

            ''特定の条件が満たされないと書き込まない。
            With ClsPub_PgInfo.Cls_SystemInfo
                If .Bln_LogFileName = True AndAlso _
                String.IsNullOrEmpty(.Str_BeforeLogFileWriteYMD) = False Then
                    ''前回書込日付が１日以上経っていれば、ログに書く。
                    If Cls_Date.IsDateData(.Str_BeforeLogFileWriteYMD) = True Then
                        ' The stored date is parsed only after IsDateData accepts it. An invalid
                        ' or empty value leaves the result True.
                        Dim DateVal_Before As Date = Cls_Date.GetDateTime(.Str_BeforeLogFileWriteYMD)

                        With Cls_DateDiff
                            ' Counts whole days from the last write to DateVal_Now. A last write
                            ' on the same day gives 0 and suppresses the line if the file exists.
                            ' A date one day earlier gives 1 and allows it. A stored future date
                            ' gives a negative value and is treated like today.
                            Dim IntVal_DateDiff As Integer = .DateDiff(DateInterval.Day, _
                                                      DateVal_Before, DateVal_Now, _
                                                      FirstDayOfWeek.Sunday, _
                                                      FirstWeekOfYear.Jan1)
                            If IntVal_DateDiff <= 0 Then
                                Using Cls_File As New NSDFile

                                    ' If the log file has been deleted, the result stays True, so
                                    ' the line is written again even on the same day.
                                    If Cls_File.IsFile(ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName) = True Then
                                        ''ファイルI存在する場合 = データなし動作済み
                                        IsLogDataNothingMsg = False

                                    End If
                                End Using

                            End If
                        End With
                    End If

                End If

            End With

        Catch ex As Exception

        Finally
            If Cls_DateDiff IsNot Nothing Then
                Cls_DateDiff = Nothing
            End If

        End Try
    End Function

    ''------------------------------------------------------------------------------------------
    ''処理概要：   現在時刻文字列を返す
    ''引数値：
    ''戻り値：     現在時刻文字列
    ''------------------------------------------------------------------------------------------
    Private Function GetNowDateTime() As String
        GetNowDateTime = Nothing
        Try
            ' Sets the time format used in every log line. If formatting throws, Nothing is
            ' returned and the log line starts with an empty time part.
            GetNowDateTime = Cls_Date.DateFormat(Now, "yyyy/MM/dd HH:mm")
        Catch ex As Exception
        Finally

        End Try
    End Function


End Module
