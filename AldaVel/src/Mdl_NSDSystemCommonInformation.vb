' Keeps the program-wide state set at start-up: file extension constants, the system name, version
' numbers, license file names and command-line start flags. System_Initialize stores the given
' system name and then calls GetNSDSystemVersion, which may overwrite that name and fill the
' version numbers from Version.xml beside the program. SetStartResetFlag uses NSDMsgBox to confirm
' a reset of all settings when Shift is held at launch. SetSystemLProgramName copies one name into
' both license file fields. Every routine swallows its exceptions, leaving any fields already set
' as they were.
Option Explicit On

Imports System.Windows.Forms

Module Mdl_NSDSystemCommonInformation
    ''' <summary>
    ''' Extensions are stored without a leading dot.
    ''' </summary>
    Public Const CstPubStr_DataFileExName As String = "NSD"         'データファイル拡張子
    Public Const CstPubStr_LogFileExName As String = "LOG"          'ログファイル拡張子
    Public Const CstPubStr_PrinterSettingFileExName As String = "PST"   'プリンター設定ファイル拡張子
    Public Const CstPubStr_LayOutSettingFileExName As String = "LST"    'レイアウト設定ファイル拡張子
    Public Const CstPubStr_BarcodeSettingFileExName As String = "BISF"  'バーコードフォント設定ファイル拡張子
    Public Const CstPubStr_SeikyuLayOutSettingFileExName As String = "SLST" 'レイアウト設定ファイル拡張子
    Public Const CstPubStr_EMailAddressListFileName As String = "EAddress"            'E-メール設定ファイル
    Public Const CstPubStr_EMailAccountInfoFileName As String = "Account"            'E-メール設定ファイル
    Public Const CstPubStr_GZipFileExName As String = "gz"          'GZIPファイル拡張子
    Public StrPub_SystemName As String = Nothing                    'システム名
    '
    Public BlnPub_SystemVersion As Boolean
    Public IntPub_SystemVersion_MajorNo As Int32
    Public IntPub_SystemVersion_MinorNo As Int32
    Public IntPub_SystemVersion_RevisionNo As Int32
    '起動時のシフトキ押下確認用
    Private BlnMdl_StartResetStarting As Boolean = False            'シフトキーを押下して起動かの確認をするか
    Public BlnPub_ResetStarting As Boolean = False                  'シフトキーを押下して起動かのフラグ　-　True：シフトキーが押されている

    'NSDへのアクセス（フリー・有料）
    Public StrPub_NSD_WebAddress As String = "http://www.vendor.example/product/"      'NSD

    'ライセンスファイル名・ライセンスチェックファイル名
    Public StrPub_LicenseFileName As String = Nothing        'ライセンスファイル名
    Public StrPub_LicenseCheckFileName As String = Nothing  'ライセンスチェックファイル名

    'コマンドラインの内容を保持する
    Public BlnPub_Command_Run As Boolean = False                        'コマンドラインによる起動かのフラグ
    Public IntPub_Command_Run_WindowState As FormWindowState = FormWindowState.Normal   'コマンドラインによる起動かの場合のウィンドウ状態

#Region "システムバージョンを取得する"
    ''' <summary>
    ''' Version.xml is looked up in the folder given by NSDFile.GetMyPath and deserialized into
    ''' NSDSystemCommon. Each part is taken only when it is non-empty and IsNumeric, so a value like
    ''' "2a" leaves the previous number in place.
    ''' </summary>
    Public Sub GetNSDSystemVersion(ByVal BlnVal_SystemVersionOn As Boolean)
        Try
            BlnPub_SystemVersion = BlnVal_SystemVersionOn
            Dim BlnReadFlag As Boolean = False
            Dim VersionFilename As String
            Using Nsdio As New NSDFile
                VersionFilename = Nsdio.GetMyPath & CStr(System.IO.Path.DirectorySeparatorChar) & "Version.xml"
                If Nsdio.IsFile(VersionFilename) = True Then
                    Using Xmlio As New NSDFile.NSDXmlFile
                        Dim VersionDt As NSDSystemCommon = Nothing
                        If Xmlio.ReadXmlFile(VersionFilename, GetType(NSDSystemCommon), VersionDt) = True Then
                            If Not String.IsNullOrEmpty(VersionDt.SystemName) Then
                                StrPub_SystemName = VersionDt.SystemName
                            End If
                            If Not String.IsNullOrEmpty(VersionDt.VersionMajorNo) Then
                                If IsNumeric(VersionDt.VersionMajorNo) Then
                                    IntPub_SystemVersion_MajorNo = CInt(VersionDt.VersionMajorNo)   'バージョンNo
                                    ' Only the major number marks the file as read; a minor or
                                    ' revision number alone does not.
                                    BlnReadFlag = True
                                End If
                            End If
                            If Not String.IsNullOrEmpty(VersionDt.VersionMinorNo) Then
                                If IsNumeric(VersionDt.VersionMinorNo) Then
                                    IntPub_SystemVersion_MinorNo = CInt(VersionDt.VersionMinorNo)   'バージョンNo
                                End If
                            End If
                            If Not String.IsNullOrEmpty(VersionDt.VersionRevisionNo) Then
                                If IsNumeric(VersionDt.VersionRevisionNo) Then
                                    IntPub_SystemVersion_RevisionNo = CInt(VersionDt.VersionRevisionNo) 'リビジョンNo
                                End If
                            End If
                        End If
                    End Using
                End If
            End Using
            If BlnVal_SystemVersionOn = True Then
                ' The defaults replace all three numbers, so a minor or revision read from the
                ' file is reset to 0 when the major number was missing or not numeric. When the
                ' flag is False, unread numbers keep their earlier values, which are zero on first
                ' use.
                If BlnReadFlag = False Then
                    'バージョンファイルが無い場合の既定値を設定する
                    IntPub_SystemVersion_MajorNo = 1
                    IntPub_SystemVersion_MinorNo = 0
                    IntPub_SystemVersion_RevisionNo = 0
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Acts only while BlnMdl_StartResetStarting is True. BlnPub_ResetStarting is then cleared when
    ''' Shift is up; when Shift is held, it stays True unless the user answers No. While the private
    ''' flag is False, the public flag is left untouched.
    ''' </summary>
    Public Sub SetStartResetFlag()
        Try
            If BlnMdl_StartResetStarting = True Then
                If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                    BlnPub_ResetStarting = True
                    ' Passing Nothing as Title makes NSDMsgBox use the assembly title as the
                    ' caption.
                    If NSDMsgBox("全ての設定を初期状態に戻して起動します。" & vbCrLf & "よろしいですか？", MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                        BlnPub_ResetStarting = False
                    End If
                Else
                    BlnPub_ResetStarting = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Both license file names receive the same value, and the result is True once both are
    ''' assigned.
    ''' </summary>
    Public Function SetSystemLProgramName(ByVal StrVal_SystemLProgramName As String) As Boolean
        SetSystemLProgramName = False
        Try
            'ライセンスファイル・プログラム名
            StrPub_LicenseFileName = StrVal_SystemLProgramName
            'ライセンスチェックファイル名
            StrPub_LicenseCheckFileName = StrVal_SystemLProgramName
            SetSystemLProgramName = True
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' The order matters: the name stored here is replaced if Version.xml holds a non-empty
    ''' SystemName.
    ''' </summary>
    Public Sub System_Initialize(ByVal StrPara_SystemName As String, ByVal BlnVal_SystemVersionIni As Boolean)
        Try
            StrPub_SystemName = StrPara_SystemName
            GetNSDSystemVersion(BlnVal_SystemVersionIni)
        Catch ex As Exception
        End Try
    End Sub
End Module
