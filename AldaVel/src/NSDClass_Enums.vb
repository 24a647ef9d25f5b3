Namespace Global.NSDClass
    ''' <summary>データ表示位置（一覧の先頭・最後）</summary>
    Public Enum NSD_PG_SearchDataNoStyle
        ''' <summary>
        ''' No values are given, so Data_First is 0 and Data_Last is 1; any stored number depends on
        ''' this order.
        ''' </summary>
        Data_First
        Data_Last
    End Enum
End Namespace
Namespace Global.NSDClass
    ''' <summary>コントロールとデータバッファーの転送方向</summary>
    Public Enum NSD_PG_SetCtrlBuffStyle
        ''' <summary>バッファー→コントロール</summary>
        BufferToCtrl
        ''' <summary>コントロール→バッファー</summary>
        CtrlToBuffer
        ''' <summary>バッファーの初期値をコントロールへ（新規入力）</summary>
        ClearCtrl
    End Enum
End Namespace
