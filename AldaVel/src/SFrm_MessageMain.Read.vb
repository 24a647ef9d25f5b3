' Loads one message record into the form's controls and prepares those controls beforehand.
' Disp_SearchData finds a record number in one of two ways: by index into the cached search key
' list, or by asking the data file for the first, last or numbered key. It then hands that number
' to DataReadAndDisp. DataReadAndDisp reads the record, copies each table's data into its
' controls, restores the line color and search key text boxes, and keeps the read IDs and change
' counts. Init_Control builds the control info for the message table and creates the system table
' writer once.
Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

#Region " 変数定義 "

    '検索キーの情報

    ' 最後に読込まれたレコードNO

    ' 表示データ番目 

    '書込みを可能にする

    ' データの読込みまたは消去中

    '************* ユーザー定義構造体 ***************
#Region " LineColorInfo "
#End Region  ' LineColorInfo
#End Region  'End 変数定義

#Region " 制御情報 Public "
#End Region

#Region "【データ表示関係】(PG_Message)"
    ''' <summary>
    ''' 指定されたデータを読込みます
    ''' </summary>
    ''' <param name="IntVal_SearchStyle">データを見つける方法</param>
    ''' <param name="IntVal_DataNo">検索キーリストの時に使用</param>
    ''' <remarks></remarks>
    Private Sub Disp_SearchData(ByVal IntVal_SearchStyle As NSDClass.NSD_PG_SearchDataNoStyle, _
                                        ByVal IntVal_DataNo As Integer)
        Try

            ' Without file information there is nothing to search, so the method returns silently
            ' and shows no message.
            If Cls_FileInfo Is Nothing = True Then Exit Sub

            Dim BlnP_Result As Boolean
            Dim InfInp_SearchKey As NSDDataFile.NSD_SEARCH_DATA_NAME_INFO = Cls_FileInfo.SearchInfo(IntCls_SearchInfoNo)

            Dim IntP_RecodeNo As Long = 0

            ' With no cached key list, the key comes from the data file; otherwise the cached list
            ' is indexed directly by IntVal_DataNo.
            If Cls_SearchKeyList Is Nothing = True OrElse Cls_SearchKeyList.Length = 0 Then
                Select Case IntVal_SearchStyle
                    Case NSDClass.NSD_PG_SearchDataNoStyle.Data_First

                        ' Cleared first so a key left by an earlier read cannot pass the Nothing
                        ' check below as this call's result.
                        Cls_SearchKey = Nothing
                        BlnP_Result = ClsPub_DataFile.GetFirstSearchKeyData(InfInp_SearchKey, _
                                                                                NSDDataFile.NSD_DATA_USE_KIND.USE_OK, _
                                                                                IntCls_SearchInfoNo, _
                                                                                Cls_FileInfo, _
                                                                                Cls_SearchKey)


                    Case NSDClass.NSD_PG_SearchDataNoStyle.Data_Last

                        Cls_SearchKey = Nothing
                        BlnP_Result = ClsPub_DataFile.GetLastSearchKeyData(InfInp_SearchKey, _
                                                                                NSDDataFile.NSD_DATA_USE_KIND.USE_OK, _
                                                                                IntCls_SearchInfoNo, _
                                                                                Cls_FileInfo, _
                                                                                Cls_SearchKey)

                    ' Any style other than first or last is treated as a numbered lookup using
                    ' IntVal_DataNo.
                    Case Else


                        Cls_SearchKey = Nothing
                        BlnP_Result = ClsPub_DataFile.GetSelectNoSearchKeyData(InfInp_SearchKey, _
                                                                                NSDDataFile.NSD_DATA_USE_KIND.USE_OK, _
                                                                                IntCls_SearchInfoNo, _
                                                                                Cls_FileInfo, _
                                                                                IntVal_DataNo, _
                                                                                Cls_SearchKey)


                End Select

                If BlnP_Result = True Then

                    ' A True return with no key object still counts as failure, so a record number
                    ' is only taken from a real key.
                    If Cls_SearchKey Is Nothing = False Then
                        IntP_RecodeNo = Cls_SearchKey.Int64_RecodeNo
                    Else
                        BlnP_Result = False
                    End If

                End If

            Else
                ' Bounds check on the cached list. For example, with 3 keys, DataNo 2 passes
                ' (3-1>=2) and DataNo 3 fails, which leads to the "no data" message.
                If Cls_SearchKeyList.Length - 1 >= IntVal_DataNo Then
                    IntP_RecodeNo = Cls_SearchKeyList(IntVal_DataNo).Int64_RecodeNo
                    BlnP_Result = True
                Else
                    BlnP_Result = False
                End If
            End If


            If BlnP_Result = True Then

                ' Reset so that only a successful DataReadAndDisp leaves the result True.
                BlnP_Result = False

                ' DataReadAndDisp swallows its own exceptions and returns False, so any read error
                ' shows up here as the "cannot read" message.
                If DataReadAndDisp(IntP_RecodeNo) = True Then
                    BlnP_Result = True
                End If

                If BlnP_Result = False Then

                    Mdl_Msg.NSDMsgBox("データが読み込めません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, Nothing)
                    Me.Refresh()

                End If

            Else

                Mdl_Msg.NSDMsgBox("データがありません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, Nothing)
                Me.Refresh()

            End If


        Catch ex As Exception
            ' Exceptions raised here, such as from the search calls, are reported with their
            ' message text instead of propagating.
            Call NSDMsgBox("データの表示に失敗しました。" & vbCrLf & ex.Message, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        End Try


    End Sub
#End Region

#Region "【読み書き関係】(PG_Message)"
    Private Function DataReadAndDisp(ByVal Int64Val_RecodeNo As Long) As Boolean

        ' Stays False unless every step below completes, because an exception skips the True
        ' assignment at the end.
        DataReadAndDisp = False

        Try
            ' Both flags stay True for the whole read, and the Finally block clears them whether
            ' the read succeeds or throws.
            BlnCls_WriteEnabledBlock = True
            BlnCls_ClearOrReadData = True

            Dim InfP_Data As New NSD_PG_DataReadWriteInfo
            Call Init_DataReadWriteInfo(InfP_Data)

            Dim Int64P_DenpyoNolist() As Long = Nothing
            Dim Int64P_ReadDataIDList() As Long = Nothing
            Dim IntP_ChangeCountList() As Integer = Nothing
            If ClsPub_DataFile.Read_DataFile(InfP_Data.Obj_ClsData, _
                                           IntP_ChangeCountList, _
                                           InfP_Data.Int_TableFileNoList, _
                                           Int64Val_RecodeNo, _
                                           Int64P_DenpyoNolist, _
                                           Int64P_ReadDataIDList, _
                                           Nothing) = True Then

                ' Each data object read from the file is pushed into the controls of its matching
                ' control table entry.
                For IntL_CtrlDataNo As Integer = 0 To InfP_Data.Obj_ClsData.Length - 1
                    Dim IntP_Index As Integer = 0

                    SetAnyCtrlToDataBuffer(NSDClass.NSD_PG_SetCtrlBuffStyle.BufferToCtrl, InfP_Data.Int_CtrlTableInfoList(IntL_CtrlDataNo), Int64P_ReadDataIDList(IntP_Index), InfP_Data.Obj_ClsData(IntL_CtrlDataNo), True)

                Next IntL_CtrlDataNo

                ' The first data object is treated as the message info record; if it is of another
                ' type, the cast throws and the function returns False.
                Dim ClsP_MessageInfo As NSDSystemTable.NSDTbl_MessageInfo = CType(InfP_Data.Obj_ClsData(0), NSDSystemTable.NSDTbl_MessageInfo)

                ' The current and starting colors both take the stored list color, so the color
                ' counts as unchanged right after a read.
                Cls_LineColorInfo.NowColor = ClsP_MessageInfo.Str_ListColor
                Cls_LineColorInfo.StartColor = ClsP_MessageInfo.Str_ListColor
                Btn_LineColor.BackColor = Cls_LineColorInfo.Cls_NowColor
                ClsP_MessageInfo = Nothing
                UsedChangeCtrl(True)

                '表示用の検索キーを表示
                Dim StrP_Data() As Object = Nothing
                ' Fills StrP_Data with the record's values for the current search info's field
                ' names.
                Call ClsPub_DataFile.GetSearchKeyDataValue(InfP_Data.Obj_ClsData(0), _
                                             Cls_FileInfo.SearchInfo(IntCls_SearchInfoNo).FieldNames, _
                                             StrP_Data)

                ' One search text box is filled per key value, in field order.
                For IntL_SearchKeyNo As Integer = 0 To StrP_Data.Length - 1

                    Cls_SearchTextBox(IntL_SearchKeyNo).SetTextBox.Text = CStr(StrP_Data(IntL_SearchKeyNo))

                Next


                ' Copies of the read IDs and change counts for the record now shown are kept on
                ' the form.
                Int64Cls_ReadDataID = CType(Int64P_ReadDataIDList.Clone, Long())
                Int32Cls_ChangeCount = CType(IntP_ChangeCountList.Clone, Integer())

                Enabled_CheckBoxRefresh(IntPrv_MainCtrlInfoNo)
                SetLbl_EditKind()

                '表示データ番号
                IntCls_DispDataNo = CInt(NUD_DispData.Value)


                ' Marks the look-folder key flag only when a key array exists.
                If Cls_KeyInfo Is Nothing = False Then
                    Cls_KeyInfo(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_LookFolder) = True
                End If


                DataReadAndDisp = True
            End If

        Catch ex As Exception
        Finally
            ' Cleared in Finally so a failed read never leaves writing blocked or the read/clear
            ' state set.
            BlnCls_WriteEnabledBlock = False
            BlnCls_ClearOrReadData = False
        End Try

    End Function
#End Region

#Region "【オブジェクト生成 破棄】"
    ''' <summary>
    ''' コントロールのイニシャル
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Init_Control()
        Try

            'StdControlの過去生成処理
            Call Init_StdControl()

            Dim IntL_LoopNo As Integer
            ' When missing, the info is created with one-element arrays, so the loop below then
            ' runs for a single table index.
            If Cls_MainCtrlInfo Is Nothing = True Then
                Cls_MainCtrlInfo = New NSD_DenpyoDataInfo.NSD_AnyTableOneCtrlInfo
                With Cls_MainCtrlInfo
                    ReDim .Cls_OneTableInfo(0)
                    ReDim .Int_TableNo(0)
                    ReDim .Bln_Used(0)
                    ReDim .Int64_DataRecodeNo(0)
                    ReDim .Cls_LinkItemTextIndexNo(0)

                End With
            End If

            ReDim Cls_LastInputTextBoxCheck(0)
            IntL_LoopNo = 0

            ' Visits every table slot, creating any missing per-table info and link list so later
            ' code can index them without Nothing checks.
            For IntL_TableNo As NSD_PG_CtrlTableInfo = CType(0, NSD_PG_CtrlTableInfo) To CType(Cls_MainCtrlInfo.Cls_OneTableInfo.Length - 1, NSD_PG_CtrlTableInfo)

                If Cls_MainCtrlInfo.Cls_OneTableInfo(IntL_TableNo) Is Nothing = True Then
                    Cls_MainCtrlInfo.Cls_OneTableInfo(IntL_TableNo) = New NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo
                    ' Only slots created here are marked unused; slots that already exist keep
                    ' their flag.
                    Cls_MainCtrlInfo.Bln_Used(IntL_TableNo) = False
                End If

                If Cls_MainCtrlInfo.Cls_LinkItemTextIndexNo(IntL_TableNo) Is Nothing = True Then
                    Cls_MainCtrlInfo.Cls_LinkItemTextIndexNo(IntL_TableNo) = New ArrayList
                End If

                ' Only the message info slot is given a system table number.
                Select Case IntL_TableNo

                    Case NSD_PG_CtrlTableInfo.Table_MessageInfo
                        Cls_MainCtrlInfo.Int_TableNo(IntL_TableNo) = NSDSystemTable.TableNo.Tbl_MessageInfo


                End Select
            Next


            ' The writer is created and initialised once and then kept across later calls.
            If Cls_SystemTableWrite Is Nothing Then
                Cls_SystemTableWrite = New NSDSystemTableWrite
                Cls_SystemTableWrite.Init_InputInfo(Nothing, -1, -1)
            End If

            Call Init_MessageInfoControl(NSD_PG_CtrlTableInfo.Table_MessageInfo)

            Dim IntL_CheckNo As Integer
            ' Scans from the end, so the highest-index non-Nothing entry becomes the last input
            ' text box; if every entry is Nothing, the current value is left as it is.
            For IntL_CheckNo = Cls_LastInputTextBoxCheck.Length - 1 To 0 Step -1
                If Cls_LastInputTextBoxCheck(IntL_CheckNo) Is Nothing = False Then
                    Cls_LastInputTextBox = Cls_LastInputTextBoxCheck(IntL_CheckNo)
                    Exit For
                End If
            Next

            '終了コントロールのコントロール処理
            Call Init_End_StdControl()

        Catch ex As Exception
            ' Any failure during setup is reported to the user and not rethrown, so the form can
            ' still open with partly initialised controls.
            Call NSDMsgBox("画面の初期設定に失敗しました。" & vbCrLf & ex.Message, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        End Try
    End Sub
#End Region

End Class
