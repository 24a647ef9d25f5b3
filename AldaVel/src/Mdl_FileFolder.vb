''' <summary>ファイル・フォルダー共通処理</summary>
''' <remarks>
''' 設定・データの既定フォルダーはユーザーごとの特殊フォルダー配下に製品名（システム名）で作成します。
''' アセンブリ名を使わないため、AldaVelとDDSenderは同じフォルダーを使用します。
''' </remarks>
Public Module Mdl_FileFolder
    ''' <summary>既定フォルダーの会社名フォルダー</summary>
    Private Const CstStrMdl_MakerFolder As String = "NSD"

    ''' <summary>フォルダー・拡張子を除いたファイル名（"C:\A\MessageInfo01.CYRIBEX" → "MessageInfo01"）</summary>
    Public Function GetFileNameOnly(ByVal StrVal_FileName As String) As String
        ' Returns Nothing for Nothing or empty input, and also when the path call throws.
        GetFileNameOnly = Nothing
        Try
            If String.IsNullOrEmpty(StrVal_FileName) Then Exit Function
            GetFileNameOnly = IO.Path.GetFileNameWithoutExtension(StrVal_FileName)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>ファイルが存在する場合True</summary>
    Public Function IsFile(ByVal StrVal_FileName As String) As Boolean
        ' A new NSDFile is made and disposed for each check.
        Using ClsFile As New NSDFile
            Return ClsFile.IsFile(StrVal_FileName)
        End Using
    End Function

    ''' <summary>フォルダーが存在する場合True</summary>
    Public Function IsFolder(ByVal StrVal_Folder As String) As Boolean
        Using ClsFile As New NSDFile
            Return ClsFile.IsFolder(StrVal_Folder)
        End Using
    End Function

    ''' <summary>特殊フォルダー\NSD\システム名\（末尾区切り付き）</summary>
    Private Function GetProductFolder(ByVal IntVal_Folder As Environment.SpecialFolder) As String
        ' Builds <special folder>\NSD\<system name>\ by two Combine calls and then adds the
        ' separator, so callers can append a file name directly.
        Return IO.Path.Combine(IO.Path.Combine(Environment.GetFolderPath(IntVal_Folder), CstStrMdl_MakerFolder), Mdl_NSDSystemCommon.CstClsStr_SystemName) & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>プログラム情報ファイル(.In2)の格納フォルダー（末尾区切り付き）：ApplicationData\NSD\システム名\</summary>
    Public Function GetMySystemFolder() As String
        Return GetProductFolder(Environment.SpecialFolder.ApplicationData)
    End Function

    ''' <summary>既定のデータフォルダー（マイドキュメント配下）：Personal\NSD\システム名\Data</summary>
    Public Function GetSystemServerDataFolder() As String
        ' "Data" is added after the separator, so this path has no trailing separator, unlike
        ' GetMySystemFolder.
        Return GetProductFolder(Environment.SpecialFolder.Personal) & "Data"
    End Function

    ''' <summary>既定のクライアントデータフォルダー：LocalApplicationData\NSD\システム名\Client</summary>
    Public Function GetSystemClientDataFolder() As String
        ' Ends in "Client", also without a trailing separator.
        Return GetProductFolder(Environment.SpecialFolder.LocalApplicationData) & "Client"
    End Function

    ''' <summary>実行ファイルのフォルダー（末尾区切りなし）</summary>
    Public Function GetAppPath() As String
        Using ClsFile As New NSDFile
            Return ClsFile.GetMyPath()
        End Using
    End Function
End Module
