Namespace Global.NSDClass
    ''' <summary>
    ''' コントロール共通設定
    ''' </summary>
    Public Class NSD_ControlInfo

        ''' <summary>
        ''' 文字色を黒にする（グループ・パネルは中のコントロールにも引き継がれる）
        ''' </summary>
        Public Sub SetForeColorBlack(ByVal Ctrl As System.Windows.Forms.Control)
            Try
                If Ctrl IsNot Nothing Then Ctrl.ForeColor = Color.Black
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' コンボボックス（リストボタン）用の▼イメージを作成する
        ''' </summary>
        ''' <returns>背景透明に黒の▼（17x18のボタンの中央）</returns>
        ''' <remarks>
        ''' The button tiles its background image; the image is larger than the button at the
        ''' largest display size (x1.4), so the mark is never repeated.
        ''' </remarks>
        Public Function GetDropDownComboButtonImage() As System.Drawing.Bitmap
            Dim BmpImage As New Bitmap(32, 32)
            Using G As Graphics = Graphics.FromImage(BmpImage)
                G.Clear(Color.Transparent)
                G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                G.FillPolygon(Brushes.Black, New PointF() {New PointF(4.5F, 6.5F), New PointF(12.5F, 6.5F), New PointF(8.5F, 11.5F)})
            End Using
            Return BmpImage
        End Function
    End Class
End Namespace
