Namespace Global.NSDClass
    ''' <summary>
    ''' 計算・値変換
    ''' </summary>
    Public Class NSD_CalcInfo

        ''' <summary>
        ''' 値をBooleanにする（Nothing・空文字・変換できない値はFalse）
        ''' </summary>
        ''' <param name="ObjVal_Value">変換する値（Boolean、数値、"True"/"False"、"1"/"0"）</param>
        Public Function CBoolean(ByVal ObjVal_Value As Object) As Boolean
            Try
                ' Nothing and DBNull both give False here, before ToString is ever called.
                If ObjVal_Value Is Nothing OrElse TypeOf ObjVal_Value Is DBNull Then Return False
                If TypeOf ObjVal_Value Is Boolean Then Return DirectCast(ObjVal_Value, Boolean)
                Dim StrVal_Value As String = ObjVal_Value.ToString.Trim
                If StrVal_Value.Length = 0 Then Return False
                Dim BlnVal_Result As Boolean
                ' Boolean.TryParse accepts "True" and "False" in any letter case; numeric text
                ' falls through to the next test, so "1" and "-2.5" give True, while "0" and "0.0"
                ' give False.
                If Boolean.TryParse(StrVal_Value, BlnVal_Result) Then Return BlnVal_Result
                Dim DblVal_Value As Double
                If Double.TryParse(StrVal_Value, DblVal_Value) Then Return DblVal_Value <> 0
            Catch ex As Exception
            End Try
            ' Text that is neither Boolean nor numeric, such as "yes", ends here as False, as does
            ' any exception.
            Return False
        End Function
    End Class
End Namespace
