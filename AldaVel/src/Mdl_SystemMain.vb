' Startup and shutdown routines, plus the shared settings that the rest of the program reads.
' SetDefaultPgInfo builds the program and system settings file names and seeds the code-width
' arrays. Unless the program was started in reset mode, it then calls ReadProgramIni, which loads
' three XML layers: the program file, the system file under the data folder, and the client file
' under the client folder. WriteProgramIni writes the same three layers back, retrying each one.
' IsSetOkMainDataFolder must succeed at startup before data is used, and Pg_End_Dispose releases
' the shared objects at exit. Get_AutoNoCount zero-pads codes to a per-table width, and both
' SetAutoNoCount overloads apply it to the matching text box.
Imports NSDCtrl

''' <summary>
''' As a Module, every member here is shared program-wide, and several methods also read and write
''' Mdl_Common.ClsPub_PgInfo directly instead of their parameter.
''' </summary>
Module Mdl_SystemMain
#Region "項目　：システム内で共通で利用する項目名称"
#End Region
#Region "定数宣言"
#Region "システム内共通定数"

    ''' <summary>伝票スタイル</summary>
    Public CstIntPub_DStyle_Unknown As Integer = 0
    ''' <summary>
    ''' Slip style codes: 0 marks an unknown style, 1 to 4 are the manifest styles, and
    ''' CstIntPub_DStyle_NyukinDenpyou sits apart at 100 so it cannot clash with later manifest
    ''' numbers.
    ''' </summary>
    Public CstIntPub_DStyle_ManifestWastes As Integer = 1
    Public CstIntPub_DStyle_ManifestIndustrialWaste_A_Nonstop As Integer = 2
    Public CstIntPub_DStyle_ManifestIndustrialWaste_A_Transshipment As Integer = 3
    Public CstIntPub_DStyle_ManifestIndustrialWaste_Construction_Relation_Waste As Integer = 4
    Public CstIntPub_DStyle_NyukinDenpyou As Integer = 100


    ''' <summary>
    ''' ManifestWastes has two picture numbers (0 and 1), so from A_Nonstop on each picture number
    ''' equals the matching CstIntPub_DStyle value (2, 3, 4).
    ''' </summary>
    Private CstIntMdl_PicNo_ManifestWastes_1 As Integer = 0
    Private CstIntMdl_PicNo_ManifestWastes_2 As Integer = 1
    Private CstIntMdl_PicNo_ManifestIndustrialWaste_A_Nonstop As Integer = 2
    Private CstIntMdl_PicNo_ManifestIndustrialWaste_A_Transshipment As Integer = 3
    Private CstIntMdl_PicNo_ManifestIndustrialWaste_Construction_Relation_Waste As Integer = 4

#End Region
#Region "ファイル・フォルダー　データ"
    ''' <summary>伝票読取時　データ設定ファイルパス</summary>
    Public StrPub_DenpyouReadDataSettingPath As String

#End Region
#End Region
#Region "データ宣言"
    ''' <summary>Pg内共通　必要フォントデータ</summary>
    Public ClsPub_AllFont As New NSD_FontInfo.NSDFontInfo
    ''' <summary>システムチェック用項目名用フォント</summary>
    Public ClsPub_CheckFont As New NSD_FontInfo
    ''' <summary>
    ''' Pg_End_Dispose disposes this object and sets it to Nothing, so it is only usable between
    ''' startup and shutdown.
    ''' </summary>
    Public ClsPub_PG_AnyClient As New NSDPGName.NSD_ANY_CLIENT

    ''' <summary>高速化用　DBデータのバージョンメジャー</summary>
    Public IntPub64_DataVersion_Major = 1
    ''' <summary>高速化用　DBデータのバージョンマイナー</summary>
    Public IntPub64_DataVersion_Minor = 0
    ''' <summary>高速化用　DBデータのバージョン(Build)</summary>
    Public IntPub64_DataVersion_Build = 0

#End Region
#Region "ファイル・フォルダー　データ"
    ''' <summary>システムクライアント情報ファイル名</summary>
    Private StrMdl_ClientFileName As String = "ClientInfo.NSD"
    ''' <summary>プリンター情報ファイル名</summary>
    Private StrMdl_PrinterInfoFileName As String = "PrinterInfo.NSD"

    ''' <summary>
    ''' Bare file and folder names with no path; callers join them to a folder path themselves, as
    ''' the methods below do for the other names.
    ''' </summary>
    Private StrMdl_SeikyuPrinterInfoFileName As String = "SeikyuPrinterInfo.NSD"
    Private StrMdl_SeikyuPrintInfoFolderName As String = "SeikyuPrint"

    ''' <summary>売上　伝票番号情報ファイル名</summary>
    Private StrMdl_Uriage_DenpyouNoInfoFileName As String = "DenpyouNoInfo_Uriage.NSD"
    ''' <summary>入金　伝票番号情報ファイル名</summary>
    Private StrMdl_Nyukin_DenpyouNoInfoFileName As String = "DenpyouNoInfo_Nyukin.NSD"
    ''' <summary>仕入　伝票番号情報ファイル名</summary>
    Private StrMdl_Siire_DenpyouNoInfoFileName As String = "DenpyouNoInfo_Siire.NSD"
    ''' <summary>支払　伝票番号情報ファイル名</summary>
    Private StrMdl_Siharai_DenpyouNoInfoFileName As String = "DenpyouNoInfo_Siharai.NSD"

    ''' <summary>自社情報ファイル名</summary>
    Private StrMdl_MyCompanyInfoFileName As String = "MyCompanyInfo.NSD"
    ''' <summary>顧客分類単価機能3用情報</summary>
    Private StrMdl_CustomerGroupInfoFileName As String = "CustomerGroupInfo.NSD"

    ''' <summary>プログラム管理In名称</summary>
    Private StrMdl_ProgramName_KanriIn As String = "KanriIn.exe"
    ''' <summary>管理台帳情報名：プログラム・管理台帳共通情報名称</summary>
    Private StrMdl_ProgramName_KanriC As String = "Kanri_C.NSD"
    ''' <summary>キー説明ファイル名：プログラム・管理台帳共通キー説明名称</summary>
    Private StrMdl_KeyListHelp As String = "KeyHelp.NSD"

    ''' <summary>メール送信プログラム名称</summary>
    Private StrMdl_ProgramName_SenderPg As String = "DDSender.exe"

#End Region
#Region "列挙体宣言"
    ''' <summary>システムデータ内フォルダー番号</summary>
    Public Enum NSD_SystemInfoFolder_No
        ''' <summary>不明</summary>
        Info_Unknown = -1

        ''' <summary>入力情報</summary>
        Info_InputInfo = 0
        ''' <summary>顧客情報</summary>
        Info_Customer = 1
        ''' <summary>商品情報</summary>
        Info_Goods = 2
        ''' <summary>入金情報</summary>
        Info_Nyuukin = 3
        ''' <summary>伝票作成</summary>
        Info_Denpyou = 4
        ''' <summary>郵便番号情報</summary>
        Info_Zip = 5
        ''' <summary>その他情報</summary>
        Info_Other = 6
        ''' <summary>メッセージ情報</summary>
        Info_Message = 7
        ''' <summary>住所録</summary>
        Info_Address = 8
        ''' <summary>メール情報</summary>
        Info_Mail = 9
    End Enum
