' Sets up the shared data-file object with one description per table, and adds or removes a
' per-user Windows startup entry for the program. InitDataFileInfo replaces ClsPub_DataFile,
' points it at the server and client folders, calls SetFileInfo to register the tables, and then
' opens the management file. SetFileInfo walks table numbers with a label-and-GoTo loop and fills
' a file description for each table it knows, taking search and help columns from
' SetSearchAndHelpInfo. In data-output mode it then writes a default output pattern for every
' registered file type that has no pattern file yet. Shared state lives in ClsPub_DataFile,
' ClsPub_Table and ClsPub_PgInfo; every method swallows exceptions and reports failure only
' through its Boolean result or a Nothing string.
Option Explicit On

Imports System.IO
Imports NSDCtrl

Public Class Cls_Main_Init
    Implements IDisposable

    ''' <summary>
    ''' Registry path of the current user's Run key; Windows starts the programs listed there at
    ''' logon, and both registry methods open this key.
    ''' </summary>
    Private StrCls_RunRegKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    ''' <summary>
    ''' Value name under the Run key that holds the program path; SetRegistryPgRun writes or deletes
    ''' it and GetRegistryPgRun reads it.
    ''' </summary>
    Private StrCls_RunRegkeyEntry As String = "CYRIBEX_DueDateControl"

