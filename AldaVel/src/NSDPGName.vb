Namespace Global
    ''' <summary>プログラム名・クライアント関連</summary>
    Public Class NSDPGName
        ''' <summary>複数クライアントからの利用確認</summary>
        ''' <remarks>このシステムはクライアントの確認を行いません（STYLE_NoCheck）。保持する資源はありません。</remarks>
        Public Class NSD_ANY_CLIENT
            Implements IDisposable
            ''' <summary>
            ''' The empty body satisfies IDisposable, because the class holds nothing to release.
            ''' Calling Dispose once or many times has no effect, so a Using block around this
            ''' object costs nothing.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub
            ''' <summary>クライアント確認方法</summary>
            Public Enum NSD_OK_CLIENT_STYLE
                ''' <summary>確認しない</summary>
                STYLE_NoCheck = 0
            End Enum
        End Class
    End Class
End Namespace
