''' <summary>
''' Holds one enumeration of value kinds: integers of each width and sign, floating, text, boolean,
''' date, decimal, pointer-sized and object types. Its members are numbered implicitly from 0 in
''' declaration order.
''' </summary>
Public Class NSDData

    Public Enum NSD_DATA_STYLE

        STYLE_ENUM

        STYLE_BYTE

        STYLE_SBYTE

        STYLE_USHORT

        STYLE_SHORT

        STYLE_UINTEGER

        STYLE_INTEGER

        STYLE_ULONG

        STYLE_LONG

        STYLE_SINGLE

        STYLE_DOUBLE

        STYLE_CHAR

        STYLE_STRING

        STYLE_BOOLEAN

        STYLE_DATE

        STYLE_DATETIME

        STYLE_DECIMAL

        STYLE_INT16

        STYLE_INT32

        STYLE_INT64

        STYLE_UINT16

        STYLE_UINT32

        STYLE_UINT64

        STYLE_INTPTR

        STYLE_UINTPTR

        STYLE_OBJECT

    End Enum

End Class
