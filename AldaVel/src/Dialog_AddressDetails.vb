' Shows a dialog for entering one name and mail address pair, either as a new entry or as an edit
' of a row in a list view. Before showing it, the caller sets EditStyle, EM_LV (a ListView whose
' rows hold an NSDSTbl_MailAddress in Tag), and optionally AddressInfo, the colours and the parent
' form. On Load, SetControl sets the title and attaches NSDTextBox helpers to both fields; in edit
' mode it also fills the fields from the first selected row and remembers that row's index. OK
' rejects an empty address or one that matches another row regardless of case, writes the values,
' and closes with DialogResult.OK.
Imports NSDCtrl

''' <summary>
''' アドレス帳入力ダイアログ
''' </summary>
''' <remarks></remarks>
Public Class Dialog_AddressDetails
#Region "【定数定義】"
    ''' <summary>
    ''' set/getプロパティ使用時、状態を示す変数 
    ''' </summary>
    ''' <remarks></remarks>
    Enum NSD_EDIT_STYLE
        ''' <summary>
        ''' 新規追加中
        ''' </summary>
        ''' <remarks></remarks>
        STYLE_ADD = 0
        ''' <summary>
        ''' 編集(選択者)
        ''' </summary>
        ''' <remarks></remarks>
        STYLE_EDIT = 1
    End Enum
    ''' <summary>
    ''' テキスト入力欄を指定するインデックス 
    ''' </summary>
    ''' <remarks></remarks>
    Enum NSD_Txt_Index As Integer
        ''' <summary>
        ''' 名前(表示可能文字列)のインデックス
        ''' </summary>
        ''' <remarks></remarks>
        Index_Name = 0
        ''' <summary>
        ''' アドレス(メールアドレス)のインデックス
        ''' </summary>
        ''' <remarks></remarks>
        Index_Address = 1
        ''' <summary>
        ''' 最大インデックス
        ''' </summary>
        ''' <remarks></remarks>
        MAXINDEX = Index_Address
    End Enum

#End Region
#Region "【プライベート変数】"
    ''' <summary>
    ''' Held as Object and called late-bound, so whatever is assigned must expose a Refresh method
    ''' when the dialog moves. The reference is cleared when the form closes.
    ''' </summary>
    Dim Cls_ParentForm As Object = Nothing                                      'フォームによって呼び出された場合の、親ウィンドウ
    Dim IntCls_EditStyle As NSD_EDIT_STYLE = NSD_EDIT_STYLE.STYLE_ADD           '編集中のデータ属性 
    ''' <summary>
    ''' In add mode, OK fills this record, creating one if the caller supplied none. The caller
    ''' reads it back through AddressInfo.
    ''' </summary>
    Dim Cls_OneAddress As NSDSystemTable.NSDSTbl_MailAddress = Nothing          '編集中のデータ 
    Dim Cls_LV As System.Windows.Forms.ListView = Nothing                       '編集中データを保持する、ListView 
    ''' <summary>
    ''' One helper per input field, indexed by NSD_Txt_Index. The array is rebuilt by SetControl
    ''' when the form loads.
    ''' </summary>
    Dim Cls_TxtBox() As NSDTextBox = Nothing
    ''' <summary>
    ''' The colour fields are copied into the helpers once, in SetControl at load time. Changing the
    ''' colour properties after the dialog has loaded does not reach the helpers.
    ''' </summary>
    Dim Cls_GotFocusColor As Color = ColorTranslator.FromOle(RGB(255, 255, 128))          'フォーカス取得時の背景色(初期値) 
    Dim Cls_GotFocus_LabelColor As Color = ColorTranslator.FromOle(RGB(0, 0, 255))        'フォーカス取得時のラベルの色(初期値) 
    Dim Cls_TextBoxForColor As Color = Color.Black                              'テキスト入力欄の標準前景色(初期値) 
    ''' <summary>
    ''' -1 means no list row is being edited. In edit mode SetControl stores the selected row's
    ''' index here, so the duplicate check can ignore that row's own address.
    ''' </summary>
    Dim IntCls_SelectLVIndex As Integer = -1