#End Region

    ''' <summary>プログラム起動スタイル</summary>
    Public IntPub_ProgramStyle As Cls_Main_Init.NSD_Program_Style = Cls_Main_Init.NSD_Program_Style.PG_UnKnown
    ''' <summary>発送先一覧配列の最大数</summary>
    Public IntPub_OtodokeList_MaxCount As Integer = 200
    ''' <summary>商品選択一覧配列の最大数</summary>
    Public IntPub_GoodsList_MaxCount As Integer = 200

#Region "イベント"
    ''' <summary>プログラム初期処理</summary>
    ''' <param name="Form1">起動元のフォーム</param>
    Public Sub Pg_Initialize(ByRef Form1 As Form, ByVal IntVal_PGStyle As Cls_Main_Init.NSD_Program_Style)
        ' Only the startup style is stored here; IntPub_ProgramStyle stays PG_UnKnown until this
        ' runs, and any exception is swallowed.
        Try
            '------------  共通処理：１～

            '起動スタイル
            IntPub_ProgramStyle = IntVal_PGStyle

        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>初期起動時　プログラムパス関連情報取得関数</summary>
    ''' <returns>True:情報取得成功</returns>
    Public Function SetDefaultPgInfo(ByRef ClsRef_PgInfo As ClsSystemMain.NSDPgInfo) As Boolean
        ' The result stays False unless every step below completes, because the catch swallows
        ' errors without setting it.
        SetDefaultPgInfo = False
        Try
            Using TmpClsPgExe As New NSDFile
                Using TmpClsFolder As New NSD_DataFolderInfo
                    ' The base name is the license file name when one is set, otherwise the exe
                    ' name. For base name ABC, the program file becomes the system folder followed
                    ' by ABC.In2, and the system file name becomes ABC.NSD.
                    StrPub_ProgramIniFileName = GetMySystemFolder()
                    If (String.IsNullOrEmpty(mdl_nsdsystemcommoninformation.StrPub_LicenseFileName)) Then
                        StrPub_ProgramIniFileName = StrPub_ProgramIniFileName & TmpClsPgExe.GetMyExeName
                        StrPub_SystemIniFileName = TmpClsPgExe.GetMyExeName()
                    Else
                        StrPub_ProgramIniFileName = StrPub_ProgramIniFileName & mdl_nsdsystemcommoninformation.StrPub_LicenseFileName
                        StrPub_SystemIniFileName = mdl_nsdsystemcommoninformation.StrPub_LicenseFileName
                    End If
                    StrPub_ProgramIniFileName = StrPub_ProgramIniFileName & ".In2"
                    StrPub_SystemIniFileName = StrPub_SystemIniFileName & ".NSD"
                End Using
            End Using
            '--------------------
            'マスター登録時の位置数設定配列初期化
            ClsRef_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo = New Integer(3) {}
            ' Both arrays get four slots, 0 to 3, indexed by table number as SetAutoNoCount and
            ' Get_AutoNoCount use them. Slots 0 and 1 stay False and 0; slots 2 and 3 get True and
            ' a width of 5. ReadProgramIni may overwrite any of them.
            ClsRef_PgInfo.Cls_SystemInfo.Bln_MasterTable_MasterCountNo = New Boolean(3) {}
            For TmpCntr1 As Integer = 0 To ClsRef_PgInfo.Cls_SystemInfo.Bln_MasterTable_MasterCountNo.Length - 1
                ' Index 0 and 1 are skipped, so only tables 2 and 3 receive the default width.
                Select Case TmpCntr1
                    Case 0, 1
                        Continue For
                    Case Else
                        ClsRef_PgInfo.Cls_SystemInfo.Bln_MasterTable_MasterCountNo(TmpCntr1) = True
                        ClsRef_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(TmpCntr1) = 5
                End Select
            Next
            ' In a reset start the file is not read, so the defaults set above remain in force.
            If (mdl_nsdsystemcommoninformation.BlnPub_ResetStarting = False) Then
                'リセット起動でなければ読込処理を行う
                ReadProgramIni(StrPub_ProgramIniFileName, StrPub_SystemIniFileName, ClsRef_PgInfo)
            End If

            ' Client defaults are filled on Mdl_Common.ClsPub_PgInfo, not on ClsRef_PgInfo.
            CheckAndSetDefaultClientDataInfo()

            ' With no log file name set, the default is the Personal folder, then a folder named
            ' after the application title, then the title with .LOG. For title App this gives
            ' Personal\App\App.LOG.
            If (String.IsNullOrEmpty(ClsRef_PgInfo.Cls_SystemInfo.Str_LogFileName)) Then
                ClsRef_PgInfo.Cls_SystemInfo.Str_LogFileName = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                ClsRef_PgInfo.Cls_SystemInfo.Str_LogFileName &= System.IO.Path.DirectorySeparatorChar
                ClsRef_PgInfo.Cls_SystemInfo.Str_LogFileName &= My.Application.Info.Title
                ClsRef_PgInfo.Cls_SystemInfo.Str_LogFileName &= System.IO.Path.DirectorySeparatorChar
                ClsRef_PgInfo.Cls_SystemInfo.Str_LogFileName &= My.Application.Info.Title & ".LOG"
            End If

            ' Converts the stored color strings to Color values on the shared ClsPub_PgInfo. Only
            ' three colors are converted here; ReadProgramIni also converts ChangeBackColor.
            Using TmpClsColor As New NSDHtmlColor
                ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_InputTextBackColor = TmpClsColor.GetColor(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Str_InputTextBackColor)
                ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TextForColor = TmpClsColor.GetColor(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Str_TextForColor)
                ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor = TmpClsColor.GetColor(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Str_TitleForColor)
            End Using

            ' Forces both arrays back to four slots whatever length the settings file produced. A
            ' longer array is cut to slots 0 to 3, and a shorter one is padded with 0 and False.
            ReDim Preserve ClsRef_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(3)
            ReDim Preserve ClsRef_PgInfo.Cls_SystemInfo.Bln_MasterTable_MasterCountNo(3)

            ' Reached only when no step threw, so True means the paths, defaults and colors are
            ' all in place.
            SetDefaultPgInfo = True
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>クライアント情報　デフォルト値設定処理</summary>
    Private Sub CheckAndSetDefaultClientDataInfo()
        ' On any exception the client arrays are left as far as they got, with no signal to the
        ' caller.
        Try
            '2012年7月3日　項目(Int_Help_SearchKeyNo)でのNothingチェック処理

            Dim TmpCntr3 As Integer = 0           'Int_Help_SearchKeyNo Nothing除外時位置設定用
            ' TmpCntr3 is the first slot to fill with defaults. It stays 0 when the array is
            ' Nothing, so then every slot is filled.
            Dim TmpBln_NeedInit As Boolean = False

            With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
                ' A missing key array means the client data was never read or was cleared by
                ' ReadProgramIni, so all four slots get defaults.
                If (.Int_Help_SearchKeyNo Is Nothing) Then
                    '2012年7月3日　項目(Int_Help_SearchKeyNo)でのNothingチェック処理
                    TmpBln_NeedInit = True
                Else
                    ' A shorter array keeps its existing entries and fills only the new ones. With
                    ' length 2, slots 0 and 1 keep their values and slots 2 and 3 get defaults.
                    ' Arrays of length 4 or more are left untouched.
                    If (.Int_Help_SearchKeyNo.Length < 4) Then
                        TmpCntr3 = .Int_Help_SearchKeyNo.Length
                        TmpBln_NeedInit = True
                    End If
                End If

                If (TmpBln_NeedInit) Then

                    ' ReDim Preserve on Nothing creates a fresh array, and new Integer slots start
                    ' at 0, so only slot 3 of Int_Help_SearchKeyNo gets a non-zero key below.
                    ReDim Preserve .Int_Help_SearchKeyNo(3)
                    ReDim Preserve .Str_Help_SearchStringNo(3)
                    ' Each loop starts at TmpCntr3 so entries already loaded from the client file
                    ' are not overwritten. The defaults are search string "4", auto check True,
                    ' column widths ";" and form size ",,".
                    For TmpCntr1 As Integer = TmpCntr3 To .Str_Help_SearchStringNo.Length - 1
                        .Str_Help_SearchStringNo(TmpCntr1) = "4"
                    Next
                    ReDim Preserve .Bln_Help_AutoStringCheck(3)
                    For TmpCntr1 As Integer = TmpCntr3 To .Bln_Help_AutoStringCheck.Length - 1
                        .Bln_Help_AutoStringCheck(TmpCntr1) = True
                    Next
                    ReDim Preserve .Str_Help_ColumnsWidth(3)
                    For TmpCntr1 As Integer = TmpCntr3 To .Str_Help_ColumnsWidth.Length - 1
                        .Str_Help_ColumnsWidth(TmpCntr1) = ";"
                    Next
                    ReDim Preserve .Str_Help_FormSize(3)
                    For TmpCntr1 As Integer = TmpCntr3 To .Str_Help_FormSize.Length - 1
                        .Str_Help_FormSize(TmpCntr1) = ",,"
                    Next

                    ' Slot 3 is always set last. Even when it was just filled with "4", it ends as
                    ' key 1 with search string "6".
                    .Int_Help_SearchKeyNo(3) = 1
                    .Str_Help_SearchStringNo(3) = "6"
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>プログラム情報　読み込み処理</summary>
    ''' <param name="StrVal_PgInfoFileName">プログラム情報用ファイル名称</param>
    ''' <param name="StrVal_SystemInfoFileName">システム情報用ファイル名称</param>
    ''' <param name="ClsRef_PgInfo">設定対象データ保持クラス</param>
    Public Sub ReadProgramIni(ByVal StrVal_PgInfoFileName As String, ByVal StrVal_SystemInfoFileName As String, ByRef ClsRef_PgInfo As ClsSystemMain.NSDPgInfo)
        ' Created outside the Try so that the Finally can dispose it whichever step fails.
        Dim TmpClsXmlFile As New NSDFile.NSDXmlFile

        Try
            Dim TmpStrFileName As String = Nothing '読込ファイル情報
            Dim TmpBlnLoadSystemClientInfo As Boolean 'システムクライアント情報　読込

            '------------------Pg情報　読込
            If (Not String.IsNullOrEmpty(StrVal_PgInfoFileName)) Then
                ' A missing program file is not an error; the object keeps whatever the caller
                ' passed in.
                If IO.File.Exists(StrVal_PgInfoFileName) Then
                    Dim Bln_ClsAdd As Boolean = False             'システム情報　クラス追加フラグ
                    Dim Cls_TmpSystemInfo As New ClsSystemMain.NSDPgSystemInfo    'システム情報　テンポラリークラス

                    'ClsRefに設定されているシステム情報を保持しておく
                    If (Not ClsRef_PgInfo.Cls_SystemInfo Is Nothing) Then
                        ' Holds the current system info so that whatever the program file brings
                        ' for Cls_SystemInfo is put back after the read. The system info comes
                        ' from its own file in the data folder below.
                        Cls_TmpSystemInfo = ClsRef_PgInfo.Cls_SystemInfo
                        Bln_ClsAdd = True
                    End If

                    ' Reads the whole NSDPgInfo through the ByRef parameter, which includes
                    ' Str_SystemDataFolder and Str_SystemClientDataFolder used by the next two
                    ' reads.
                    TmpClsXmlFile.ReadXmlFile(StrVal_PgInfoFileName, GetType(ClsSystemMain.NSDPgInfo), ClsRef_PgInfo)

                    If (Bln_ClsAdd) Then ClsRef_PgInfo.Cls_SystemInfo = Cls_TmpSystemInfo
                End If
            End If

            ' The second layer is read only when both the data folder and the file name are known.
            ' For example, D:\Data and App.NSD give D:\Data\App.NSD, with the separator added only
            ' if missing.
            If (Not String.IsNullOrEmpty(ClsRef_PgInfo.Str_SystemDataFolder)) AndAlso (Not String.IsNullOrEmpty(StrVal_SystemInfoFileName)) Then
                TmpStrFileName = CloneStringValue(ClsRef_PgInfo.Str_SystemDataFolder) '----データファイル受取元フォルダー
                If Not TmpStrFileName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                    TmpStrFileName &= System.IO.Path.DirectorySeparatorChar
                End If
                TmpStrFileName &= StrVal_SystemInfoFileName

                TmpClsXmlFile.ReadXmlFile(TmpStrFileName, GetType(ClsSystemMain.NSDPgSystemInfo), ClsRef_PgInfo.Cls_SystemInfo)
            End If

            ' GetClientFileName returns Nothing when no client folder is set; in that case the
            ' defaults path below is taken.
            TmpStrFileName = CloneStringValue(GetClientFileName(ClsRef_PgInfo))

            'ローカル端末情報読込
            TmpBlnLoadSystemClientInfo = True
            If (Not String.IsNullOrEmpty(TmpStrFileName)) Then

                '読込できた時にはReadXmlFileがTrueになります
                If (TmpClsXmlFile.ReadXmlFile(TmpStrFileName, GetType(ClsSystemMain.NSDPgSystemCliantInfo), ClsRef_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo) = True) Then
                    ' The flag stays True when there is no client folder or the read did not
                    ' succeed.
                    TmpBlnLoadSystemClientInfo = False '端末フォルダーデータの読込完了の時には、基本設定情報の読込は行いません
                End If

            End If
            ' Clearing Int_Help_SearchKeyNo forces CheckAndSetDefaultClientDataInfo to rebuild all
            ' four slots from index 0. This acts on Mdl_Common.ClsPub_PgInfo rather than on the
            ' parameter.
            If (TmpBlnLoadSystemClientInfo) Then
                Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_Help_SearchKeyNo = Nothing
                CheckAndSetDefaultClientDataInfo()
            End If

            ' Four colors are converted here, including ChangeBackColor, all on the shared
            ' ClsPub_PgInfo.
            Using TmpClsColor As New NSDHtmlColor
                Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_InputTextBackColor = TmpClsColor.GetColor(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Str_InputTextBackColor)
                Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TextForColor = TmpClsColor.GetColor(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Str_TextForColor)
                Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor = TmpClsColor.GetColor(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Str_TitleForColor)
                Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_ChangeBackColor = TmpClsColor.GetColor(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Str_ChangeBackColor)
            End Using


        Catch ex As Exception

        Finally
            ' Runs even when a read throws; the catch above swallows the exception, so callers
            ' never learn which layer failed.
            If (TmpClsXmlFile IsNot Nothing) Then
                TmpClsXmlFile.Dispose()
                TmpClsXmlFile = Nothing
            End If
        End Try
    End Sub

    ''' <summary>pg情報　書き込み処理</summary>
    ''' <param name="StrVal_PgInfoFileName">プログラム情報用ファイル名称</param>
    ''' <param name="StrVal_SystemInfoFileName">システム情報用ファイル名称</param>
    ''' <param name="BlnVal_ClientOnly">設定対象全てのデータを書き込みますか</param>
    Public Sub WriteProgramIni(ByVal ClsVal_PgInfo As ClsSystemMain.NSDPgInfo, Optional ByVal StrVal_PgInfoFileName As String = Nothing, Optional ByVal StrVal_SystemInfoFileName As String = Nothing, Optional ByVal BlnVal_ClientOnly As Boolean = False)
        Try
            ' With no file name given, the program file path set by SetDefaultPgInfo is used.
            Dim TmpStrFileName As String = StrVal_PgInfoFileName
            Dim TmpStrFolderName As String
            Dim TmpIntLastSeparatorPos As Integer
            Dim TmpXmlSerializer As System.Xml.Serialization.XmlSerializer = Nothing '情報書込用シリアライザー

            If (String.IsNullOrEmpty(TmpStrFileName)) Then
                TmpStrFileName = StrPub_ProgramIniFileName
            End If
            TmpStrFolderName = TmpStrFileName
            ' Takes the folder as the text before the last separator, so C:\App\X.In2 gives
            ' C:\App. With no separator, TmpStrFolderName keeps the full name.
            TmpIntLastSeparatorPos = TmpStrFolderName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
            If (TmpIntLastSeparatorPos <> -1) Then
                TmpStrFolderName = TmpStrFolderName.Substring(0, TmpIntLastSeparatorPos)
            End If

            If Not IO.Directory.Exists(TmpStrFolderName) Then
                IO.Directory.CreateDirectory(TmpStrFolderName)
            End If
            ' BlnVal_ClientOnly skips only the program file. The system and client files below are
            ' still written when their own conditions hold.
            If (BlnVal_ClientOnly = False) Then

                Dim BlnNeedRetry As Boolean = False '再度書き込み処理を行う必要があればTrue
                Dim IntTryCou As Integer = 0 '書き込みを試みた回数
                ' Retry loop: FileMode.Create truncates the file on each attempt. A failure counts
                ' up and sleeps, then retries while the count is below
                ' IntPub_FileReadWriteRetryCount. With a count of 3, there are at most three
                ' attempts and two sleeps; the last failure is dropped silently.
                Do
                    BlnNeedRetry = False
                    ' A new serializer is built on every attempt and released after it.
                    TmpXmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.NSDPgInfo))
                    Try
                        Using TmpFs As New IO.FileStream(TmpStrFileName, IO.FileMode.Create)
                            TmpXmlSerializer.Serialize(TmpFs, ClsVal_PgInfo)
                            TmpFs.Close()
                        End Using
                    Catch ex As Exception
                        IntTryCou += 1
                        If (IntTryCou < mdl_common.IntPub_FileReadWriteRetryCount) Then
                            BlnNeedRetry = True
                            System.Threading.Thread.Sleep(mdl_common.IntPub_FileReadWriteRetryTime)
                        End If
                    Finally

                    End Try
                    TmpXmlSerializer = Nothing
                Loop While (BlnNeedRetry)
            End If
            ' The system file is written only when the caller passes a system file name. Because
            ' that parameter defaults to Nothing, a call without it skips this layer.
            If (Not String.IsNullOrEmpty(ClsVal_PgInfo.Str_SystemDataFolder)) AndAlso (Not String.IsNullOrEmpty(StrVal_SystemInfoFileName)) Then
                TmpStrFileName = ClsVal_PgInfo.Str_SystemDataFolder
                Using TmpCls As New NSDFile
                    ' The data folder is created before the file name is appended, so the write
                    ' does not fail on a missing folder.
                    TmpCls.CreateFolder(TmpStrFileName)
                End Using
                If Not TmpStrFileName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                    TmpStrFileName &= System.IO.Path.DirectorySeparatorChar
                End If
                TmpStrFileName &= StrVal_SystemInfoFileName

                Dim BlnNeedRetry As Boolean = False '再度書き込み処理を行う必要があればTrue
                Dim IntTryCou As Integer = 0 '書き込みを試みた回数
                Do
                    BlnNeedRetry = False
                    TmpXmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.NSDPgSystemInfo))
                    Try

                        Using TmpFs As New IO.FileStream(TmpStrFileName, IO.FileMode.Create)
                            TmpXmlSerializer.Serialize(TmpFs, ClsVal_PgInfo.Cls_SystemInfo)
                            TmpFs.Close()
                        End Using
                    Catch ex As Exception
                        IntTryCou += 1
                        If (IntTryCou < mdl_common.IntPub_FileReadWriteRetryCount) Then
                            BlnNeedRetry = True
                            System.Threading.Thread.Sleep(mdl_common.IntPub_FileReadWriteRetryTime)
                        End If
                    Finally

                    End Try
                    TmpXmlSerializer = Nothing
                Loop While (BlnNeedRetry)
            End If

            ' The client file is written whenever a client folder is set, independent of
            ' BlnVal_ClientOnly.
            TmpStrFileName = CloneStringValue(GetClientFileName(ClsVal_PgInfo))
            If (Not String.IsNullOrEmpty(TmpStrFileName)) Then

                Using TmpCls As New NSDFile
                    ' The path that CutLastPath returns is passed to CreateFolder before the
                    ' write.
                    Dim TmpStrFpath As String = TmpCls.CutLastPath(TmpStrFileName)
                    TmpCls.CreateFolder(TmpStrFpath)
                End Using

                Dim BlnNeedRetry As Boolean = False '再度書き込み処理を行う必要があればTrue
                Dim IntTryCou As Integer = 0 '書き込みを試みた回数
                Do
                    BlnNeedRetry = False
                    TmpXmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.NSDPgSystemCliantInfo))
                    Try

                        Using TmpFs As New IO.FileStream(TmpStrFileName, IO.FileMode.Create)
                            TmpXmlSerializer.Serialize(TmpFs, ClsVal_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo)
                            TmpFs.Close()
                        End Using
                    Catch ex As Exception
                        IntTryCou += 1
                        If (IntTryCou < mdl_common.IntPub_FileReadWriteRetryCount) Then
                            BlnNeedRetry = True
                            System.Threading.Thread.Sleep(mdl_common.IntPub_FileReadWriteRetryTime)
                        End If
                    Finally

                    End Try
                    TmpXmlSerializer = Nothing
                Loop While (BlnNeedRetry)
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>プログラム】クライアントファイル名称,取得処理</summary>
    Public Function GetClientFileName(ByVal ClsVal_PgInfo As ClsSystemMain.NSDPgInfo) As String
        GetClientFileName = Nothing
        Try
            ' An empty client folder gives Nothing. Otherwise, for example, E:\Client gives
            ' E:\Client\ClientInfo.NSD.
            If (Not String.IsNullOrEmpty(ClsVal_PgInfo.Str_SystemClientDataFolder)) Then
                Dim TmpClientFolderFile As String = ClsVal_PgInfo.Str_SystemClientDataFolder
                If Not TmpClientFolderFile.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                    TmpClientFolderFile &= System.IO.Path.DirectorySeparatorChar
                End If
                TmpClientFolderFile &= StrMdl_ClientFileName
                GetClientFileName = TmpClientFolderFile
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>伝票スタイル情報　読込処理</summary>
    ''' <param name="ClsRef_DenpyouStyleInfo">情報読込用配列</param>
    Public Sub ReadDenpyouStyleInfo(ByRef ClsRef_DenpyouStyleInfo As ClsSystemMain.NSDDenpyouStyleInfo)
        Try
            Dim TmpStrFileName As String '情報読込用ファイル名

            'プリンター情報ファイル名
            TmpStrFileName = Mdl_Common.ClsPub_PgInfo.Str_SystemPrinterInfoFolder
            ' With no printer info folder set, nothing is read and the ByRef argument keeps its
            ' current contents.
            If (Not String.IsNullOrEmpty(TmpStrFileName)) Then
                If Not TmpStrFileName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                    TmpStrFileName = TmpStrFileName & System.IO.Path.DirectorySeparatorChar
                End If
                TmpStrFileName = TmpStrFileName & StrMdl_PrinterInfoFileName

                Using TmpClsXmlFile = New NSDFile.NSDXmlFile
                    'データファイル取得
                    TmpClsXmlFile.ReadXmlFile(TmpStrFileName, GetType(ClsSystemMain.NSDDenpyouStyleInfo), ClsRef_DenpyouStyleInfo)
                End Using
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>伝票スタイル情報　書込処理</summary>
    ''' <param name="ClsVal_DenpyouStyleInfo">情報書込データ</param>
    Public Sub WriteDenpyouStyleInfo(ByVal ClsVal_DenpyouStyleInfo As ClsSystemMain.NSDDenpyouStyleInfo)
        Try
            Dim TmpStrFileName As String '情報書込用ファイル名

            'プリンター情報ファイル名
            TmpStrFileName = Mdl_Common.ClsPub_PgInfo.Str_SystemPrinterInfoFolder

            ' Unlike the reader, there is no empty check here. A Nothing folder throws at
            ' EndsWith, and the catch leaves the file unwritten.
            If Not TmpStrFileName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                TmpStrFileName = TmpStrFileName & System.IO.Path.DirectorySeparatorChar
            End If
            TmpStrFileName = TmpStrFileName & StrMdl_PrinterInfoFileName

            'データファイル書込
            Using TmpClsXmlFile = New NSDFile.NSDXmlFile
                TmpClsXmlFile.WriteXmlFile(TmpStrFileName, GetType(ClsSystemMain.NSDDenpyouStyleInfo), ClsVal_DenpyouStyleInfo)
            End Using

        Catch ex As Exception

        End Try
    End Sub

#Region "システムデータ格納フォルダー関連処理"
    ''' <summary>データ保存先チェック・作成処理</summary>
    ''' <param name="ClsRef_PgInfo">設定対象データ保持クラス</param>
    ''' <param name="BlnVal_KanriPg">管理台帳情報プログラム起動が必要な場合Trueをセットして下さい</param>
    ''' <returns>True:システムデータ格納フォルダー　設定完了、False:システムデータ格納フォルダー　未設定(データ保存先未設定・参加ライン登録未実行)</returns>
    ''' <remarks>★　プログラム起動時　必須処理関数　★</remarks>
    Public Function IsSetOkMainDataFolder(ByRef ClsRef_PgInfo As ClsSystemMain.NSDPgInfo, Optional ByVal BlnVal_KanriPg As Boolean = False, Optional ByRef IntRef_OkClient As NSDPGName.NSD_ANY_CLIENT.NSD_OK_CLIENT_STYLE = NSDPGName.NSD_ANY_CLIENT.NSD_OK_CLIENT_STYLE.STYLE_NoCheck) As Boolean
        ' Stays False on every early exit and on any exception; only the end of the method sets
        ' True.
        IsSetOkMainDataFolder = False

        Try
            ' With no data folder, setup fails unless BlnCls_SystemServerDataFolderMyData allows a
            ' server folder to be chosen. In that case the server folder is assigned, a client
            ' folder is filled on the shared object if it is empty, and all three layers are saved
            ' with both file names.
            If (String.IsNullOrEmpty(ClsRef_PgInfo.Str_SystemDataFolder)) Then
                If (mdl_nsdsystemcommon.BlnCls_SystemServerDataFolderMyData = False) Then
                    Exit Function
                End If

                ClsRef_PgInfo.Str_SystemDataFolder = GetSystemServerDataFolder()

                If (String.IsNullOrEmpty(ClsPub_PgInfo.Str_SystemClientDataFolder)) Then
                    ClsPub_PgInfo.Str_SystemClientDataFolder = GetSystemClientDataFolder()
                End If
                WriteProgramIni(ClsRef_PgInfo, StrPub_ProgramIniFileName, StrPub_SystemIniFileName)
            End If

            ' Runs on every call that gets this far, passing the path of DDSender.exe beside the
            ' program, or Nothing when that file is absent.
            Using TmpClsInit As New Cls_Main_Init
                TmpClsInit.SetRegistryPgRun(True, GetSenderPgPathName)
            End Using

            Using TmpCls As New NSDFile
                ' A missing data folder is created only when BlnCls_SystemServerDataFolderMyData
                ' is set, and it is checked again after creation; otherwise the method returns
                ' False.
                If (TmpCls.IsFolder(ClsRef_PgInfo.Str_SystemDataFolder) = False) Then
                    If (mdl_nsdsystemcommon.BlnCls_SystemServerDataFolderMyData) Then
                        TmpCls.CreateFolder(ClsRef_PgInfo.Str_SystemDataFolder)
                        If TmpCls.IsFolder(ClsRef_PgInfo.Str_SystemDataFolder) = False Then Exit Function
                    Else
                        Exit Function
                    End If
                End If

            End Using

            ' True means the data folder is set and exists on disk.
            IsSetOkMainDataFolder = True
        Catch ex As Exception

        End Try

    End Function
