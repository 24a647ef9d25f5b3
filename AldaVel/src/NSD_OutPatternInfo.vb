Namespace Global.NSDClass
    ''' <summary>
    ''' 出力パターン一覧（パターン名と出力項目ファイルの対応、XMLファイル）
    ''' </summary>
    <Xml.Serialization.XmlRoot("NSDOPL")> _
    Public Class NSD_OutPatternInfo
        Implements IDisposable

        ''' <summary>パターン一覧</summary>
        <Xml.Serialization.XmlElement("Items")> _
        Public Items As New List(Of NSD_OutPatternItem)

        ''' <summary>パターン一件</summary>
        Public Class NSD_OutPatternItem
            ''' <summary>パターン名</summary>
            Public PatternName As String
            ''' <summary>出力項目ファイル名</summary>
            Public FileName As String
            ''' <summary>項目数</summary>
            Public ItemCount As Integer
        End Class

        ''' <summary>パターンを追加する</summary>
        Public Sub AddItem(ByVal StrVal_PatternName As String, ByVal StrVal_FileName As String, ByVal IntVal_ItemCount As Integer)
            ' No check is made for duplicates, so the same pattern name can be added twice.
            Items.Add(New NSD_OutPatternItem With {.PatternName = StrVal_PatternName, .FileName = StrVal_FileName, .ItemCount = IntVal_ItemCount})
        End Sub

        ''' <summary>パターン一覧をファイルに書き込む（フォルダーが無ければ作成）</summary>
        Public Sub Write_PatternList(ByVal StrVal_FileName As String, ByVal ClsVal_Info As NSD_OutPatternInfo)
            Using ClsXmlControl As New NSDFile.NSDXmlFile
                ' ClsVal_Info is the object serialized, not Me. Because of XmlElement on a list,
                ' each pattern is written as its own Items element directly under the NSDOPL root.
                ClsXmlControl.WriteXmlFile(StrVal_FileName, GetType(NSD_OutPatternInfo), ClsVal_Info)
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only the list is emptied, and the object stays usable after Dispose.
            Items.Clear()
        End Sub
    End Class
End Namespace
