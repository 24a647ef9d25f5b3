Namespace Global.NSDClass
    ''' <summary>
    ''' 機能キー情報：登録したキーをパネル上のボタンで表示し、キーごとの使用可否を持つ
    ''' </summary>
    ''' <remarks>
    ''' A panel button takes no focus; its click acts as the key pressed on the parent form:
    ''' the focused control gets PreviewKeyDown, then the form's ProcessCmdKey runs.
    ''' </remarks>
    Public Class NSD_ControlFKeyInfo
        Implements IDisposable

        ''' <summary>親フォーム（キー操作の送り先）</summary>
        Public Property ParentForm As System.Windows.Forms.Form
        ''' <summary>ボタンの標準の高さ</summary>
        Public Property StdHeight As Integer = 35
        ''' <summary>ボタンの幅</summary>
        Public Property InitWidth As Integer = 80
        ''' <summary>キー名の前の括弧</summary>
        Public Property FKey_BeforeBrackets As String = "["
        ''' <summary>キー名の後の括弧</summary>
        Public Property FKey_AfterBrackets As String = "]"
        ''' <summary>表示形式</summary>
        Public Property DispStyle As NSD_FKey_Disp_Style = NSD_FKey_Disp_Style.Style_Name_FKey
        ''' <summary>ボタンを置くパネル</summary>
        Public Property KeyPanel As System.Windows.Forms.Panel

        ''' <summary>登録順のキー</summary>
        Private Cls_KeyList As New List(Of Keys)
        ''' <summary>
        ''' Every dictionary is keyed by the full Keys value including modifier bits, so F1 and
        ''' Shift+F1 are separate entries; names, flags and buffers are filled by SetKeyInfo,
        ''' buttons only by SetKeyPanel.
        ''' </summary>
        Private Cls_KeyName As New Dictionary(Of Keys, String)
        Private Cls_KeyEnabled As New Dictionary(Of Keys, Boolean)
        Private Cls_KeyBuff As New Dictionary(Of Keys, Boolean)
        Private Cls_KeyButton As New Dictionary(Of Keys, Button)

        ''' <summary>キーの使用可否（未登録のキーはFalse）。ボタンの使用可否も変わる</summary>
        Default Public Property Item(ByVal IntVal_Key As System.Windows.Forms.Keys) As Boolean
            Get
                Dim BlnVal As Boolean = False
                ' TryGetValue leaves BlnVal False, so an unregistered key reads as disabled.
                Cls_KeyEnabled.TryGetValue(IntVal_Key, BlnVal)
                Return BlnVal
            End Get
            Set(ByVal value As Boolean)
                ' An unregistered key is ignored, so a key must go through SetKeyInfo before it
                ' can be enabled or disabled.
                If Not Cls_KeyList.Contains(IntVal_Key) Then Exit Property
                Cls_KeyEnabled(IntVal_Key) = value
                Dim Btn As Button = Nothing
                ' A button exists only after SetKeyPanel; before that only the flag changes, and
                ' SetKeyPanel later copies the flag into Btn.Enabled.
                If Cls_KeyButton.TryGetValue(IntVal_Key, Btn) Then Btn.Enabled = value
            End Set
        End Property

        ''' <summary>テキストボックスを抜けた時に戻す使用可否</summary>
        Public Property Bln_KeyBuff(ByVal IntVal_Key As System.Windows.Forms.Keys) As Boolean
            Get
                Dim BlnVal As Boolean = False
                Cls_KeyBuff.TryGetValue(IntVal_Key, BlnVal)
                Return BlnVal
            End Get
            Set(ByVal value As Boolean)
                ' Unlike Item, this setter also stores values for keys that are not registered.
                Cls_KeyBuff(IntVal_Key) = value
            End Set
        End Property

        ''' <summary>使用可否と、テキストボックスを抜けた時に戻す値を設定する</summary>
        Public WriteOnly Property SetEnabled(ByVal IntVal_Key As System.Windows.Forms.Keys) As Boolean
            Set(ByVal value As Boolean)
                ' Item ignores unregistered keys, but Bln_KeyBuff still records the value.
                Item(IntVal_Key) = value
                Bln_KeyBuff(IntVal_Key) = value
            End Set
        End Property

        ''' <summary>キーを登録する（使用可で登録）</summary>
        Public Sub SetKeyInfo(ByVal IntVal_Key As System.Windows.Forms.Keys, ByVal StrVal_Name As String)
            If IntVal_Key = Keys.None Then Exit Sub
            ' Registering a key again keeps its place in the button order, replaces its name and
            ' resets both flags to True.
            If Not Cls_KeyList.Contains(IntVal_Key) Then Cls_KeyList.Add(IntVal_Key)
            Cls_KeyName(IntVal_Key) = StrVal_Name
            Cls_KeyEnabled(IntVal_Key) = True
            Cls_KeyBuff(IntVal_Key) = True
        End Sub

        ''' <summary>ボタンの表示文字（例："支援" 改行 "[F1]"）</summary>
        Private Function GetCaption(ByVal IntVal_Key As Keys) As String
            ' Keys.KeyCode strips the modifier bits; the modifiers are then prefixed, so F5 with
            ' Shift and Control gives "Shift+Ctrl+F5", and with the name "Save" and the default
            ' brackets the caption is "Save", a line break, then "[Shift+Ctrl+F5]".
            Dim StrKey As String = (IntVal_Key And Keys.KeyCode).ToString
            If (IntVal_Key And Keys.Alt) = Keys.Alt Then StrKey = "Alt+" & StrKey
            If (IntVal_Key And Keys.Control) = Keys.Control Then StrKey = "Ctrl+" & StrKey
            If (IntVal_Key And Keys.Shift) = Keys.Shift Then StrKey = "Shift+" & StrKey
            Return Cls_KeyName(IntVal_Key) & vbCrLf & FKey_BeforeBrackets & StrKey & FKey_AfterBrackets
        End Function

        ''' <summary>登録したキーのボタンをパネルに作成する</summary>
        Public Sub SetKeyPanel()
            If KeyPanel Is Nothing Then Exit Sub
            ' Existing buttons are removed first, so calling this again does not duplicate buttons
            ' or Click handlers.
            RemoveButtons()
            For Each IntKey As Keys In Cls_KeyList
                Dim Btn As New NSD_FKeyButton
                Btn.Text = GetCaption(IntKey)
                Btn.Tag = IntKey
                ' The button takes the current flag, so enabling or disabling done before the
                ' panel was built is kept.
                Btn.Enabled = Item(IntKey)
                AddHandler Btn.Click, AddressOf KeyButton_Click
                Cls_KeyButton(IntKey) = Btn
                KeyPanel.Controls.Add(Btn)
            Next
            ' Layout is left to ReSetKeyPanel, so the first build and later resizes use the same
            ' sizing.
            ReSetKeyPanel(KeyPanel)
        End Sub

        ''' <summary>
        ''' ボタンをパネルの高さに合わせて並べ直す（表示サイズ変更後）
        ''' </summary>
        Public Sub ReSetKeyPanel(ByVal Pnl As System.Windows.Forms.Panel)
            If Pnl Is Nothing Then Exit Sub
            KeyPanel = Pnl
            ' The buttons scale with the panel: the panel is 3 pixels higher than a button.
            Dim SngRate As Single = Math.Max(1.0F, (Pnl.ClientSize.Height - 3) / CSng(Math.Max(1, StdHeight)))
            Dim IntLeft As Integer = 0
            For Each IntKey As Keys In Cls_KeyList
                Dim Btn As Button = Nothing
                If Not Cls_KeyButton.TryGetValue(IntKey, Btn) Then Continue For
                Btn.Bounds = New Rectangle(IntLeft, 0, CInt(InitWidth * SngRate), CInt(StdHeight * SngRate))
                ' Buttons run left to right in registration order with a 2-pixel gap; keys without
                ' a button take no space.
                IntLeft += Btn.Width + 2
            Next
        End Sub

        ''' <summary>
        ''' テキストボックスに登録したキー（FKeyInfoのCls_Enabled_True_List）の使用可否を切り替える
        ''' </summary>
        ''' <param name="BlnVal_UseTextBoxKeys">テキストボックスのキー一覧を使う</param>
        ''' <param name="BlnVal_Enter">True：入った時（使用可にする） False：抜けた時（Bln_KeyBuffに戻す）</param>
        Public Sub SetKeyEnabled(ByVal ClsVal_TextBox As Global.NSDCtrl.NSDTextBox, ByVal BlnVal_UseTextBoxKeys As Boolean, ByVal BlnVal_Enter As Boolean)
            If ClsVal_TextBox Is Nothing OrElse BlnVal_UseTextBoxKeys = False Then Exit Sub
            ' The text box's FKeyInfo must be an NSD_ControlFKeyInfo_EnabledInfo with a list;
            ' otherwise nothing changes.
            Dim ClsInfo As NSD_ControlFKeyInfo_EnabledInfo = TryCast(ClsVal_TextBox.FKeyInfo, NSD_ControlFKeyInfo_EnabledInfo)
            If ClsInfo Is Nothing OrElse ClsInfo.Cls_Enabled_True_List Is Nothing Then Exit Sub
            For Each ObjKey As Object In ClsInfo.Cls_Enabled_True_List
                Dim IntKey As Keys = CType(ObjKey, Keys)
                ' Entering enables each listed key; leaving restores each one to its Bln_KeyBuff
                ' value, which is False if none was stored.
                Item(IntKey) = If(BlnVal_Enter, True, Bln_KeyBuff(IntKey))
            Next
        End Sub

        ''' <summary>ボタンのクリックをキー入力として親フォームへ送る</summary>
        Private Sub KeyButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' Tag holds the Keys value set in SetKeyPanel; any exception, including one from
                ' the form's handler, is swallowed below.
                Dim IntKey As Keys = CType(DirectCast(sender, Control).Tag, Keys)
                ' Checked again here so that a disabled key never reaches the form.
                If Item(IntKey) = False Then Exit Sub
                PressKey(IntKey)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>キーを押した時と同じ順で処理させる（フォーカスのあるコントロール→フォーム）</summary>
        Private Sub PressKey(ByVal IntVal_Key As Keys)
            If ParentForm Is Nothing Then Exit Sub
            Const BF As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
            ' The innermost focused control.
            Dim Ctrl As Control = ParentForm.ActiveControl
            ' Walks down through nested containers to the innermost focused control, the one that
            ' would receive a real key press.
            Do While TypeOf Ctrl Is ContainerControl AndAlso DirectCast(Ctrl, ContainerControl).ActiveControl IsNot Nothing
                Ctrl = DirectCast(Ctrl, ContainerControl).ActiveControl
            Loop
            If Ctrl IsNot Nothing Then
                ' OnPreviewKeyDown is protected, so it is reached by reflection with the Instance
                ' and NonPublic flags; this raises the control's PreviewKeyDown event.
                GetType(Control).GetMethod("OnPreviewKeyDown", BF).Invoke(Ctrl, New Object() {New PreviewKeyDownEventArgs(IntVal_Key)})
            End If
            ' &H100 is WM_KEYDOWN; wParam carries only the key code, and the modifiers travel
            ' separately in the keyData argument.
            Dim Msg As Message = Message.Create(ParentForm.Handle, &H100, New IntPtr(IntVal_Key And Keys.KeyCode), IntPtr.Zero)
            ' The lookup on the form's runtime type matches ProcessCmdKey(ByRef Message, Keys);
            ' its return value is ignored.
            ParentForm.GetType().GetMethod("ProcessCmdKey", BF, Nothing, New Type() {GetType(Message).MakeByRefType(), GetType(Keys)}, Nothing) _
                .Invoke(ParentForm, New Object() {Msg, IntVal_Key})
        End Sub

        Private Sub RemoveButtons()
            For Each Btn As Button In Cls_KeyButton.Values
                RemoveHandler Btn.Click, AddressOf KeyButton_Click
                ' Each button is detached from its parent before it is disposed.
                If Btn.Parent IsNot Nothing Then Btn.Parent.Controls.Remove(Btn)
                Btn.Dispose()
            Next
            ' After clearing, the Item setter changes only the flag until SetKeyPanel builds new
            ' buttons.
            Cls_KeyButton.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                ' Registered keys, names and flags are kept; only the buttons and the two
                ' references are released.
                RemoveButtons()
                KeyPanel = Nothing
                ParentForm = Nothing
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>フォーカスを取らないボタン（入力中のコントロールからフォーカスを移さない）</summary>
        Private Class NSD_FKeyButton
            Inherits Button
            Public Sub New()
                ' Because the button is not selectable and has no tab stop, focus stays on the
                ' control being edited, so the ActiveControl walk in PressKey finds that control
                ' and not the button.
                SetStyle(ControlStyles.Selectable, False)
                TabStop = False
            End Sub
        End Class

        ''' <summary>テキストボックスごとに使用可にするキー</summary>
        Public Class NSD_ControlFKeyInfo_EnabledInfo
            ''' <summary>
            ''' Each entry is converted to Keys in SetKeyEnabled.
            ''' </summary>
            Public Cls_Enabled_True_List As System.Collections.ArrayList
        End Class

        ''' <summary>表示形式（名前の下にキー名）</summary>
        Public Enum NSD_FKey_Disp_Style
            Style_Name_FKey
        End Enum
    End Class
End Namespace