#End Region

    ''' <summary>サーバー側メールアカウント情報ファイル名の取得処理</summary>
    ''' <returns>取得値</returns>
    Public Function GetServerAccountInfoFileName() As String
        GetServerAccountInfoFileName = Nothing
        Try

            Using TmpClsFile As New NSDFile

                ' The result is the data folder, then the folder name for Info_Mail ("Mail"), then
                ' "Account.NSD", with the parts joined by AddLastDirectorySeparatorChar. It is
                ' Nothing if any step throws.
                GetServerAccountInfoFileName = Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder
                GetServerAccountInfoFileName = TmpClsFile.AddLastDirectorySeparatorChar(GetServerAccountInfoFileName)
                GetServerAccountInfoFileName &= GetSystemInfoFolder(Mdl_SystemMain.NSD_SystemInfoFolder_No.Info_Mail)
                GetServerAccountInfoFileName = TmpClsFile.AddLastDirectorySeparatorChar(GetServerAccountInfoFileName)
                GetServerAccountInfoFileName &= "Account.NSD"

            End Using

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>顧客分類単価設定の設定用ファイル名称の取得処理</summary>
    ''' <returns>取得値</returns>
    Public Function GetCCheckFileName() As String
        ' Returns the bare file name with no folder; the caller supplies the location.
        GetCCheckFileName = StrMdl_ProgramName_KanriC
    End Function

    ''' <summary>プログラム終了時処理：メモリ上からオブジェクトの解放を行います</summary>
    Public Sub Pg_End_Dispose()
        ' Every shared object is checked for Nothing, disposed where this code calls Dispose, and
        ' then set to Nothing. A single Try covers all of them, so an exception in one step skips
        ' the rest. Any later use of these globals meets Nothing, so this must run last.
        Try
            Dim TmpCntr1 As Integer = 0 '解放処理用Cntr

            If (ClsPub_PG_AnyClient IsNot Nothing) Then
                ClsPub_PG_AnyClient.Dispose()
                ClsPub_PG_AnyClient = Nothing
            End If

            'フォント情報の開放
            If (ClsPub_AllFont IsNot Nothing) Then
                ClsPub_AllFont = Nothing
            End If

            If (ClsPub_CheckFont IsNot Nothing) Then
                ClsPub_CheckFont.Dispose()
                ClsPub_CheckFont = Nothing
            End If
            'ClsPub_DataFile開放:Init内で作成し、すべてのForm処理から終了まで利用する
            If (Mdl_Common.ClsPub_PgInfo IsNot Nothing) Then
                Mdl_Common.ClsPub_PgInfo = Nothing
            End If
            'ClsPub_PgImage.Dispose作成:Init内で作成し、すべてのForm処理から終了まで利用する
            If (Mdl_Common.ClsPub_PgImage IsNot Nothing) Then
                mdl_common.ClsPub_PgImage.Dispose()
                mdl_common.ClsPub_PgImage = Nothing
            End If

            'ClsPub_DenpyouStyleInfo:Init内で作成し、伝票作成・伝票読取、雛形作成前半でのみ利用
            If (Mdl_Common.ClsPub_DenpyouStyleInfo IsNot Nothing) Then

                ' The style arrays are cleared before the style object itself is dropped.
                If (Mdl_Common.ClsPub_DenpyouStyleInfo.IntCls_DenpyouStyleNo IsNot Nothing) Then
                    Mdl_Common.ClsPub_DenpyouStyleInfo.IntCls_DenpyouStyleNo = Nothing
                End If

                If (Mdl_Common.ClsPub_DenpyouStyleInfo.StrCls_DenpyouPrinterInfoFolder IsNot Nothing) Then
                    For TmpCntr1 = 0 To Mdl_Common.ClsPub_DenpyouStyleInfo.StrCls_DenpyouPrinterInfoFolder.Length - 1
                        Mdl_Common.ClsPub_DenpyouStyleInfo.StrCls_DenpyouPrinterInfoFolder(TmpCntr1) = Nothing
                    Next
                End If
                Mdl_Common.ClsPub_DenpyouStyleInfo = Nothing
            End If

            If (Mdl_Common.ClsPub_Table IsNot Nothing) Then
                '項目:ClsPub_Table:設定用テーブルが選択されている場合開放
                Mdl_Common.ClsPub_Table.Dispose()
                Mdl_Common.ClsPub_Table = Nothing
            End If
            If (mdl_common.ClsPub_SystemTableWrite IsNot Nothing) Then
                '項目:ClsPub_SystemTableWrite書き込み用テーブルが選択されている場合開放
                Mdl_Common.ClsPub_SystemTableWrite.Dispose()
                Mdl_Common.ClsPub_SystemTableWrite = Nothing
            End If
            If (Mdl_Common.ClsPub_DataFile IsNot Nothing) Then
                '項目:ClsPub_DataFile:データファイル情報・取得処理クラスの解放
                Mdl_Common.ClsPub_DataFile.Dispose()
                Mdl_Common.ClsPub_DataFile = Nothing
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>管理台帳プログラム起動処理</summary>
    Public Sub RunKanriPg()
        Try
            ' GetKanriPgPathName gives the full path of KanriIn.exe beside this program, or
            ' Nothing when the file is absent.
            Dim TmpStrPgName As String = GetKanriPgPathName ' 管理台帳プログラム パス付きExeファイル名称
            Dim TmpErrMsg As String = Nothing

            TmpErrMsg = "データ用フォルダーが設定されていません。" & vbCrLf
            ' When KanriIn.exe exists, the user is told the data folder is unset and asked Yes/No;
            ' Yes starts it. Otherwise only an error box with OK is shown.
            If Not String.IsNullOrEmpty(TmpStrPgName) Then
                TmpErrMsg &= "管理台帳登録で先にデータ用フォルダーを登録後に起動してください。" & vbCrLf
                TmpErrMsg &= vbCrLf
                TmpErrMsg &= "管理台帳登録を起動します。" & vbCrLf
                TmpErrMsg &= "よろしいですか？"


                If mdl_msg.NSDMsgBox(TmpErrMsg, MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.Yes Then
                    System.Diagnostics.Process.Start(TmpStrPgName)
                End If
            Else
                TmpErrMsg &= "管理台帳登録で先にデータ用フォルダーを登録後に起動してください。"
                mdl_msg.NSDMsgBox(TmpErrMsg, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the program folder from GetMyPath, adds a separator if missing, and appends
    ''' KanriIn.exe. It returns Nothing when IsFile does not find that file.
    ''' </summary>
    Friend Function GetKanriPgPathName() As String
        GetKanriPgPathName = Nothing
        Try

            Using TmpCls As New NSDFile
                GetKanriPgPathName = TmpCls.GetMyPath

                If Not GetKanriPgPathName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then GetKanriPgPathName &= System.IO.Path.DirectorySeparatorChar
                GetKanriPgPathName = GetKanriPgPathName & StrMdl_ProgramName_KanriIn

                If (TmpCls.IsFile(GetKanriPgPathName) = False) Then GetKanriPgPathName = Nothing
            End Using

        Catch ex As Exception

        End Try
    End Function


    ''' <summary>メール送信アプリケーションパス名の取得処理</summary>
    ''' <returns>取得データ</returns>
    Friend Function GetSenderPgPathName() As String
        ' Same pattern as GetKanriPgPathName, for DDSender.exe. IsSetOkMainDataFolder passes this
        ' result on.
        GetSenderPgPathName = Nothing
        Try

            Using TmpCls As New NSDFile
                GetSenderPgPathName = TmpCls.GetMyPath

                If Not GetSenderPgPathName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then GetSenderPgPathName &= System.IO.Path.DirectorySeparatorChar
                GetSenderPgPathName = GetSenderPgPathName & StrMdl_ProgramName_SenderPg

                If (TmpCls.IsFile(GetSenderPgPathName) = False) Then GetSenderPgPathName = Nothing
            End Using

        Catch ex As Exception

        End Try
    End Function

#Region "管理台帳　キー説明ファイル　処理"
    ''' <summary>キー説明ファイル　パスとファイル名を返します</summary>
    ''' <returns>取得値</returns>
    Public Function GetKeyHelpFileName() As String
        ' Program folder plus KeyHelp.NSD. Unlike the two lookups above, it does not check whether
        ' the file exists.
        GetKeyHelpFileName = Nothing
        Try

            Using TmpCls As New NSDFile
                GetKeyHelpFileName = TmpCls.GetMyPath

                If Not GetKeyHelpFileName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then GetKeyHelpFileName &= System.IO.Path.DirectorySeparatorChar
                GetKeyHelpFileName = GetKeyHelpFileName & StrMdl_KeyListHelp
            End Using

        Catch ex As Exception

        End Try
    End Function
#End Region
    ''' <summary>システムデータIniファイル名に一致したファイル存在有無取得処理</summary>
    ''' <param name="StrVal_Folder">確認を行うフォルダー名</param>
    ''' <returns>True:システムデータ有り(システムデータIniファイル存在)</returns>
    Public Function IsSystemIniFile(ByVal StrVal_Folder As String) As Boolean
        ' Checks the given folder for the file named by mdl_common.StrPub_SystemIniFileName, which
        ' SetDefaultPgInfo sets, so this is only meaningful after that call. An empty folder
        ' argument gives False.
        IsSystemIniFile = False

        Try
            Dim TmpStrFolder As String = StrVal_Folder

            If (Not String.IsNullOrEmpty(TmpStrFolder)) Then
                If Not TmpStrFolder.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                    TmpStrFolder &= System.IO.Path.DirectorySeparatorChar
                End If
                TmpStrFolder &= mdl_common.StrPub_SystemIniFileName

                Using TmpCls As New NSDFile
                    IsSystemIniFile = TmpCls.IsFile(TmpStrFolder)
                End Using
            End If


        Catch ex As Exception

        End Try
    End Function


    ''' <summary>システムデータ内パス取得処理</summary>
    ''' <param name="IntVal_FolderNo">確認を行うフォルダー番号</param>
    ''' <returns>パス名称</returns>
    Public Function GetSystemInfoFolder(ByVal IntVal_FolderNo As Mdl_SystemMain.NSD_SystemInfoFolder_No) As String
        ' Maps each folder number to a subfolder name under the data folder. Info_Unknown and any
        ' unlisted value give Nothing.
        GetSystemInfoFolder = Nothing
        Try

            Select Case IntVal_FolderNo
                Case NSD_SystemInfoFolder_No.Info_InputInfo '----入力情報
                    GetSystemInfoFolder = "InputInfo"
                Case NSD_SystemInfoFolder_No.Info_Customer '----顧客情報
                    GetSystemInfoFolder = "Customer"
                Case NSD_SystemInfoFolder_No.Info_Goods '----商品情報
                    GetSystemInfoFolder = "Goods"
                Case NSD_SystemInfoFolder_No.Info_Nyuukin '----入金情報
                    GetSystemInfoFolder = "Nyuukin"
                Case NSD_SystemInfoFolder_No.Info_Denpyou '----伝票作成
                    GetSystemInfoFolder = "Denpyou"
                Case NSD_SystemInfoFolder_No.Info_Zip '----郵便番号情報
                    GetSystemInfoFolder = "ZipCode"
                Case NSD_SystemInfoFolder_No.Info_Other '----その他情報
                    GetSystemInfoFolder = "Other"
                Case NSD_SystemInfoFolder_No.Info_Message '----メッセージ情報
                    GetSystemInfoFolder = "Message"
                Case NSD_SystemInfoFolder_No.Info_Address '----住所録
                    GetSystemInfoFolder = "Address"
                Case NSD_SystemInfoFolder_No.Info_Mail '----メール情報
                    GetSystemInfoFolder = "Mail"

            End Select

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>機能名：特定項目・●●車両コード対応●●の利用を行う●値の設定●の処理・処理便宜上　設定時はこの処理を利用してください</summary>
    ''' <param name="ClsVal_FileInfo">[共通]データファイル情報取得用クラス(NSD_DataFileInfo構造体の取得を行います)</param>
    ''' <param name="IntVal_TableNo">[共通]テーブル名</param>
    ''' <param name="IntVal_SearchInfoNo">[共通]検索情報番号(共通検索情報登録項目：IntVal_FileInfo.SearchInfo.Length)</param>
    ''' <param name="ClsRef_TextBox">[共通]処理対象テキストボックス</param>
    ''' <returns>True:処理完了</returns>
    Public Function SetAutoNoCount(ByVal ClsVal_FileInfo As NSDDataFile.NSD_DataFileInfo, ByVal IntVal_TableNo As NSDSystemTable.TableNo, _
    ByVal IntVal_SearchInfoNo As Integer, ByRef ClsRef_TextBox() As NSDTextBox) As Boolean
        ' True means the method ran without an exception, not that a value changed. It is False
        ' only when something threw.
        SetAutoNoCount = False

        Try
            Dim IntTmpFieldCount As Integer             'カウント用フィールド数
            Dim TmpCntr As Integer                      'カウンター

            Dim StrTmpText As String '処理を行うテキストボックス値

            ' Auto numbering applies only to tables whose file info names a counting field.
            If (String.IsNullOrEmpty(ClsVal_FileInfo.CountSpecifyFieldName) = False) Then
                ' Text boxes are matched to search fields by position: ClsRef_TextBox(i) belongs
                ' to FieldNames(i) of the chosen search info.
                IntTmpFieldCount = ClsVal_FileInfo.SearchInfo(IntVal_SearchInfoNo).FieldNames.Length
                For TmpCntr = 0 To IntTmpFieldCount - 1
                    If (ClsVal_FileInfo.SearchInfo(IntVal_SearchInfoNo).FieldNames(TmpCntr) = ClsVal_FileInfo.CountSpecifyFieldName) AndAlso _
                        (ClsRef_TextBox(TmpCntr).SetTextBox.Visible) Then
                        StrTmpText = ClsRef_TextBox(TmpCntr).SetTextBox.Text

                        If (Not String.IsNullOrEmpty(StrTmpText)) AndAlso (String.IsNullOrEmpty(StrTmpText.Trim) = False) Then
                            StrTmpText = StrTmpText.Trim    '情報の前後の空白を除外する
                            ' Only values shorter than the table's width are padded. With width 5,
                            ' "12" becomes "00012", while "12345" is left as typed. The loop stops
                            ' at the first box changed, and DoEvents lets the form show the new
                            ' text.
                            If (StrTmpText.Length < Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntVal_TableNo)) Then
                                ClsRef_TextBox(TmpCntr).SetTextBox.Text = Get_AutoNoCount(StrTmpText, IntVal_TableNo) '採番処理
                                System.Windows.Forms.Application.DoEvents()
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

            SetAutoNoCount = True       '完了
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>機能名：特定項目・●●車両コード対応●●の利用を行う●値の設定●の処理・処理便宜上　設定時はこの処理を利用してください</summary>
    ''' <param name="ClsVal_FileInfo">[共通]データファイル情報取得用クラス(NSD_DataFileInfo構造体の取得を行います)</param>
    ''' <param name="IntVal_TableNo">[共通]テーブル名</param>
    ''' <param name="IntVal_SearchInfoNo">[共通]検索情報番号(共通検索情報登録項目：IntVal_FileInfo.SearchInfo.Length)</param>
    ''' <param name="ClsRef_TextBox">[共通]処理対象テキストボックス</param>
    ''' <returns>True:処理完了</returns>
    Public Function SetAutoNoCount(ByVal ClsVal_FileInfo As NSDDataFile.NSD_DataFileInfo, ByVal IntVal_TableNo As NSDSystemTable.TableNo, _
    ByVal IntVal_SearchInfoNo As Integer, ByRef ClsRef_TextBox As System.Windows.Forms.TextBox) As Boolean
        ' Single text box form. Unlike the array overload, it may first switch to another table
        ' named by the search help.
        SetAutoNoCount = False

        Try
            Dim TmpClsFileInfo As NSDDataFile.NSD_DataFileInfo = ClsVal_FileInfo                     'テーブル・ファイル情報
            Dim IntTmpTableNo As NSDSystemTable.TableNo = IntVal_TableNo    'テーブルNo
            Dim IntTmpSearchInfoNo As Integer = IntVal_SearchInfoNo         '検索情報番号

            ' HelpListTableNo(0) of -1 or 0 keeps the given table. Any other value switches to
            ' that table's file info and its search info 0, and the width is then read for that
            ' table.
            Select Case TmpClsFileInfo.SearchInfo(IntTmpSearchInfoNo).SearchHelpDispInfo.HelpListTableNo(0)
                Case -1, 0      '指定なし・自テーブル

                Case Else       '上記以外(モード指定)
                    IntTmpTableNo = TmpClsFileInfo.SearchInfo(IntTmpSearchInfoNo).SearchHelpDispInfo.HelpListTableNo(0)

                    TmpClsFileInfo = Nothing
                    TmpClsFileInfo = Mdl_Common.ClsPub_DataFile.GetFileInfo(IntTmpTableNo)
                    IntTmpSearchInfoNo = 0          'メインコード番号に常設

            End Select

            Dim IntTmpFieldCount As Integer             'カウント用フィールド数
            Dim TmpCntr As Integer                      'カウンター

            Dim StrTmpText As String '処理を行うテキストボックス値

            If (String.IsNullOrEmpty(TmpClsFileInfo.CountSpecifyFieldName) = False) Then
                IntTmpFieldCount = TmpClsFileInfo.SearchInfo(IntTmpSearchInfoNo).FieldNames.Length
                For TmpCntr = 0 To IntTmpFieldCount - 1
                    ' The same text box is checked against every field, so the loop only decides
                    ' whether the counting field appears in the search fields.
                    If (TmpClsFileInfo.SearchInfo(IntTmpSearchInfoNo).FieldNames(TmpCntr) = TmpClsFileInfo.CountSpecifyFieldName) AndAlso (ClsRef_TextBox.Visible) Then
                        StrTmpText = ClsRef_TextBox.Text

                        If (Not String.IsNullOrEmpty(StrTmpText)) AndAlso (String.IsNullOrEmpty(StrTmpText.Trim) = False) Then
                            StrTmpText = StrTmpText.Trim    '情報の前後の空白を除外する
                            If (StrTmpText.Length < Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntTmpTableNo)) Then
                                ClsRef_TextBox.Text = Get_AutoNoCount(StrTmpText, IntTmpTableNo) '採番処理
                                System.Windows.Forms.Application.DoEvents()
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

            SetAutoNoCount = True       '完了
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>機能名：特定項目・●●自動採番対応●の利用を行う処理：自動採番処理関数</summary>
    ''' <param name="StrVal_Data">処理を行うデータ</param>
    ''' <param name="IntVal_TableNo">処理を行うテーブル名</param>
    ''' <returns>処理結果</returns>
    Public Function Get_AutoNoCount(StrVal_Data As String, ByVal IntVal_TableNo As NSDSystemTable.TableNo) As String
        ' The input is returned unchanged when it is empty or when any step throws.
        Get_AutoNoCount = StrVal_Data
        Try
            Dim BlnTmpFlag As Boolean = True            '処理がまだの場合Trueがセットされている

            If Not (String.IsNullOrEmpty(Get_AutoNoCount)) Then
                '------------番号設定。数値情報のみの自動追加処理
                If Not (IsNumeric(Get_AutoNoCount)) OrElse Get_AutoNoCount.IndexOf("-") <> -1 Then '数値かそうでないかのチェック条件
                    '文字含コード処理：取得の必要がある場合

                    Dim StrTmpAf As String       '数値後文字
                    Dim StrTmpBf As String = Nothing        '分割前文字
                    Dim StrTmpBt As String = Nothing        '数値文字
                    StrTmpAf = Nothing

                    'ユーザー設定の車両位置数よりも短い場合には空白位置に"0"をセットする

                    Using ClsStrInfo As New NSD_StringInfo
                        ' Splits the value into the text before the digits, the digits, and the
                        ' text after them, as the variable comments describe.
                        ClsStrInfo.GetBetweenNumericString(Get_AutoNoCount, StrTmpBf, StrTmpBt, StrTmpAf)
                    End Using
                    ' Only a prefix ending in "-" is rebuilt. A prefix that is just "-" gives the
                    ' digits padded to the full width: with width 4, "-7" becomes "0007".
                    ' Otherwise the "-" is dropped and the digits fill the remaining width: with
                    ' width 6, "AB-12" becomes "AB0012".
                    If Not (String.IsNullOrEmpty(StrTmpBf)) AndAlso StrTmpBf.EndsWith("-") Then
                        If (StrTmpBf.Length = 1) Then
                            Get_AutoNoCount = StrTmpBt.PadLeft(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntVal_TableNo), "0"c)
                        Else
                            StrTmpBf = StrTmpBf.Substring(0, StrTmpBf.Length - 1)
                            ' If the prefix is longer than the width, PadLeft gets a negative
                            ' count and throws, and the catch returns the input as it came.
                            Get_AutoNoCount = StrTmpBf & StrTmpBt.PadLeft(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntVal_TableNo) - StrTmpBf.Length, "0"c)

                        End If
                    End If

                    ' Clearing the flag stops the plain padding below, so a code such as AB12,
                    ' whose prefix has no "-", comes back unchanged.
                    BlnTmpFlag = False
                End If
            End If

            If (BlnTmpFlag) Then
                Get_AutoNoCount = Get_AutoNoCount.PadLeft(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(IntVal_TableNo), "0"c)
            End If
        Catch ex As Exception

        End Try
    End Function

#Region "列挙体定義"
    ''' <summary>顧客分類単価設定の時の列幅指定位置一覧</summary>
    Public Enum NSD_CGTanka_Setting_Info

        ''' <summary>
        ''' MaxIndex repeats the last index, 2, so a loop from 0 To MaxIndex covers all three column
        ''' positions.
        ''' </summary>
        Info_ColumnsWidth_CustomerGroup = 0
        Info_ColumnsWidth_Customer = 1
        Info_ColumnsWidth_Goods = 2
        MaxIndex = 2

    End Enum

    ''' <summary>特定プログラム・スタイル内特殊動作情報</summary>
    Public Enum NSD_AutoCalcValue

        ''' <summary>値未設定(未チェック)</summary>
        Value_Unknown = 0
        ''' <summary>False</summary>
        Value_False = 1
        ''' <summary>True</summary>
        Value_True = 2

    End Enum


    ''' <summary>自動計算・引き算の設定関連操作内容(金額の設定関連)：列挙体定義</summary>
    Public Enum NSD_AutoCalc_SettingInfo
        ''' <summary>
        ''' Set_CalcInfo_CheckAndSetting takes the next value, 1, implicitly.
        ''' </summary>
        Set_CalcInfo_Setting = 0        '処理設定
        Set_CalcInfo_CheckAndSetting    'チェック・設定
    End Enum

    '2013年9月16日 ・グループ集計・チェック項目追加

    ''' <summary>グループ集計設定指定位置・情報定数</summary>
    Public Enum NSD_UriageSyuukei_Setting_Info
        ''' <summary>
        ''' Values run 0 to 3 implicitly. MaxIndex shares the value 3 with
        ''' Info_Group_Customer_SeikyuDay_Total, so 0 To MaxIndex covers all four groups.
        ''' </summary>
        Info_Group_SeikyuDay_Customer_NotTotal          'Info_Group_SeikyuDay_Customer_NotTotal
        Info_Group_Customer_SeikyuDay_NotTotal          'Info_Group_Customer_SeikyuDay_NotTotal
        Info_Group_SeikyuDay_Customer_Total             'Info_Group_SeikyuDay_Customer_Total
        Info_Group_Customer_SeikyuDay_Total             'Info_Group_Customer_SeikyuDay_Total

        MaxIndex = 3        'MaxIndex
    End Enum
    '2014年2月27日 ・各々の封筒・デザイン情報

    ''' <summary>伝票作成時に利用できる伝票情報</summary>
    Public Enum NSD_Denpyou_PicNo
        ''' <summary>
        ''' Picture numbers run from 0 to 41 without gaps, one per slot layout.
        ''' </summary>
        PicNo_Hyakaten01_Kaitori_5Line = 0      '百貨店01_買取_5行
        PicNo_Hyakaten01_Itaku_5Line = 1        '百貨店01_委託_5行
        PicNo_Hyakaten01_Itaku_6Line = 2        '百貨店01_委託_6行
        PicNo_Hyakaten01_Kaitori_5Line_GaiMoji_Nothing = 3      '百貨店01_買取_行_備考文字なし
        PicNo_Hyakaten01_Itaku_5Line_GaiMoji_Nothing = 4        '百貨店01_委託_行_備考文字なし
        PicNo_Hyakaten01_Kaitori_5Line_GaiMoji = 5      '百貨店01_委託_行_備考文字あり()
        PicNo_Hyakaten01_Kaitori_6Line = 6      '百貨店01_買取_行_備考文字あり(1行追加)
        PicNo_Hyakaten01_6Line = 7      '百貨店01_共用_行_備考文字なし(1行追加)
        PicNo_Hyakaten01_Tegaki6Line = 8      '百貨店01_共用_行_備考文字なし
        PicNo_Hyakaten02_Type2 = 9      '百貨店02_共用_行_備考文字なし(表全体デザイン変更)
        PicNo_Kagu = 10      '家具屋_共用_行_備考文字なし(表全体デザイン変更)
        PicNo_Kashi = 11      '家具屋_共用_行_備考文字なし(表全体デザイン変更)
        PicNo_Gyousai = 12      '家具屋_共用_行_備考文字なし(表全体デザイン変更)

        PicNo_Type_C = 13      'A型_C共通伝票D8600のみ_買取委託区分_5行品名
        PicNo_Type_E1 = 14      'E1型_C共通伝票D8620のみ_買取委託区分_5行品名
        PicNo_Type_E2 = 15      'E2型_C共通伝票D8630のみ_買取委託区分_6行品名
        PicNo_Sports1 = 16      'スポーツ用品1
        PicNo_Sports2 = 17      'スポーツ用品2
        PicNo_Turnaround_1 = 18      '返送伝票1
        PicNo_Turnaround_2 = 19      '返送伝票2
        PicNo_Turnaround_Type = 20      '返送伝票_Type_1-2
        PicNo_Turnaround_Type_1 = 21      '返送伝票_Type_1
        PicNo_Turnaround_Tegaki = 22      '返送_手書き_Type_2
        PicNo_Turnaround_Tegaki_1 = 23      '返送_手書き_Type_1
        PicNo_Turnaround_3 = 24      '返送伝票3
        PicNo_Turnaround_4 = 25      '返送伝票4
        PicNo_YAMATO_01 = 26      '宅配便送り状 ヤマト運輸 NewB2伝票	一覧送り伝票
        PicNo_YAMATO_02 = 27      '宅配便送り状 ヤマト運輸 着払伝票 ヤマトH 8
        PicNo_YAMATO_03 = 28      'ヤマトロジスティクス株式会社 代引き伝票	タイヤB2伝票
        PicNo_YAMATO_04 = 29      'ヤマト運輸 コレクト伝票	タイヤB2伝票
        PicNo_YAMATO_05 = 30      'ヤマト運輸 プリントシール伝票	ヤマトプリント
        PicNo_SAGAWA_01 = 31      '飛脚宅配便 ラベル選択B0201	10行用
        PicNo_SAGAWA_02 = 32      '飛脚宅配便(B)伝票ラベル送り状	B20801	12行×2P
        PicNo_SEINOU_01 = 33      '西濃Bタイプ	SCB1		標準　単一
        PicNo_SEINOU_02 = 34      '西濃Bタイプ	SCB2		標準　連続
        PicNo_SEINOU_03 = 35      '西濃Eタイプ	SCFTELはあり	代引き　単一
        PicNo_SEINOU_04 = 36      '西濃Eタイプ	SCFEはあり	代引き　連続
        PicNo_SEINOU_05 = 37      '西濃Sタイプ	SCFTSはなし	代引き　単一
        PicNo_SEINOU_06 = 38      '西濃Sタイプ	SCFSはなし	代引き　連続
        PicNo_YUBIN_01 = 39      '郵便ー一括データ COM選択 1行/袋11行

        PicNo_YUBIN_02 = 40      '郵便ー一括データ 20行の振込書	-
        PicNo_YUBIN_03 = 41      '郵便ー一括データ 20行の納品書
    End Enum

#End Region
End Module
