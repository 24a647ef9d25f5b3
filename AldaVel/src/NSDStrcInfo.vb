Namespace Global
    ''' <summary>
    ''' 構造体（クラス）のフィールド情報
    ''' </summary>
    Public Class NSDStrcInfo

        ''' <summary>
        ''' フィールドの型を取得する
        ''' </summary>
        ''' <param name="Fld">対象のフィールド情報</param>
        ''' <returns>フィールドの型（該当なしはType_Unknown）</returns>
        ''' <remarks>
        ''' Visual Basic names one type by two names (Short/Int16, Date/DateTime ...); the VB name
        ''' is returned, so Type_Int16 to Type_UInt64 and Type_Datetime are never the result.
        ''' </remarks>
        Public Function GetOneFieldType(ByVal Fld As System.Reflection.FieldInfo) As NSD_FieldType
            Try
                If Fld Is Nothing Then Return NSD_FieldType.Type_Unknown
                Dim TypVal_Field As System.Type = Fld.FieldType
                ' The enum test must come first, because GetTypeCode reports an enum by its
                ' underlying type. An enum based on Integer would otherwise come back as
                ' Type_Integer.
                If TypVal_Field.IsEnum Then Return NSD_FieldType.Type_Enum
                ' A Nullable field such as Integer? reports TypeCode.Object, so it matches no case
                ' here and ends as Type_Unknown.
                Select Case System.Type.GetTypeCode(TypVal_Field)
                    Case TypeCode.Byte : Return NSD_FieldType.Type_Byte
                    Case TypeCode.SByte : Return NSD_FieldType.Type_SByte
                    Case TypeCode.UInt16 : Return NSD_FieldType.Type_UShort
                    Case TypeCode.Int16 : Return NSD_FieldType.Type_Short
                    Case TypeCode.UInt32 : Return NSD_FieldType.Type_UInteger
                    Case TypeCode.Int32 : Return NSD_FieldType.Type_Integer
                    Case TypeCode.UInt64 : Return NSD_FieldType.Type_ULong
                    Case TypeCode.Int64 : Return NSD_FieldType.Type_Long
                    Case TypeCode.Single : Return NSD_FieldType.Type_Single
                    Case TypeCode.Double : Return NSD_FieldType.Type_Double
                    Case TypeCode.Char : Return NSD_FieldType.Type_Char
                    Case TypeCode.String : Return NSD_FieldType.Type_String
                    Case TypeCode.Boolean : Return NSD_FieldType.Type_Boolean
                    Case TypeCode.DateTime : Return NSD_FieldType.Type_Date
                    Case TypeCode.Decimal : Return NSD_FieldType.Type_Decimal
                End Select
                ' IntPtr and UIntPtr also report TypeCode.Object, so the Select Case cannot match
                ' them. They are compared by type identity after it instead.
                If TypVal_Field Is GetType(IntPtr) Then Return NSD_FieldType.Type_Intptr
                If TypVal_Field Is GetType(UIntPtr) Then Return NSD_FieldType.Type_UIntptr
            Catch ex As Exception
            End Try
            ' Any exception while inspecting the field is swallowed and reaches this line. So does
            ' any type that no check matched, such as Object or a class.
            Return NSD_FieldType.Type_Unknown
        End Function

        ''' <summary>フィールドの型（値はNSDData.NSD_DATA_STYLEと同じ並び）</summary>
        Public Enum NSD_FieldType
            Type_Unknown = -1
            ''' <summary>
            ''' Only Type_Enum has an explicit value, and every later member counts up from it, so
            ''' Type_Byte is 1, Type_Decimal is 16 and Type_UIntptr is 24. Inserting a member shifts
            ''' the value of every member after it.
            ''' </summary>
            Type_Enum = 0
            Type_Byte
            Type_SByte
            Type_UShort
            Type_Short
            Type_UInteger
            Type_Integer
            Type_ULong
            Type_Long
            Type_Single
            Type_Double
            Type_Char
            Type_String
            Type_Boolean
            Type_Date
            Type_Datetime
            Type_Decimal
            Type_Int16
            Type_Int32
            Type_Int64
            Type_UInt16
            Type_UInt32
            Type_UInt64
            Type_Intptr
            Type_UIntptr
        End Enum
    End Class
End Namespace
