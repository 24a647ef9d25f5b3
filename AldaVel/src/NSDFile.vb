Namespace Global
    ''' <summary>ファイル・フォルダー処理クラス（XMLファイル・テキストファイル処理クラスを含む）</summary>
    ''' <remarks>開いたままのファイルは保持しません。各処理はその場でファイルを開閉します。</remarks>
    Public Class NSDFile
        Implements IDisposable

        ''' <summary>保持している資源はありません（Using用）</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>起動したプログラムのアセンブリ（テスト等で取得できない場合はこのクラスのアセンブリ）</summary>
        Private Shared Function GetMyAssembly() As Reflection.Assembly
            ' GetEntryAssembly returns Nothing when no managed entry point started the process,
            ' such as under a test runner.
            Dim ClsAsm As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
            If ClsAsm Is Nothing Then ClsAsm = GetType(NSDFile).Assembly
            Return ClsAsm
        End Function

        ''' <summary>実行ファイル名（拡張子なし）</summary>
        Public Function GetMyExeName() As String
            ' Location is the full path of the assembly file, so only its bare file name, without
            ' extension, is returned.
            Return IO.Path.GetFileNameWithoutExtension(GetMyAssembly().Location)
        End Function

        ''' <summary>実行ファイルのフォルダー（末尾区切りなし）</summary>
        Public Function GetMyPath() As String
            ' GetDirectoryName drops the file name and the separator before it.
            Return IO.Path.GetDirectoryName(GetMyAssembly().Location)
        End Function

        Public Function IsFile(ByVal StrVal_FileName As String) As Boolean
            ' Null or empty input returns False without touching the file system.
            If String.IsNullOrEmpty(StrVal_FileName) Then Return False
            Return IO.File.Exists(StrVal_FileName)
        End Function

        Public Function IsFolder(ByVal StrVal_Folder As String) As Boolean
            If String.IsNullOrEmpty(StrVal_Folder) Then Return False
            Return IO.Directory.Exists(StrVal_Folder)
        End Function

        ''' <summary>フォルダー作成（途中のフォルダーも作成）。作成済み・作成できた場合True</summary>
        Public Function CreateFolder(ByVal StrVal_Folder As String) As Boolean
            ' The function starts at False so that an early exit or a caught exception both report
            ' failure.
            CreateFolder = False
            Try
                If String.IsNullOrEmpty(StrVal_Folder) Then Exit Function
                ' CreateDirectory also creates every missing parent folder.
                If Not IO.Directory.Exists(StrVal_Folder) Then IO.Directory.CreateDirectory(StrVal_Folder)
                ' Success is judged by checking that the folder exists afterwards, not by the
                ' create call.
                CreateFolder = IO.Directory.Exists(StrVal_Folder)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>最後の要素を除いたパス（"C:\Client\ClientInfo.NSD" → "C:\Client"）。区切りがない場合は空文字</summary>
        Public Function CutLastPath(ByVal StrVal_Path As String) As String
            If String.IsNullOrEmpty(StrVal_Path) Then Return StrVal_Path
            ' Trailing separators are trimmed first, so "C:\Client\" is handled like "C:\Client"
            ' and yields "C:". A root such as "C:\" trims to "C:" and returns "".
            Dim StrTmp As String = StrVal_Path.TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
            ' Both separator characters count, so "a/b" and "a\b" both yield "a".
            Dim IntPos As Integer = StrTmp.LastIndexOfAny(New Char() {IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar})
            If IntPos < 0 Then Return ""
            Return StrTmp.Substring(0, IntPos)
        End Function

        ''' <summary>末尾にフォルダー区切りがなければ付加（空の場合はそのまま）</summary>
        Public Function AddLastDirectorySeparatorChar(ByVal StrVal_Path As String) As String
            If String.IsNullOrEmpty(StrVal_Path) Then Return StrVal_Path
            ' A path that already ends in either separator is returned unchanged, so calling this
            ' twice never doubles the separator.
            If StrVal_Path.EndsWith(IO.Path.DirectorySeparatorChar) OrElse StrVal_Path.EndsWith(IO.Path.AltDirectorySeparatorChar) Then Return StrVal_Path
            Return StrVal_Path & IO.Path.DirectorySeparatorChar
        End Function

        ''' <summary>ファイル削除。削除後にファイルがなければTrue</summary>
        Public Function DeleteFile(ByVal StrVal_FileName As String) As Boolean
            DeleteFile = False
            Try
                ' The result is True whenever no file remains at the path, including a file that
                ' was never there. A delete that throws, for example on a locked file, leaves the
                ' result False.
                If IO.File.Exists(StrVal_FileName) Then IO.File.Delete(StrVal_FileName)
                DeleteFile = Not IO.File.Exists(StrVal_FileName)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>XMLファイル（XmlSerializer）読込・書込</summary>
        Public Class NSDXmlFile
            Implements IDisposable

            ''' <summary>保持している資源はありません（Using用）</summary>
            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub

            ''' <summary>XMLファイルを読み込みます。ファイルがない・読めない場合はFalseで、ObjRef_Dataはそのまま</summary>
            Public Function ReadXmlFile(ByVal StrVal_FileName As String, ByVal TypVal_Type As System.Type, ByRef ObjRef_Data As Object) As Boolean
                ReadXmlFile = False
                Try
                    ' The existence check avoids relying on the exception path for the common
                    ' missing-file case.
                    If String.IsNullOrEmpty(StrVal_FileName) OrElse Not IO.File.Exists(StrVal_FileName) Then Exit Function
                    ' If deserialization throws, it is caught here and ObjRef_Data keeps the value
                    ' the caller passed in.
                    ReadXmlFile = FromXmlBytes(IO.File.ReadAllBytes(StrVal_FileName), TypVal_Type, ObjRef_Data)
                Catch ex As Exception
                End Try
            End Function

            ''' <summary>XMLファイルを書き込みます（フォルダーも作成）。変換に失敗した場合、既存のファイルは変更しません</summary>
            Public Function WriteXmlFile(ByVal StrVal_FileName As String, ByVal TypVal_Type As System.Type, ByVal ObjVal_Data As Object) As Boolean
                WriteXmlFile = False
                Try
                    If String.IsNullOrEmpty(StrVal_FileName) Then Exit Function
                    ' ToXmlBytes runs fully in memory before WriteFileBytes is called, so a
                    ' serialization error leaves any existing file untouched.
                    WriteFileBytes(StrVal_FileName, ToXmlBytes(ObjVal_Data, TypVal_Type))
                    WriteXmlFile = True
                Catch ex As Exception
                End Try
            End Function

            ''' <summary>XMLからの変換（NSDInfoFileと共用）。結果がNothingの場合はFalseで、ObjRef_Dataはそのまま</summary>
            Friend Shared Function FromXmlBytes(ByVal BytVal_Data As Byte(), ByVal TypVal_Type As System.Type, ByRef ObjRef_Data As Object) As Boolean
                Using ClsMs As New IO.MemoryStream(BytVal_Data)
                    ' Deserialize throws on malformed XML or a root element that does not match
                    ' TypVal_Type. This method does not catch that, so each caller wraps it in
                    ' Try.
                    Dim ObjTmp As Object = New Xml.Serialization.XmlSerializer(TypVal_Type).Deserialize(ClsMs)
                    If ObjTmp Is Nothing Then Return False
                    ' ObjRef_Data is assigned only after a non-Nothing result, so a failed read
                    ' never clears the caller's object.
                    ObjRef_Data = ObjTmp
                End Using
                Return True
            End Function

            ''' <summary>XMLへの変換（NSDInfoFileと共用）</summary>
            Friend Shared Function ToXmlBytes(ByVal ObjVal_Data As Object, ByVal TypVal_Type As System.Type) As Byte()
                Using ClsMs As New IO.MemoryStream
                    Call New Xml.Serialization.XmlSerializer(TypVal_Type).Serialize(ClsMs, ObjVal_Data)
                    ' ToArray copies only the bytes written, not the stream's spare capacity. The
                    ' stream is disposed after the array is taken.
                    Return ClsMs.ToArray()
                End Using
            End Function

            ''' <summary>ファイルを書き込みます（フォルダーも作成・NSDInfoFileと共用）</summary>
            Friend Shared Sub WriteFileBytes(ByVal StrVal_FileName As String, ByVal BytVal_Data As Byte())
                ' For a bare file name the folder is empty, so no folder is created and the file
                ' goes into the current directory.
                Dim StrFolder As String = IO.Path.GetDirectoryName(StrVal_FileName)
                If Not String.IsNullOrEmpty(StrFolder) Then IO.Directory.CreateDirectory(StrFolder)
                ' WriteAllBytes replaces any existing file completely.
                IO.File.WriteAllBytes(StrVal_FileName, BytVal_Data)
            End Sub
        End Class

        ''' <summary>テキストファイル処理</summary>
        Public Class NSDTextFile
            Implements IDisposable

            ''' <summary>保持している資源はありません（Using用）</summary>
            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub

            ''' <summary>文字列と改行をファイルの末尾に追加します（ファイル・フォルダーがなければ作成）</summary>
            ''' <param name="BlnVal_Overwrite">True:既存の内容を消して書き込む、False:追加</param>
            ''' <returns>書き込んだバイト数（失敗時は0）。例外は発生しません</returns>
            Public Function AppendNLine(ByVal StrVal_FileName As String, ByVal StrVal_Text As String, ByVal ClsVal_Encoding As System.Text.Encoding, ByVal StrVal_NewLine As String, ByVal BlnVal_Overwrite As Boolean) As Long
                AppendNLine = 0
                Try
                    If String.IsNullOrEmpty(StrVal_FileName) Then Exit Function
                    ' Without an encoding the system default code page is used.
                    If ClsVal_Encoding Is Nothing Then ClsVal_Encoding = System.Text.Encoding.Default
                    Dim StrLine As String = StrVal_Text & StrVal_NewLine
                    Dim StrFolder As String = IO.Path.GetDirectoryName(StrVal_FileName)
                    ' CreateDirectory does nothing when the folder already exists and otherwise
                    ' creates the whole chain.
                    If Not String.IsNullOrEmpty(StrFolder) Then IO.Directory.CreateDirectory(StrFolder)
                    If BlnVal_Overwrite Then
                        IO.File.WriteAllText(StrVal_FileName, StrLine, ClsVal_Encoding)
                    Else
                        IO.File.AppendAllText(StrVal_FileName, StrLine, ClsVal_Encoding)
                    End If
                    ' The count covers only the encoded text and newline. For example, "abc" with
                    ' a CR-LF newline in a single-byte encoding gives 5. Any byte-order mark the
                    ' encoding writes is not counted.
                    AppendNLine = ClsVal_Encoding.GetByteCount(StrLine)
                Catch ex As Exception
                    ' Any failure, including one from a bad path or a denied write, makes the
                    ' result 0.
                    AppendNLine = 0
                End Try
            End Function
        End Class
    End Class
End Namespace
