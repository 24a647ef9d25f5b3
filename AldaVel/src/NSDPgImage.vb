''' <summary>プログラム共通イメージ（Mdl_Common.ClsPub_PgImage）</summary>
Public Class NSDPgImage
    Implements IDisposable

    ''' <summary>ボタン用イメージ一覧（書込ボタンはイメージがある場合のみ使用）</summary>
    Public IMGList As System.Windows.Forms.ImageList

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose may be called more than once, because the Nothing check and the reset below make
        ' each later call do nothing.
        If IMGList IsNot Nothing Then
            IMGList.Dispose()
            IMGList = Nothing
        End If
    End Sub
End Class
