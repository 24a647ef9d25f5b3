Namespace Global
    ''' <summary>
    ''' 検索データ情報
    ''' </summary>
    Public Class NSDSearchDataInfo

        ''' <summary>ヘルプ（一覧）で選択する検索キーの表示情報（コンボボックスの項目）</summary>
        Public Class NSD_HelpSelectDispInfo
            ''' <summary>表示名</summary>
            Public Name As String
            ''' <summary>検索キー番号</summary>
            Public Int_Index As Integer
            ''' <summary>検索キー情報</summary>
            Public Cls_SearchDataNameInfo As Global.NSDDataFile.NSD_SEARCH_DATA_NAME_INFO

            ''' <summary>コンボボックスの表示文字列</summary>
            Public Overrides Function ToString() As String
                ' A ComboBox shows each item through ToString, so only Name appears in the list.
                ' Int_Index and Cls_SearchDataNameInfo stay reachable through the selected item
                ' for the search.
                Return Name
            End Function
        End Class
    End Class
End Namespace
