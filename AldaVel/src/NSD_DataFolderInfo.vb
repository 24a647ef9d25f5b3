Namespace Global
    ''' <summary>データフォルダー情報</summary>
    ''' <remarks>
    ''' このシステムではデータフォルダーを選択させず、既定フォルダー（Mdl_FileFolder）を使用します。
    ''' 保持する資源はありません（Using用）。
    ''' </remarks>
    Public Class NSD_DataFolderInfo
        Implements IDisposable
        ''' <summary>
        ''' Calling this has no effect, so disposing more than once, or never, changes nothing.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