#Region "★メソッド関数"
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Try
            Exit Sub
            '*****************************
        Catch ex As Exception
        End Try
    End Sub
    '*********************************************************************************
    '機能：使用するデータがサーバーにあるときのデータファイル初期設定
    '
    '*********************************************************************************
    Friend Function InitDataFileInfo(ByVal StrVal_ServerDataPath As String, ByVal StrVal_ClientDataPath As String, Optional ByVal IntVal_PgStyle As NSD_Program_Style = NSD_Program_Style.PG_DataWrite) As Boolean
        ' Starts as False, so an early Exit Try or any swallowed exception returns False.
        InitDataFileInfo = False
        Try
            ' Any previous data-file object is disposed before a new one replaces it, so calling
            ' this again starts from an empty set of table descriptions.
            If ClsPub_DataFile IsNot Nothing Then
                ClsPub_DataFile.Dispose()
                ClsPub_DataFile = Nothing
            End If
            ClsPub_DataFile = New NSDDataFile
            ClsPub_DataFile.RunVersion = NSDDataFile.NSD_DATAFILE_RUN_VERSION_STYLE.STYLE_VERSION_1_5_0
            ' If the folders cannot be set, a message is shown and no table is registered or
            ' opened.
            If ClsPub_DataFile.SetDataFolder(StrVal_ServerDataPath, StrVal_ClientDataPath) = False Then
                NSDMsgBox("プログラムで使用するデータフォルダーが設定できません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)
                Exit Try
            End If
            ' Open style is set before tables are registered and before the management file is
            ' opened.
            ClsPub_DataFile.OpenStyle = NSDDataFile.NSD_DATA_OPEN_STYLE.StartOpen_EndClose
            ' A failed SetFileInfo still lets the management file open, but the result is False.
            Dim BlnSetFileInfo As Boolean = SetFileInfo(IntVal_PgStyle, 0)
            ' The management file is opened only after SetFileInfo has registered the tables; a
            ' failed open shows a message and returns False whatever SetFileInfo gave.
            If ClsPub_DataFile.OpenFile_Management() = False Then
                NSDMsgBox("管理ファイルがオープンできません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)
                Exit Try
            End If
            ' Returns SetFileInfo's result: with folders set and the management file open, a False
            ' from SetFileInfo still gives False, and SetFileInfo itself shows no message.
            InitDataFileInfo = BlnSetFileInfo
            Exit Try
            '********************************
        Catch ex As Exception
        Finally
        End Try
    End Function
    '*********************************************************************************
    '機能：使用するNSDファイル設定処理
    '資料：なし
    '戻値：False=失敗、True=成功
    '備考：
    '*********************************************************************************
    Private Function SetFileInfo(ByVal IntVal_PgStyle As NSD_Program_Style, Optional ByVal IntVal_UsedHeaderCount As Integer = 0) As Boolean
        ' Any exception below abandons the remaining tables and the pattern step and returns
        ' False; a missing ClsPub_Table returns False before anything is changed.
        SetFileInfo = False
        Try
            If ClsPub_Table Is Nothing Then Exit Try
            ' Dot placed between the base file name and the extension.
            Dim StrTemp As String = "."
            Dim Ind As Integer = 0
            Dim StrArray() As String = Nothing

            ' ReDim without Preserve discards earlier contents and leaves four slots, 0 to 3,
            ' indexed by table number further down.
            ReDim ClsPub_Table.IntPub_TableFileNo(3)
            ' An existing list is kept, so a repeated call appends new entries after the old ones.
            If ClsPub_Table.ClsPub_OutInfoClassList Is Nothing Then
                ClsPub_Table.ClsPub_OutInfoClassList = New ArrayList
            End If

            ClsPub_DataFile.RunVersion = NSDDataFile.NSD_DATAFILE_RUN_VERSION_STYLE.STYLE_VERSION_1_5_0
            '1.8.0.2 Moved
            '*******ALL_START*******
SUB_00:
            ' Having no initializer, this variable is not reset when control jumps back to SUB_00;
            ' it starts at zero and only ever increases, which moves the loop forward.
            Dim TB_Index As NSDSystemTable.TableNo
            ' The two management tables get fixed file numbers and a "" placeholder in the
            ' output-info list, then the loop moves on without building a file description.
            Select Case TB_Index
                Case NSDSystemTable.TableNo.Tbl_ServerKanri
                    ClsPub_Table.IntPub_TableFileNo(0) = NSDDataFile.NSD_FILE_NO.File_Management

                    ClsPub_Table.ClsPub_OutInfoClassList.Add("")
                    TB_Index += 1
                    GoTo SUB_00
                Case NSDSystemTable.TableNo.Tbl_ClientKanri
                    ClsPub_Table.IntPub_TableFileNo(1) = NSDDataFile.NSD_FILE_NO.File_ClientManagement

                    ClsPub_Table.ClsPub_OutInfoClassList.Add("")
                    TB_Index += 1
                    GoTo SUB_00
                Case Else

            End Select
            '1.8.9.0 Moved
            Dim DataFileInfo As New NSDDataFile.NSD_DataFileInfo
            ' These declarations have initializers, so they run again on every jump back to
            ' SUB_00: each table starts with a fresh description, an empty base name and the
            ' unique-key switch back on True.
            Dim BaseFileName As String = Nothing           '拡張子を除くファイル名
            Dim FileExtension As String = "CYRIBEX"        'データファイル拡張子
            Dim FileTypes(0) As Type                       'レコードクラスの型
            Dim FileTypeIndex As Integer = 0               'レコードクラスの型の位置
            Dim SetUniqueInfoSw As Boolean = True          '重複データチェック
            DataFileInfo.Name = ClsPub_Table.TableName.GetTableName(TB_Index)
            DataFileInfo.TableNo = CInt(TB_Index)
            ' Default block size; the message table raises it to 2048 below.
            DataFileInfo.OneDataBlockSize = 512
            DataFileInfo.LastWriteDayFieldName = StrPub_Field_Name_DataInputLastDay
            DataFileInfo.InitFolderStyle = NSDDataFile.NSD_DataFileInfo.NSD_DATAFILE_INIT_FOLDER_STYLE.STYLE_Index
            ' Known tables are built here; numbers above 3 end the loop and any other number is
            ' skipped. The two named cases come before Is > 3, so they are built whatever their
            ' number.
            Select Case TB_Index
                Case NSDSystemTable.TableNo.Tbl_ZipCode
                    BaseFileName = "ZipCode01"
                    DataFileInfo.Folder = GetSystemInfoFolder(NSD_SystemInfoFolder_No.Info_Zip)    'データの入っているフォルダ
                    DataFileInfo.DataTableStyle = NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER
                    DataFileInfo.CountSpecifyFieldName = ""
                    DataFileInfo.CountSpecifyFieldDispName = ""

                    '1.8.7.0 Changed
                    DataFileInfo.FileNo = NSDDataFile.NSD_FILE_NO.File_ZipCode01
                    DataFileInfo.SetMasterDefaultDenpyouStyle()  'マスタのみ設定


                    ' Single record type, stored in slot 0 of a one-element type array.
                    FileTypes(FileTypeIndex) = GetType(NSDSystemTable.NSDTbl_ZipCode)
                    DataFileInfo.FileType = FileTypes
                    DataFileInfo.FileClass = New NSDSystemTable.NSDTbl_ZipCode

                    ' The zip code table gets no duplicate-key check.
                    SetUniqueInfoSw = False
                    '1.8.7.0 End
                Case NSDSystemTable.TableNo.Tbl_MessageInfo
                    BaseFileName = "MessageInfo01"
                    DataFileInfo.Folder = GetSystemInfoFolder(NSD_SystemInfoFolder_No.Info_Message)    'データの入っているフォルダ
                    DataFileInfo.DataTableStyle = NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_SOURCE
                    DataFileInfo.CountSpecifyFieldName = StrPub_Field_Name_No
                    DataFileInfo.CountSpecifyFieldDispName = "スケジュール№"

                    '1.8.7.0 Changed
                    DataFileInfo.FileNo = NSDDataFile.NSD_FILE_NO.File_Master_03
                    DataFileInfo.SetMasterDefaultDenpyouStyle()  'マスタのテーブルのみ設定

                    FileTypes(FileTypeIndex) = GetType(NSDSystemTable.NSDTbl_MessageInfo)
                    DataFileInfo.FileType = FileTypes
                    DataFileInfo.FileClass = New NSDSystemTable.NSDTbl_MessageInfo

                    DataFileInfo.CrLf_FieldNames = "Str_Text"
                    ' The message table uses 2048-byte blocks instead of the default 512.
                    DataFileInfo.OneDataBlockSize = 2048
                    '1.8.7.0 End
                Case Is > 3
                    ' The description built for this number is not used, so it is disposed before
                    ' jumping to the pattern step.
                    DataFileInfo.Dispose()
                    GoTo SUB_OUTINFO
                Case Else
                    ' Numbers with no case of their own are skipped and the next number is tried.
                    TB_Index += 1
                    GoTo SUB_00
            End Select

            '拡張子付きの物理ネーム
            DataFileInfo.FileName = BaseFileName & StrTemp & FileExtension

            ' For example, the base name "ZipCode01" gives
            ' "ZipCode01.CYRIBEX" and "ZipCode01_SManagement.CYRIBEX".
            DataFileInfo.SearchManagementFileName = BaseFileName & "_SManagement" & StrTemp & FileExtension

            'Get User Command and Help Information
            Dim ClientSearchInfo As NSDSystemTable.NSDSearch_ItemName() = ClsPub_Table.GetSearchInfoNameItem(TB_Index, FileTypeIndex)

            ' Filled by SetSearchAndHelpInfo with one key setting and one display layout per
            ' search item; that call's result is not checked.
            Dim ClientMemorySearchInfo As NSDDataFile.NSD_MEMORY_SEARCH_INFO = New NSDDataFile.NSD_MEMORY_SEARCH_INFO
            Dim UniqueDataFieldInfo As New NSDDataFile.NSD_UNIQUEDATA_FIELD_INFO
            ' Must come after SearchManagementFileName is set above, because every key setting
            ' copies that name from DataFileInfo.
            SetSearchAndHelpInfo(DataFileInfo, BaseFileName, ClientSearchInfo, ClientMemorySearchInfo)

            DataFileInfo.SearchInfo = ClientMemorySearchInfo.SearchNameInfo
            DataFileInfo.SearchHelpDispInfo = ClientMemorySearchInfo.SearchDispNameInfo
            DataFileInfo.MemoryOrFileSearch = False

            ' The unique key is the first search item, so this branch needs at least one search
            ' item; an empty or missing list throws here and the Catch returns False.
            If SetUniqueInfoSw Then
                'GetData Field and Name 1.4.9.0
                Dim KeyFieldDispName As String = ClientSearchInfo(0).DispName
                Dim KeyFieldName As String = ClientSearchInfo(0).InsideName
                '---
                UniqueDataFieldInfo.AddUniqueInfo(DataFileInfo, KeyFieldDispName, KeyFieldName)
                'Unique 1.4.9.0
                DataFileInfo.UniqueDataFieldInfo = UniqueDataFieldInfo
            Else
                DataFileInfo.UniqueDataFieldInfo = Nothing
            End If

            '1.9.0.0 Moved
            If (IntVal_PgStyle And Cls_Main_Init.NSD_Program_Style.PG_DataOut) <> 0 Then
                '出力情報設定（計上/Table）
                '1.8.7.0
                If DataFileInfo.FileType.Length = 1 Then
                    ' A table with one record type adds its output info directly; several types
                    ' are wrapped in an ArrayList, which the pattern step tells apart with TypeOf.
                    ClsPub_Table.ClsPub_OutInfoClassList.Add(ClsPub_Table.GetOutInfoName(TB_Index, 0))
                Else
                    Dim IndexFileType As Integer
                    Dim ClsLoc_OutInfoClass As New ArrayList
                    For IndexFileType = 0 To DataFileInfo.FileType.Length - 1
                        ClsLoc_OutInfoClass.Add(ClsPub_Table.GetOutInfoName(TB_Index, IndexFileType))
                    Next
                    ClsPub_Table.ClsPub_OutInfoClassList.Add(ClsLoc_OutInfoClass)
                    '1.8.7.0 End
                End If
            End If

            ' Records the file number in the slot for this table number.
            ClsPub_Table.IntPub_TableFileNo(CInt(TB_Index)) = DataFileInfo.FileNo
            ' Registers the finished description with the data file, then the loop continues with
            ' the next table number.
            ClsPub_DataFile.SetFileInfo(DataFileInfo)
            TB_Index += 1
            GoTo SUB_00

SUB_OUTINFO:
            '出力パターンファイルの初期作成
            If IsFolder(ClsPub_PgInfo.Str_SystemClientDataFolder) AndAlso (IntVal_PgStyle And Cls_Main_Init.NSD_Program_Style.PG_DataOut) <> 0 Then
                Dim StrOutFolder As String = ClsPub_PgInfo.Str_SystemClientDataFolder
                If Not StrOutFolder.EndsWith(CStr(Path.DirectorySeparatorChar)) Then
                    StrOutFolder &= CStr(Path.DirectorySeparatorChar)
                End If
                StrOutFolder &= ClsPub_Table.CstClsStr_OutInfo_FolderName
                ' Walks the registered tables in UseTableName order and uses the same position to
                ' read ClsPub_OutInfoClassList, so both lists must have been filled in the same
                ' table order.
                For IndexTable As Integer = 0 To ClsPub_DataFile.UseTableName.Count - 1
                    Dim IntFileNo As Integer = CInt(CType(ClsPub_DataFile.UseTableName(IndexTable), NSDDataFile.NSD_DataFileInfoName).FileNo)
                    ' Only the listed table styles get output patterns; any other style goes on to
                    ' the next table.
                    Select Case ClsPub_DataFile(CType(IntFileNo, NSDDataFile.NSD_FILE_NO)).DataTableStyle
                        Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER
                        Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_DENPYOU
                        Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_Sub
                        Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_LINK_MASTER
                        Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_SOURCE
                        Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_DENPYOU_MEISAI
                        Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_Sub_List
                        Case Else
                            Continue For
                    End Select
                    ' One pattern file is made for each record type of the file.
                    Dim IntMaxFileType As Integer = ClsPub_DataFile(CType(IntFileNo, NSDDataFile.NSD_FILE_NO)).FileType.Length - 1
                    For IndexType As Integer = 0 To IntMaxFileType
                        Dim StrPatternFile As String = ClsPub_Table.GetPatternFileName(IntFileNo, IndexType, Nothing, True)
                        ' An existing pattern file is left as it is; only missing ones are
                        ' created.
                        If Not IsFile(StrPatternFile) Then
                            Using ClsOutPattern As New NSDClass.NSD_OutPatternInfo
                                ' The first output file of a new pattern takes the suffix "0001".
                                Dim StrOutFileName As String = ClsPub_Table.CstClsStr_OutInfo_FileName & "0001"
                                Dim IntOnCount As Integer = 0
                                Dim ClsOutItem As NSDSystemTable.NSDOut_ItemName() = Nothing
                                If TypeOf ClsPub_Table.ClsPub_OutInfoClassList(IndexTable) Is ArrayList Then
                                    ' A record type with no output info is skipped; Continue For
                                    ' moves to the next record type.
                                    If ClsPub_Table.ClsPub_OutInfoClassList(IndexTable).Item(IndexType) Is Nothing Then Continue For
                                    ClsOutItem = ClsPub_Table.ClsPub_OutInfoClassList(IndexTable).Item(IndexType).Items
                                Else
                                    ClsOutItem = ClsPub_Table.ClsPub_OutInfoClassList(IndexTable).Items
                                End If
                                ' First pass counts the items switched on by default, so the array
                                ' below can be sized exactly.
                                For IndexItem As Integer = 0 To ClsOutItem.Length - 1
                                    If ClsOutItem(IndexItem).DefaultOnOff Then
                                        IntOnCount += 1
                                    End If
                                Next
                                Dim ClsOutItemNames As New NSDSystemTable.NSDOut_ItemNames
                                ' With no default items the bound is -1, which gives an empty
                                ' array and not an error.
                                ReDim ClsOutItemNames.Items(IntOnCount - 1)
                                IntOnCount = 0
                                ' Second pass copies the switched-on items in their original
                                ' order.
                                For IndexItem As Integer = 0 To ClsOutItem.Length - 1
                                    If ClsOutItem(IndexItem).DefaultOnOff Then
                                        ClsOutItemNames.Items(IntOnCount) = New NSDSystemTable.NSDOut_ItemName
                                        ClsOutItemNames.Items(IntOnCount) = ClsOutItem(IndexItem)
                                        IntOnCount += 1
                                    End If
                                Next
                                ClsPub_Table.Write_OutInfo(ClsPub_Table.GetPatternFileName(IntFileNo, IndexType, StrOutFileName, True), ClsOutItemNames)
                                ' The pattern records the full item count, not the count switched
                                ' on: with 10 items and 4 on by default, the output info holds 4
                                ' items and the pattern entry holds 10.
                                ClsOutPattern.AddItem("パターン1", StrOutFileName, ClsOutItem.Length)
                                ClsOutPattern.Write_PatternList(StrPatternFile, ClsOutPattern)
                            End Using
                        End If
                    Next
                Next
            End If
            ' Reached only after every table is registered and the pattern step has finished or
            ' been skipped.
            SetFileInfo = True
        Catch ex As Exception
        Finally
        End Try
    End Function

    Private Function SetSearchAndHelpInfo(ByVal ClsVal_DataFileInfo As NSDDataFile.NSD_DataFileInfo, ByVal StrVal_FileName As String, ByVal ClsVal_Item() As NSDSystemTable.NSDSearch_ItemName, ByRef ClsRef_MemorySearchInfo As NSDDataFile.NSD_MEMORY_SEARCH_INFO) As Boolean
        ' A Nothing item list returns True with nothing added; otherwise each item adds one key
        ' setting and one display layout.
        SetSearchAndHelpInfo = False
        Dim StrAry_FieldName() As String = Nothing

        Try
            Dim Ind As Integer
            Dim StrAryTemp_Info() As String = Nothing
            If ClsVal_Item IsNot Nothing Then
                For Ind = 0 To ClsVal_Item.Length - 1

                    Dim ClsTemp_KeyInfo As New NSDDataFile.NSD_SEARCH_KEY_SETTING_INFO
                    Dim ClsTemp_DispInfo As New NSDDataFile.NSD_SEARCH_DATA_DISPLAY_NAME_INFO

                    '更新前、引数は検索ヘルプ管理用フィールドNOを検索キータブル№として使用しないテーブルにて行っている
                    With ClsTemp_KeyInfo
                        ' Each key field copies its source string, and an empty or Nothing source
                        ' becomes Nothing.
                        If Not String.IsNullOrEmpty(ClsVal_Item(Ind).DispName) Then
                            .SearchName = CStr(ClsVal_Item(Ind).DispName.Clone)
                        Else
                            .SearchName = Nothing
                        End If
                        If Not String.IsNullOrEmpty(ClsVal_Item(Ind).InsideName) Then
                            .SearchKeyNames = CStr(ClsVal_Item(Ind).InsideName.Clone)
                        Else
                            .SearchKeyNames = Nothing
                        End If
                        If Not String.IsNullOrEmpty(ClsVal_Item(Ind).SettingLength) Then
                            .SearchKeySettingLength = CStr(ClsVal_Item(Ind).SettingLength.Clone)
                        Else
                            .SearchKeySettingLength = Nothing
                        End If
                        If Not String.IsNullOrEmpty(ClsVal_Item(Ind).SearchKeyDataStyle) Then
                            .SearchKeyDataStyle = CStr(ClsVal_Item(Ind).SearchKeyDataStyle.Clone)
                        Else
                            .SearchKeyDataStyle = Nothing
                        End If
                        If Not String.IsNullOrEmpty(ClsVal_Item(Ind).InsideSearchStyle) Then
                            .SearchKeySearchStyles = CStr(ClsVal_Item(Ind).InsideSearchStyle.Clone)
                        Else
                            .SearchKeySearchStyles = Nothing
                        End If
                        '1.4.0.0 End
                        '1.4.9.0
                        .SearchKeyManagementFileName = ClsVal_DataFileInfo.SearchManagementFileName
                        ' For example, "MessageInfo01" with item 2 gives
                        ' "MessageInfo01_Key2.CYRIBEX".
                        .SearchKeyFileName = StrVal_FileName & "_Key" & CStr(Ind) & ".CYRIBEX"
                        ' Key searches compare text with the current culture and ignore case.
                        .SearchOption = New NSDDataFile.NSD_ADD_SEARCH_KEY_ARGUMENT_OPTION
                        .SearchOption.Int_ComparisonType = StringComparison.CurrentCultureIgnoreCase
                    End With

                    With ClsTemp_DispInfo
                        ' Every display array gets one slot per search item; slot 0 holds the
                        ' current item and the others follow in their original order, so with 3
                        ' items and Ind = 1 the order is 1, 0, 2.
                        ReDim .DispNames(ClsVal_Item.Length - 1)
                        ReDim .FieldNames(ClsVal_Item.Length - 1)
                        ReDim .Width(ClsVal_Item.Length - 1)
                        ReDim .MainDispNames(ClsVal_Item.Length - 1)
                        ReDim .SubDispNames(ClsVal_Item.Length - 1)
                        ReDim .DispListStyle(ClsVal_Item.Length - 1)
                        ReDim .HelpReturnValueField(ClsVal_Item.Length - 1)
                        ReDim .HelpListTableNo(ClsVal_Item.Length - 1)
                        ReDim .HelpValueField(ClsVal_Item.Length - 1)
                        ReDim .InsideSearchStyle(ClsVal_Item.Length - 1)
                        ReDim .DispDataStyle(ClsVal_Item.Length - 1)
                        ReDim .SettingLength(ClsVal_Item.Length - 1)
                        ReDim .DispDataInfo(ClsVal_Item.Length - 1)
                        Dim ArrayIndex As Integer = 0
                        .DispNames(ArrayIndex) = CStr(ClsVal_Item(Ind).DispName.Clone)
                        ' Only the part of InsideName before the first comma becomes the field
                        ' name: "A,B" gives "A".
                        StrAryTemp_Info = ClsVal_Item(Ind).InsideName.Split(CChar(","))
                        Dim FieldInfoIndex As Integer = 0
                        .FieldNames(ArrayIndex) = StrAryTemp_Info(FieldInfoIndex)
                        .Width(ArrayIndex) = ClsVal_Item(Ind).DispWidth
                        ' Main and sub names, help list table and help value field are filled only
                        ' for the leading column; the other columns leave these slots empty.
                        If ClsVal_Item(Ind).MainDispName IsNot Nothing Then .MainDispNames(ArrayIndex) = CStr(ClsVal_Item(Ind).MainDispName.Clone)
                        If ClsVal_Item(Ind).SubDispName IsNot Nothing Then .SubDispNames(ArrayIndex) = CStr(ClsVal_Item(Ind).SubDispName.Clone)
                        .DispListStyle(ArrayIndex) = CInt(ClsVal_Item(Ind).DispListStyle)
                        .HelpReturnValueField(ArrayIndex) = ClsVal_Item(Ind).HelpReturnValueField

                        '1.8.5.0
                        .HelpListTableNo(ArrayIndex) = CInt(ClsVal_Item(Ind).HelpListTableNo)
                        '1.8.5.0 End

                        If ClsVal_Item(Ind).HelpValueField IsNot Nothing Then .HelpValueField(ArrayIndex) = CStr(ClsVal_Item(Ind).HelpValueField.Clone)
                        If ClsVal_Item(Ind).InsideSearchStyle IsNot Nothing Then .InsideSearchStyle(ArrayIndex) = CStr(ClsVal_Item(Ind).InsideSearchStyle.Clone)
                        .DispDataStyle(ArrayIndex) = CInt(ClsVal_Item(Ind).DispDataStyle)
                        If ClsVal_Item(Ind).SettingLength IsNot Nothing Then .SettingLength(ArrayIndex) = CStr(ClsVal_Item(Ind).SettingLength.Clone)
                        If ClsVal_Item(Ind).DispDataInfo IsNot Nothing Then .DispDataInfo(ArrayIndex) = ClsVal_Item(Ind).DispDataInfo
                        ' Fills the remaining columns, skipping the item already placed in slot 0.
                        For ItemIndex As Integer = 0 To ClsVal_Item.Length - 1
                            If ItemIndex <> Ind Then
                                ArrayIndex += 1
                                .DispNames(ArrayIndex) = CStr(ClsVal_Item(ItemIndex).DispName.Clone)
                                StrAryTemp_Info = ClsVal_Item(ItemIndex).InsideName.Split(CChar(","))
                                .FieldNames(ArrayIndex) = StrAryTemp_Info(0)
                                .Width(ArrayIndex) = ClsVal_Item(ItemIndex).DispWidth
                                .DispListStyle(ArrayIndex) = CInt(ClsVal_Item(ItemIndex).DispListStyle)
                                .HelpReturnValueField(ArrayIndex) = ClsVal_Item(ItemIndex).HelpReturnValueField
                                .DispDataStyle(ArrayIndex) = CInt(ClsVal_Item(ItemIndex).DispDataStyle)
                                '1.8.0.0 以下２行追加
                                .SettingLength(ArrayIndex) = ClsVal_Item(ItemIndex).SettingLength
                                .DispDataInfo(ArrayIndex) = ClsVal_Item(ItemIndex).DispDataInfo
                                '1.8.0.0 End
                            End If
                        Next
                    End With

                    ' Stores the key setting together with its display layout, one pair per item.
                    ClsRef_MemorySearchInfo.AddSearchKeyAndDispInfo(ClsTemp_KeyInfo, ClsTemp_DispInfo)
                Next
            End If

            SetSearchAndHelpInfo = True
            Exit Try
            '********************************
        Catch ex As Exception
        Finally
        End Try
    End Function
    '*********************************************************************************
    '機能：マイグループ情報の設定処理
    '
    '*********************************************************************************
    Private Function SetInit_MyCustomerGroupInfo() As Boolean
        SetInit_MyCustomerGroupInfo = False
        Try
            Exit Try
            '*****************************
        Catch ex As Exception
        Finally
        End Try
    End Function
    '*********************************************************************************
    '機能：レジストリへのプログラム登録処理設定（PCから使用されていない環境の時は使用しない）
    '
    '*********************************************************************************
    Friend Function SetRegistryPgRun(ByVal BlnVal_SetOrDelete As Boolean, ByVal StrVal_AppPath As String) As Boolean
        SetRegistryPgRun = False
        Try
            ' Opens the Run key for writing; if it cannot be opened, RegKey is Nothing, the next
            ' call throws and the Catch returns False.
            Using RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(StrCls_RunRegKey, True)

                If BlnVal_SetOrDelete Then
                    ' True writes the program path under the value name, replacing any earlier
                    ' path.
                    RegKey.SetValue(StrCls_RunRegkeyEntry, StrVal_AppPath)
                Else
                    ' False deletes the value only if it exists, so removing an absent entry still
                    ' returns True.
                    If RegKey.GetValue(StrCls_RunRegkeyEntry) IsNot Nothing Then
                        RegKey.DeleteValue(StrCls_RunRegkeyEntry, False)
                    End If
                End If
            End Using
            SetRegistryPgRun = True
        Catch ex As Exception
        Finally
        End Try
    End Function
    '*********************************************************************************
    '機能：レジストリへのプログラム登録内容取得（PCから使用されていない環境の時は使用しない）
    '
    '*********************************************************************************
    Friend Function GetRegistryPgRun() As String
        GetRegistryPgRun = Nothing
        Try
            ' Opened with write access even though this method only reads.
            Using RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(StrCls_RunRegKey, True)
                ' An exception here leaves the result as Nothing.
                GetRegistryPgRun = CStr(RegKey.GetValue(StrCls_RunRegkeyEntry))
            End Using
        Catch ex As Exception
        Finally
        End Try
    End Function
#End Region

#Region "★列挙定数"
    ''' <summary>
    ''' 現在使用されているプログラム状態　多重ネットからの呼出し禁止
    ''' </summary>
    Enum NSD_Program_Style
        ''' <summary>
        ''' Values are powers of two, so styles can be combined with Or and tested with And, as
        ''' SetFileInfo does for PG_DataOut.
        ''' </summary>
        PG_UnKnown = 0                'データファイル.OUT（不明）
        PG_DataWrite = 1              'データファイル.OUT（データのファイル登録/修正/保守）
        PG_DataOut = 2                'データファイル.OUT（データの抽出及び加工）
        PG_DataPrint = 4              'データファイル.OUT（データの印字処理）
    End Enum
#End Region

End Class
