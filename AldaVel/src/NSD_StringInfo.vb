Namespace Global
    ''' <summary>文字列処理</summary>
    Public Class NSD_StringInfo
        Implements IDisposable

        ''' <summary>保持している資源はありません（Using用）</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>最後の数字の並びの前・数字・後に分けます</summary>
        ''' <remarks>"AB-7X" → "AB-"・"7"・"X"。数字がない場合は全体が前の文字列で、数字・後は空文字</remarks>
        Public Sub GetBetweenNumericString(ByVal StrVal_Data As String, ByRef StrRef_Before As String, ByRef StrRef_Numeric As String, ByRef StrRef_After As String)
            ' The outputs are set first, so every early exit leaves the whole input in Before and
            ' empty Numeric and After.
            StrRef_Before = If(StrVal_Data, "") : StrRef_Numeric = "" : StrRef_After = ""
            If String.IsNullOrEmpty(StrVal_Data) Then Exit Sub
            Dim IntEnd As Integer = StrVal_Data.Length - 1
            ' The scan runs from the end to find the last digit. For example, in "A12B34C" it
            ' stops at the '4' at index 5.
            Do While IntEnd >= 0 AndAlso Not Char.IsDigit(StrVal_Data(IntEnd))
                IntEnd -= 1
            Loop
            If IntEnd < 0 Then Exit Sub
            Dim IntStart As Integer = IntEnd
            ' The scan goes back to the first digit of that run, stopping at 'B', so the run
            ' starts at index 4.
            Do While IntStart > 0 AndAlso Char.IsDigit(StrVal_Data(IntStart - 1))
                IntStart -= 1
            Loop
            ' For "A12B34C" this gives Before "A12B", Numeric "34" and After "C". Char.IsDigit
            ' also accepts non-ASCII decimal digits such as full-width ones.
            StrRef_Before = StrVal_Data.Substring(0, IntStart)
            StrRef_Numeric = StrVal_Data.Substring(IntStart, IntEnd - IntStart + 1)
            StrRef_After = StrVal_Data.Substring(IntEnd + 1)
        End Sub
    End Class
End Namespace
