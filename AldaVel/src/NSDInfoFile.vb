Namespace Global
    ''' <summary>情報ファイル（Account.NSD・EAddress.NSDなど）の読込・書込</summary>
    ''' <remarks>
    ''' 内容はXmlSerializerのXMLです。Cryptography=Trueの場合はAES(256bit・CBC)で暗号化し、
    ''' ファイルは[IV 16バイト]+[暗号文]になります。鍵は製品固定の文字列から作成するため、
    ''' AldaVelとDDSenderはお互いが書いたファイルを読めます。
    ''' </remarks>
    Public Class NSDInfoFile
        Implements IDisposable

        ''' <summary>暗号鍵の元になる製品固定の文字列（ファイル形式の一部のため変更不可）</summary>
        Private Const CstStrCls_KeySource As String = "NSDInfoFile/ScheduleMail/Account-EAddress"

        ''' <summary>読込ファイル名</summary>
        Public Property FilePath As String
        ''' <summary>暗号化ファイルの場合True</summary>
        Public Property Cryptography As Boolean

        ''' <summary>保持している資源はありません（Using用）</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>FilePathのファイルを読み込みます。ファイルがない・読めない場合はFalseで、ObjRef_Dataはそのまま</summary>
        Public Function ReadInfo(ByRef ObjRef_Data As Object, ByVal TypVal_Type As System.Type, ByVal ObjVal_Option As Object) As Boolean
            ReadInfo = False
            Try
                ' Nothing is read unless FilePath names an existing file. In every failure case
                ' ObjRef_Data is left as passed in.
                If String.IsNullOrEmpty(FilePath) OrElse Not IO.File.Exists(FilePath) Then Exit Function
                Dim BytData As Byte() = IO.File.ReadAllBytes(FilePath)
                ' Decryption must come before deserialization, because the bytes on disk are
                ' ciphertext when Cryptography is set. Wrong or truncated data throws, and the
                ' Catch turns that into False.
                If Cryptography Then BytData = Transform(BytData, False)
                ReadInfo = NSDFile.NSDXmlFile.FromXmlBytes(BytData, TypVal_Type, ObjRef_Data)
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>ファイルに書き込みます（フォルダーも作成）</summary>
        Public Function WriteInfo(ByVal StrVal_FileName As String, ByVal ObjVal_Data As Object, ByVal TypVal_Type As System.Type, ByVal ObjVal_Option As Object) As Boolean
            WriteInfo = False
            Try
                If String.IsNullOrEmpty(StrVal_FileName) Then Exit Function
                ' The object is serialized and, if needed, encrypted entirely in memory. A failure
                ' at either step leaves the existing file unchanged.
                Dim BytData As Byte() = NSDFile.NSDXmlFile.ToXmlBytes(ObjVal_Data, TypVal_Type)
                If Cryptography Then BytData = Transform(BytData, True)
                NSDFile.NSDXmlFile.WriteFileBytes(StrVal_FileName, BytData)
                WriteInfo = True
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>暗号化(True)・復号(False)</summary>
        Private Shared Function Transform(ByVal BytVal_Data As Byte(), ByVal BlnVal_Encrypt As Boolean) As Byte()
            Using ClsAes As Security.Cryptography.Aes = Security.Cryptography.Aes.Create()
                Using ClsSha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
                    ' The SHA-256 hash of the constant is 32 bytes long, which gives a 256-bit AES
                    ' key. Because the key is always the same, any program using this class can
                    ' read files that another one wrote.
                    ClsAes.Key = ClsSha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(CstStrCls_KeySource))
                End Using
                ClsAes.Mode = Security.Cryptography.CipherMode.CBC
                ClsAes.Padding = Security.Cryptography.PaddingMode.PKCS7
                ' AES has a 128-bit block, so the IV length is 128 \ 8 = 16 bytes.
                Dim IntIVLen As Integer = ClsAes.BlockSize \ 8
                If BlnVal_Encrypt Then
                    ' A fresh random IV is made for every write, so saving the same data twice
                    ' gives different file bytes.
                    ClsAes.GenerateIV()
                    Using ClsEnc = ClsAes.CreateEncryptor()
                        Dim BytBody As Byte() = ClsEnc.TransformFinalBlock(BytVal_Data, 0, BytVal_Data.Length)
                        ' The output is the IV followed by the ciphertext. For example, 100 bytes
                        ' of XML pad to 112 under PKCS7, so the file is 16 + 112 = 128 bytes.
                        Dim BytResult(IntIVLen + BytBody.Length - 1) As Byte
                        Array.Copy(ClsAes.IV, BytResult, IntIVLen)
                        Array.Copy(BytBody, 0, BytResult, IntIVLen, BytBody.Length)
                        Return BytResult
                    End Using
                Else
                    Dim BytIV(IntIVLen - 1) As Byte
                    ' The first 16 bytes of the file are the IV. A file shorter than that makes
                    ' Array.Copy throw, which ReadInfo catches.
                    Array.Copy(BytVal_Data, BytIV, IntIVLen)
                    ' The IV must be set before CreateDecryptor, because the decryptor takes the
                    ' key and IV at the moment it is created.
                    ClsAes.IV = BytIV
                    Using ClsDec = ClsAes.CreateDecryptor()
                        ' Only the bytes after the IV are decrypted. PKCS7 padding is stripped,
                        ' and a padding error, for example from data that was not encrypted,
                        ' throws.
                        Return ClsDec.TransformFinalBlock(BytVal_Data, IntIVLen, BytVal_Data.Length - IntIVLen)
                    End Using
                End If
            End Using
        End Function
    End Class
End Namespace
