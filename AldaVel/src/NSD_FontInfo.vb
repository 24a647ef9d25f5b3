Namespace Global
    ''' <summary>プログラム共通フォント情報</summary>
    ''' <remarks>
    ''' Mdl_SystemMainのモジュール変数として両プログラムの起動時に作成されるため、コンストラクターで
    ''' 画面・フォントを作成しません。このシステムでは個別のフォントを保持しないため解放する資源はありません。
    ''' </remarks>
    Public Class NSD_FontInfo
        Implements IDisposable
        ''' <summary>
        ''' Nothing is held, so this does nothing and can be called any number of times, including
        ''' from the module's shutdown.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        ''' <summary>Pg内共通フォントデータ</summary>
        Public Class NSDFontInfo
        End Class
    End Class
End Namespace
