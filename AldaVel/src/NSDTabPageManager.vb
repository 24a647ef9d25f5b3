Namespace Global
    ''' <summary>
    ''' タブページ管理
    ''' </summary>
    ''' <remarks>
    ''' The main form only declares and releases one (it has no tab pages to manage), so this
    ''' class holds nothing and Dispose has nothing to free.
    ''' </remarks>
    Public Class NSDTabPageManager
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
