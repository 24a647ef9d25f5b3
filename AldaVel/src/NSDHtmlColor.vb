Namespace Global
    ''' <summary>HTML色名称の処理と色選択コンボボックス</summary>
    ''' <remarks>色は"White"・"LightBlue"などの名称、または"#RRGGBB"の文字列で扱います（ColorTranslator.FromHtml）。</remarks>
    Public Class NSDHtmlColor
        Implements IDisposable

        ''' <summary>
        ''' Holds the combo box whose DrawItem handler is currently attached, or Nothing when none
        ''' is attached.
        ''' </summary>
        Private Cls_ComboBox As System.Windows.Forms.ComboBox = Nothing

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only the event link and the reference are dropped; the combo box's items and
            ' DrawMode stay as they are.
            If Cls_ComboBox IsNot Nothing Then
                RemoveHandler Cls_ComboBox.DrawItem, AddressOf ComboBox_DrawItem
                Cls_ComboBox = Nothing
            End If
        End Sub

        ''' <summary>色名称・"#RRGGBB"から色を取得します。空・不明な名称はColor.Empty</summary>
        Public Function GetColor(ByVal StrVal_Color As String) As System.Drawing.Color
            GetColor = System.Drawing.Color.Empty
            Try
                ' Whitespace-only input is treated like empty and gives Color.Empty.
                If String.IsNullOrEmpty(StrVal_Color) OrElse StrVal_Color.Trim = "" Then Exit Function
                ' FromHtml accepts both known colour names and "#RRGGBB". An unrecognised string
                ' throws and is turned into Color.Empty below.
                GetColor = System.Drawing.ColorTranslator.FromHtml(StrVal_Color.Trim)
            Catch ex As Exception
                GetColor = System.Drawing.Color.Empty
            End Try
        End Function

        ''' <summary>色選択用コンボボックス：設定時にWeb色名称の一覧（色見本付き）を作成します</summary>
        Public Property SetComboBox As System.Windows.Forms.ComboBox
            Get
                Return Cls_ComboBox
            End Get
            Set(ByVal value As System.Windows.Forms.ComboBox)
                ' Detaching from the previous combo box first means assigning the same box twice
                ' never attaches DrawItem twice.
                Dispose()
                Cls_ComboBox = value
                If value Is Nothing Then Exit Property
                With value
                    .BeginUpdate()
                    ' The list is rebuilt from scratch, so a repeated assignment does not
                    ' duplicate names.
                    .Items.Clear()
                    For Each IntColor As System.Drawing.KnownColor In [Enum].GetValues(GetType(System.Drawing.KnownColor))
                        Dim ClsColor As System.Drawing.Color = System.Drawing.Color.FromKnownColor(IntColor)
                        ' System colours, such as the control and window-text colours, are
                        ' skipped, and so are colours that are not fully opaque, such as
                        ' Transparent. Only fixed web colours remain.
                        If ClsColor.IsSystemColor OrElse ClsColor.A < 255 Then Continue For
                        .Items.Add(ClsColor.Name)
                    Next
                    .EndUpdate()
                    ' OwnerDrawFixed makes the combo box raise DrawItem for each row, so
                    ' ComboBox_DrawItem paints the swatches.
                    .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
                End With
                AddHandler value.DrawItem, AddressOf ComboBox_DrawItem
            End Set
        End Property

        ''' <summary>選択されている色名称。設定時は一致する名称を選択します（一覧にない名称は追加して選択）</summary>
        Public Property Color As String
            Get
                ' Returns Nothing both when no combo box is attached and when nothing is selected.
                If Cls_ComboBox Is Nothing OrElse Cls_ComboBox.SelectedItem Is Nothing Then Return Nothing
                Return CStr(Cls_ComboBox.SelectedItem)
            End Get
            Set(ByVal value As String)
                If Cls_ComboBox Is Nothing OrElse String.IsNullOrEmpty(value) Then Exit Property
                For IntCnt As Integer = 0 To Cls_ComboBox.Items.Count - 1
                    ' The match ignores case, so "lightblue" selects the existing "LightBlue"
                    ' entry.
                    If String.Compare(CStr(Cls_ComboBox.Items(IntCnt)), value, StringComparison.OrdinalIgnoreCase) = 0 Then
                        Cls_ComboBox.SelectedIndex = IntCnt
                        Exit Property
                    End If
                Next
                ' Items.Add returns the new index, so a name not in the list, such as "#FF8000",
                ' is appended and selected in one step. Its swatch is still drawn through
                ' GetColor.
                Cls_ComboBox.SelectedIndex = Cls_ComboBox.Items.Add(value)
            End Set
        End Property

        ''' <summary>色見本と名称を描画</summary>
        Private Sub ComboBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
            Try
                e.DrawBackground()
                ' A negative index means there is no item to draw, so only the background is
                ' painted.
                If e.Index < 0 Then Exit Sub
                Dim StrName As String = CStr(CType(sender, System.Windows.Forms.ComboBox).Items(e.Index))
                ' The swatch is 24 pixels wide and inset 2 pixels from the item edges. An item 16
                ' pixels high gets a 12-pixel-high swatch.
                Dim ClsRect As New System.Drawing.Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, 24, e.Bounds.Height - 4)
                ' A name that GetColor cannot resolve gives Color.Empty, which is fully
                ' transparent, so only the black outline shows.
                Using ClsBrush As New System.Drawing.SolidBrush(GetColor(StrName))
                    e.Graphics.FillRectangle(ClsBrush, ClsRect)
                End Using
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, ClsRect)
                ' The name starts 4 pixels to the right of the swatch.
                System.Windows.Forms.TextRenderer.DrawText(e.Graphics, StrName, e.Font, New System.Drawing.Point(ClsRect.Right + 4, e.Bounds.Y + 1), e.ForeColor)
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
