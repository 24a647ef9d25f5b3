''' <summary>
''' Holds one nested enumeration that numbers 26 data types, from 0 to 25 with no gaps; the class
''' has no other members or state.
''' </summary>
Public Class NSDData

    ''' <summary>数据类型</summary>
    Public Enum NSD_DATA_STYLE
        STYLE_ENUM = 0
        STYLE_BYTE = 1
        STYLE_SBYTE = 2
        STYLE_USHORT = 3
        STYLE_SHORT = 4
        STYLE_UINTEGER = 5
        STYLE_INTEGER = 6
        STYLE_ULONG = 7
        STYLE_LONG = 8
        STYLE_SINGLE = 9
        STYLE_DOUBLE = 10
        STYLE_CHAR = 11
        STYLE_STRING = 12
        STYLE_BOOLEAN = 13
        STYLE_DATE = 14
        STYLE_DATETIME = 15
        STYLE_DECIMAL = 16
        ''' <summary>
        ''' STYLE_INT16 to STYLE_UINT64 keep their own values, 17 to 22, apart from STYLE_SHORT and
        ''' similar members, so comparing styles treats them as different.
        ''' </summary>
        STYLE_INT16 = 17
        STYLE_INT32 = 18
        STYLE_INT64 = 19
        STYLE_UINT16 = 20
        STYLE_UINT32 = 21
        STYLE_UINT64 = 22
        STYLE_INTPTR = 23
        STYLE_UINTPTR = 24
        STYLE_OBJECT = 25
    End Enum


End Class
