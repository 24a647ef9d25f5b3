''' <summary>
''' A modal dialog that edits one memo string. Before showing it, the caller sets MemoText, Title
''' and optionally MyParentForm. Load copies the title into the caption and the text into the box,
''' then applies the shared font, text colour, display-size style and centring. OK writes the
''' trimmed text back into MemoText with DialogResult OK, while Cancel leaves MemoText as the caller
''' set it. While the dialog moves, the parent is repainted, and focus changes switch the box's
''' background colour.
''' </summary>
Public Class Dialog_Memo
    Private Cls_ParentForm As Object = Nothing
    Private StrCls_Title As String = "メモ"
    Private Str_Text As String = Nothing

    ''' <summary>
    ''' 「ＯＫ」ボタン。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ''*** メモテキスト ***'
        Str_Text = Txt_Memo.Text.TrimEnd()
        ' Setting DialogResult before Close makes ShowDialog return OK, so the caller should read
        ' MemoText only on that result. TrimEnd drops trailing spaces and line breaks, e.g. "abc
        ' " followed by a newline becomes "abc".
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' 「キャンセル」ボタン。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Str_Text is not touched here, so MemoText still returns whatever the caller assigned
        ' before showing the dialog.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' メモテキスト
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MemoText() As String
        Get
            Return Str_Text
        End Get
        Set(value As String)
            ' Load reads this value, so it must be set before the dialog is shown; after OK it
            ' holds the edited text instead.
            Str_Text = value
        End Set
    End Property

    ''' <summary>
    ''' タイトル
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Title() As String
        Get
            Return StrCls_Title
        End Get
        Set(value As String)
            ' The title only reaches the caption during Load, so setting it after the form has
            ' loaded does not change the caption.
            StrCls_Title = value
        End Set
    End Property

    ''' <summary>
    ''' 呼び出し元のフォームハンドル
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyParentForm() As Object
        Get
            Return Cls_ParentForm
        End Get
        Set(value As Object)
            ' The property is typed as Object, so Move can call Refresh late-bound; leaving it
            ' Nothing turns the repaint off.
            Cls_ParentForm = value
        End Set
    End Property

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Dialog_Memo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' All setup runs in one Try with an empty Catch, so if any step throws, the later steps
        ' are skipped and the form still opens.
        Try
            '-------------------------------------------------------
            'フォーム初期値
            '-------------------------------------------------------
            Me.Text = StrCls_Title
            With Txt_Memo
                ' A Nothing memo shows as an empty box.
                .Text = Str_Text
                'フォント
                .Font = New Font(.Font.FontFamily, Mdl_Common.GetTextFontSize( _
                    NSDClass.NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE.CONTROL_STATE_STYLE_NONE, NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.TEXT_INPUT_TEXT_SIZE_NONE))
                '文字色
                .ForeColor = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TextForColor

            End With

            'フォーム初期値
            Using Cls_State As New NSDClass.NSD_ControlStateInfo
                With Cls_State
                    ' GetInitState must run before SetStateStyle, which applies the client's
                    ' display-size setting to this form.
                    .GetInitState(Me)                   '規定
                    .SetStateStyle(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize)
                    ' The rate is stored in the shared SngPub_DispSizeRate, so any other code
                    ' reading it sees the value computed by the most recent load of this dialog.
                    Mdl_Common.SngPub_DispSizeRate = .GetStateRate(Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize)
                End With
            End Using

            Using Cls_Position As New NSDClass.NSD_WindowsStartPosition
                With Cls_Position
                    ' Centring is placed after the display-size step, so it works from whatever
                    ' size that step leaves the form.
                    .SetPosition(Me, NSDClass.NSD_WindowsStartPosition.NSD_FORM_START_POSITION.POSITION_CENTER)
                End With
            End Using

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' フォームの移動
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Dialog_Memo_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            ' Refresh is a late-bound call on the Object; if the object has no such member, the
            ' error is swallowed by the Catch.
            If Not Cls_ParentForm Is Nothing Then       '親フォームを再描画する
                Cls_ParentForm.Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' フォームのクローズ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Dialog_Memo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            If Not Cls_ParentForm Is Nothing Then
                ' Dropping the reference stops the dialog holding the parent after close, and any
                ' later Move skips the repaint.
                Cls_ParentForm = Nothing
            End If
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' GotFocusイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Txt_Memo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Memo.GotFocus
        Try
            ' While the box has focus, it takes the shared input background colour.
            Txt_Memo.BackColor = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_InputTextBackColor
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' LostFocusイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Txt_Memo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Memo.LostFocus
        Try
            ' On leaving, the box always turns white rather than returning to its previous colour.
            Txt_Memo.BackColor = Color.White
        Catch ex As Exception
        End Try
    End Sub


End Class
