''' <summary>低レベル共通関数（文字列・型変換）</summary>
Public Module Mdl_LowLevelFunction

    ''' <summary>文字列の複製を返します（Nothingの場合はNothing）</summary>
    Public Function CloneStringValue(ByVal StrVal_Data As String) As String
        If StrVal_Data Is Nothing Then Return Nothing
        ' String.Copy returns a new string instance with the same text.
        Return String.Copy(StrVal_Data)
    End Function

    ''' <summary>Integer変換：Nothing・DBNull・数値でない値は0</summary>
    Public Function ConvertInt32(ByVal ObjVal_Data As Object) As Integer
        ConvertInt32 = 0
        Try
            If ObjVal_Data Is Nothing OrElse IsDBNull(ObjVal_Data) Then Exit Function
            ' Enums are converted with Convert.ToInt32 before the numeric test, so an enum value
            ' becomes its underlying number.
            If TypeOf ObjVal_Data Is [Enum] Then Return Convert.ToInt32(ObjVal_Data)
            ' Text that is not numeric, such as "abc", gives 0. Numeric text is rounded by CInt to
            ' the even value, so "2.5" becomes 2 and "3.5" becomes 4. A number outside the Integer
            ' range makes CInt throw, which also gives 0.
            If IsNumeric(ObjVal_Data) Then ConvertInt32 = CInt(ObjVal_Data)
        Catch ex As Exception
            ConvertInt32 = 0
        End Try
    End Function

    ''' <summary>Nothingまたは空文字の場合True</summary>
    Public Function NSDIsNullOrEmpty(ByVal StrVal_Data As String) As Boolean
        Return String.IsNullOrEmpty(StrVal_Data)
    End Function

    ''' <summary>Boolean変換：Boolean・数値(0以外True)・"True"/"False"文字列。変換できない値はBlnVal_Default</summary>
    Public Function IsBool(ByVal ObjVal_Data As Object, Optional ByVal BlnVal_Default As Boolean = False) As Boolean
        IsBool = BlnVal_Default
        Try
            If ObjVal_Data Is Nothing OrElse IsDBNull(ObjVal_Data) Then Exit Function
            ' A Boolean is returned as it is. Other values are trimmed text: Boolean.TryParse
            ' accepts "true" or "FALSE" regardless of case, and numeric text gives False only for
            ' zero ("0" → False, "-1" → True). Anything else, such as "yes", returns
            ' BlnVal_Default.
            If TypeOf ObjVal_Data Is Boolean Then Return CBool(ObjVal_Data)
            Dim StrTmp As String = Convert.ToString(ObjVal_Data).Trim
            Dim BlnTmp As Boolean
            If Boolean.TryParse(StrTmp, BlnTmp) Then Return BlnTmp
            If IsNumeric(StrTmp) Then Return CDbl(StrTmp) <> 0
        Catch ex As Exception
            IsBool = BlnVal_Default
        End Try
    End Function

    ''' <summary>末尾がStrVal_Markで終わっていなければ付加した文字列を返します</summary>
    Public Function CheckAndSetLastMark(ByVal StrVal_Data As String, ByVal StrVal_Mark As String) As String
        If StrVal_Data Is Nothing Then StrVal_Data = ""
        ' Nothing is treated as "", so the result is never Nothing. An empty mark returns the data
        ' unchanged.
        If String.IsNullOrEmpty(StrVal_Mark) OrElse StrVal_Data.EndsWith(StrVal_Mark) Then Return StrVal_Data
        Return StrVal_Data & StrVal_Mark
    End Function

    ''' <summary>末尾のStrVal_Mark（連続分も）を取り除いた文字列をStrRef_Resultに返します。取り除いた場合True</summary>
    ''' <remarks>"a;b;" は "a;b"、"a;b" はそのまま</remarks>
    Public Function CheckAndCutLastString(ByVal StrVal_Data As String, ByVal StrVal_Mark As String, ByRef StrRef_Result As String) As Boolean
        CheckAndCutLastString = False
        StrRef_Result = StrVal_Data
        ' Nothing or empty input, or an empty mark, returns the input unchanged with False.
        If String.IsNullOrEmpty(StrVal_Data) OrElse String.IsNullOrEmpty(StrVal_Mark) Then Exit Function
        ' The loop strips every repeated mark at the end. For example, "a;;;" with ";" becomes "a"
        ' and the function returns True.
        Do While StrRef_Result.EndsWith(StrVal_Mark)
            StrRef_Result = StrRef_Result.Substring(0, StrRef_Result.Length - StrVal_Mark.Length)
            CheckAndCutLastString = True
        Loop
    End Function
End Module