#End Region

    ''' <summary>
    ''' Any exception raised while validating or saving is caught and discarded here, and the dialog
    ''' stays open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Call OK_Button_Click_Sub()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub OK_Button_Click_Sub()
        Try
            Dim StrLS_Address As String = Txt_EMailAddress.Text
            ' An empty address stops the save: a message is shown, focus returns to the address
            ' field, and the dialog stays open.
            If NSDIsNullOrEmpty(StrLS_Address) Then
                Call NSDMsgBox("メールアドレスを入力してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                Txt_EMailAddress.Focus()
                Exit Sub
            End If
            StrLS_Address = StrLS_Address.ToUpper()
            '-----------------------------------------------------------------------------------------
            With EM_LV
                Dim IntLS_Cnt As Integer
                Dim StrLS_TmpAddress As String = Nothing
                For IntLS_Cnt = 0 To .Items.Count - 1
                    ' Subitem 0 is the row's own text, so field index k is stored in subitem k+1.
                    ' The address is therefore read from subitem 2.
                    StrLS_TmpAddress = CloneStringValue(.Items(IntLS_Cnt).SubItems(NSD_Txt_Index.Index_Address + 1).Text)
                    ' A row with a blank address never counts as a duplicate.
                    If Not String.IsNullOrEmpty(StrLS_TmpAddress) Then
                        If StrLS_TmpAddress.ToUpper() = StrLS_Address Then

                            ' A match on the row being edited is only the record's old value, so
                            ' it is allowed, for example when only the casing changes. In add mode
                            ' the remembered index is -1, so every match is rejected.
                            Dim BlnLS_Selected As Boolean = False
                            If IntCls_SelectLVIndex <> -1 Then
                                If IntCls_SelectLVIndex = .Items(IntLS_Cnt).Index Then
                                    BlnLS_Selected = True
                                End If
                            End If
                            If Not BlnLS_Selected Then
                                Call NSDMsgBox("既に、同一のメールアドレスが入力されています。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            End With
            '-----------------------------------------------------------------------------------------
            '値のセット
            '-----------------------------------------------------------------------------------------
            Select Case IntCls_EditStyle
                ' Add mode fills only the record. The list view is not changed here.
                Case NSD_EDIT_STYLE.STYLE_ADD
                    If Cls_OneAddress Is Nothing Then
                        Cls_OneAddress = New NSDSystemTable.NSDSTbl_MailAddress()
                    End If
                    With Cls_OneAddress
                        .Str_Name = Me.Txt_Name.Text
                        .Str_EAddress = Me.Txt_EMailAddress.Text
                    End With
                ' Edit mode writes the typed values into both the visible subitems and the record
                ' held in the row's Tag, keeping the display and the data in step. The target is
                ' the row that is selected when OK is pressed.
                Case NSD_EDIT_STYLE.STYLE_EDIT
                    With EM_LV.SelectedItems(0)
                        .SubItems(NSD_Txt_Index.Index_Name + 1).Text = Me.Txt_Name.Text                      '名前
                        .SubItems(NSD_Txt_Index.Index_Address + 1).Text = Me.Txt_EMailAddress.Text           'メールアドレス
                    End With
                    Dim Cls_DataAddress As NSDSystemTable.NSDSTbl_MailAddress = CType(EM_LV.SelectedItems(0).Tag, NSDSystemTable.NSDSTbl_MailAddress)
                    Cls_DataAddress.Str_Name = Me.Txt_Name.Text                                     '名前
                    Cls_DataAddress.Str_EAddress = Me.Txt_EMailAddress.Text                         'メールアドレス
            End Select
            'ダイアログ戻り値の設定
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' DialogResult is set before Close, so a ShowDialog call returns OK.
            Call Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            Call Cancel_Button_Click_Sub()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Cancel closes without touching AddressInfo or the list view.
    ''' </summary>
    Private Sub Cancel_Button_Click_Sub()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' 親フォームの指定 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MyParentForm() As Object
        Set(ByVal value As Object)
            Cls_ParentForm = value
        End Set
        Get
            Return Cls_ParentForm
        End Get
    End Property

    ''' <summary>
    ''' 編集モードの指定 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property EditStyle() As NSD_EDIT_STYLE
        Set(ByVal value As NSD_EDIT_STYLE)
            IntCls_EditStyle = value
        End Set
        Get
            Return IntCls_EditStyle
        End Get
    End Property
    ''' <summary>
    ''' 管理対象データの指定 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property AddressInfo() As NSDSystemTable.NSDSTbl_MailAddress
        Set(ByVal value As NSDSystemTable.NSDSTbl_MailAddress)
            ' A record supplied here is filled in place by OK in add mode, not replaced.
            Cls_OneAddress = value
        End Set
        Get
            Return Cls_OneAddress
        End Get
    End Property
    ''' <summary>
    ''' edit中に同一情報があるかを管理するための、リスト 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property EM_LV() As ListView
        Set(ByVal value As ListView)
            ' Used by the duplicate check on OK and, in edit mode, as the source and target of the
            ' edited row. Set it before the dialog loads so SetControl can read the selection.
            Cls_LV = value
        End Set
        Get
            Return Cls_LV
        End Get
    End Property

    ''' <summary>
    ''' テキスト入力欄フォーカス取得時の背景色
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property TxtGotFocusColor() As Color
        Set(ByVal value As Color)
            ' Read only by SetControl during Load, so it must be set before the dialog is shown.
            Cls_GotFocusColor = value
            Exit Property
        End Set
        Get
            Return Cls_GotFocusColor
        End Get
    End Property
    ''' <summary>
    ''' 入力欄フォーカス取得時の入力欄キャプション前景色 
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property GotFocus_LabelColor() As Color
        Set(ByVal value As Color)
            Cls_GotFocus_LabelColor = value
            Exit Property
        End Set
        Get
            Return Cls_GotFocus_LabelColor
        End Get
    End Property
    ''' <summary>
    ''' 入力欄の前景色(標準色)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property TxtForColor() As Color
        Set(ByVal value As Color)
            Cls_TextBoxForColor = value
            Exit Property
        End Set
        Get
            Return Cls_TextBoxForColor
        End Get
    End Property

    ''' <summary>
    ''' Load calls SetControl(True). That single call sets the title, builds the helpers and does
    ''' the edit-mode prefill.
    ''' </summary>
    Private Sub Dialog_AddressDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call SetControl(True)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 親に再描画をかける
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Dialog_AddressDetails_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            ' Repainting the parent on every move redraws the area the dialog has just uncovered.
            ' Errors from the late-bound call are ignored.
            If Cls_ParentForm IsNot Nothing Then
                Call Cls_ParentForm.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Dialog_AddressDetails_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Cls_ParentForm IsNot Nothing Then
                ' Dropping the reference on close means later moves or refreshes cannot reach the
                ' parent.
                Cls_ParentForm = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Txt_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Txt_Name.PreviewKeyDown, Txt_EMailAddress.PreviewKeyDown
        ' Compared with e.Shift so that Shift+Enter can be turned into Up below.
        Const BlnConst_SHIFT_PRESSED As Boolean = True
        Dim EnumLS_KeyCode As Keys
        Try
            EnumLS_KeyCode = e.KeyCode
            '--------------------------------------------------------------------------------
            '何らかのキー(Shift+Enterも)を押下、エンター実行なら、それぞれステータス変更を行う
            '--------------------------------------------------------------------------------
            Select Case EnumLS_KeyCode
                ' Up and Down pass through unchanged. Enter becomes Up only while Shift is held,
                ' so Shift+Enter in the address field moves back to the name field.
                Case Keys.Up, Keys.Down
                Case Keys.Enter, Keys.Return
                    'Shiftキー押下状態なら、強制的にUpキー押下として扱う
                    If e.Shift = BlnConst_SHIFT_PRESSED Then
                        EnumLS_KeyCode = Keys.Up
                    End If
            End Select
            Select Case EnumLS_KeyCode
                Case Keys.Up
                    '↑キーを押下したら、前の項目へ遷移
                    If sender Is Me.Txt_EMailAddress Then
                        Me.Txt_Name.Focus()
                        ' Setting IsInputKey makes the text box treat the key as input, so the
                        ' form does not also handle it as a dialog key. Up in the name field has
                        ' no previous field and does nothing.
                        e.IsInputKey = True
                    End If
                Case Keys.Down, Keys.Enter
                    '↓キー、エンター実行押下したら、次の項目へ遷移
                    If sender Is Me.Txt_Name Then
                        Me.Txt_EMailAddress.Focus()
                        e.IsInputKey = True
                    ElseIf sender Is Me.Txt_EMailAddress Then
                        ' From the address field, Down or Enter moves focus to OK without pressing
                        ' it. The user then presses Enter again to save.
                        Me.OK_Button.Focus()
                        e.IsInputKey = True
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 各ボタン、各ラベル、各キャプション、各入力欄の表示制御 
    ''' </summary>
    ''' <param name="BlnVal_Set"></param>
    ''' <remarks></remarks>
    Private Sub SetControl(ByVal BlnVal_Set As Boolean)
        ' Only a True argument does any work. False returns before the title or the helpers are
        ' touched.
        Const BlnConst_Default As Boolean = True
        Try
            '------------------------------------------------------------------------------------------------------------
            'フォームタイトル
            '------------------------------------------------------------------------------------------------------------
            If BlnVal_Set = False Then
                Exit Sub
            ElseIf BlnVal_Set = BlnConst_Default Then
                ' The title is "メールアドレス" plus "追加" in add mode or "編集" in edit mode. Any other
                ' EditStyle value leaves just the base text.
                Dim StrLS_Info As String = "メールアドレス"
                Select Case IntCls_EditStyle
                    Case NSD_EDIT_STYLE.STYLE_ADD
                        StrLS_Info += "追加"
                    Case NSD_EDIT_STYLE.STYLE_EDIT
                        StrLS_Info += "編集"
                End Select
                Me.Text = StrLS_Info
            Else
                Exit Sub
            End If
            '------------------------------------------------------------------------------------------------------------
            'テキスト入力欄フレームワークへの操作権限を付与
            '------------------------------------------------------------------------------------------------------------
            ReDim Cls_TxtBox(NSD_Txt_Index.MAXINDEX)
            Dim IntLS_Cnt As Integer
            For IntLS_Cnt = 0 To Cls_TxtBox.Length - 1
                Cls_TxtBox(IntLS_Cnt) = New NSDTextBox()
                With Cls_TxtBox(IntLS_Cnt)
                    'テキスト入力フレームワークの、操作権限を付与する
                    Select Case IntLS_Cnt       'カウント = テキスト入力欄のインデックス
                        Case NSD_Txt_Index.Index_Name
                            .SetTextBox = Txt_Name
                            .SetLabel = Lbl_Name
                        Case NSD_Txt_Index.Index_Address
                            .SetTextBox = Txt_EMailAddress
                            .SetLabel = Lbl_EMailAddress
                            .InputStyle = NSDTextBox.NSD_TEXT_INPUT_STYLE.INPUT_EMAIL
                    End Select
                    '共通プロパティの設定
                    .BackColorChange = True
                    .GotFocusColor = Cls_GotFocusColor                          'フォーカスが入った時の背景色
                    .TextBoxForColor = Cls_TextBoxForColor                      '標準テキストボックス前景色
                    .LabelColorChange = True                                    'ラベル表記色変更可
                    .GotFocus_LabelColor = Cls_GotFocus_LabelColor              'フォーカス取得時のラベルの色
                End With
            Next
            ' Reset before the edit-mode lookup, so add mode or an empty selection leaves -1 and
            ' the OK check treats every match as a duplicate.
            IntCls_SelectLVIndex = -1
            Select Case IntCls_EditStyle
                Case NSD_EDIT_STYLE.STYLE_ADD
                Case NSD_EDIT_STYLE.STYLE_EDIT
                    If EM_LV IsNot Nothing Then
                        If EM_LV.SelectedItems IsNot Nothing Then
                            ' Count is used as a Boolean, so any non-zero count enters. Only the
                            ' first selected row is used.
                            If EM_LV.SelectedItems.Count Then
                                '選択されたアイテムのインデックスを保持しておく
                                IntCls_SelectLVIndex = EM_LV.SelectedItems(0).Index
                                ' The fields are filled from the record in the row's Tag, not from
                                ' the subitem text. In edit mode the rows are expected to carry
                                ' that record type.
                                Dim Cls_SelectAddress As NSDSystemTable.NSDSTbl_MailAddress = CType(EM_LV.SelectedItems(0).Tag, NSDSystemTable.NSDSTbl_MailAddress)
                                Me.Txt_Name.Text = Cls_SelectAddress.Str_Name
                                Me.Txt_EMailAddress.Text = Cls_SelectAddress.Str_EAddress
                            End If
                        End If
                    End If
            End Select
            '------------------------------------------------------------------------------------------------------------
        Catch ex As Exception

        End Try
    End Sub
End Class
