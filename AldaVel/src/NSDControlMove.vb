Namespace Global
    '======================================================================================
    ' NSDControlMove : Enter・矢印キーによる入力項目間の移動
    '======================================================================================
    Public Class NSDControlMove

        ''' <summary>入力用フィールド移動リスト（定義ファイル）</summary>
        Public Class NSD_CM_MoveInfo_List
            Public FileName As String
            Public List As Object()
        End Class

        ''' <summary>移動対象の一項目</summary>
        Public Class NSD_CM_ItemInfo
            ''' <summary>コントロール</summary>
            Public Ctrl As System.Windows.Forms.Control
            ''' <summary>コントロール種類</summary>
            Public Int_Style As NSD_CM_Ctrl_Style
            ''' <summary>項目インデックス</summary>
            Public Int_Index As Integer
            ''' <summary>移動対象にするか（Falseは飛ばす）</summary>
            Public Bln_Move As Boolean
            ''' <summary>未入力でも移動するか</summary>
            Public Bln_NothingMove As Boolean
            ''' <summary>コントロールのあるタブページ（無ければNothing）</summary>
            Public TabPage As System.Windows.Forms.TabPage
            ''' <summary>スキップグループ番号（-1はグループなし）</summary>
            Public SkipGroupNo As Integer = -1
            ''' <summary>並び順（項目番号）</summary>
            Public SIndexNo As Integer

            ''' <summary>
            ''' SIndexNo starts as the item index, so SetSkipList orders items by their index unless
            ''' SIndexNo is changed afterwards. SkipGroupNo keeps its -1 default, which means no
            ''' group.
            ''' </summary>
            Public Sub New(ByVal Ctrl As System.Windows.Forms.Control, ByVal IntVal_Style As NSD_CM_Ctrl_Style, ByVal IntVal_Index As Integer, ByVal BlnVal_Move As Boolean, ByVal BlnVal_NothingMove As Boolean, ByVal TabPage As System.Windows.Forms.TabPage)
                Me.Ctrl = Ctrl
                Int_Style = IntVal_Style
                Int_Index = IntVal_Index
                SIndexNo = IntVal_Index
                Bln_Move = BlnVal_Move
                Bln_NothingMove = BlnVal_NothingMove
                Me.TabPage = TabPage
            End Sub
        End Class

        Public Enum NSD_CM_HEADER_MEISAI_STYLE
            Style_Unknown
        End Enum

        Public Enum NSD_CM_Ctrl_Style
            Style_TextBox
            Style_CheckBox
        End Enum

        ''' <summary>
        ''' 登録したコントロール間の移動：Enter・↓で次へ、Shift+Enter・↑で前へ
        ''' </summary>
        ''' <remarks>
        ''' Hidden or disabled controls and items with Bln_Move False are passed over. Enter moves
        ''' from multi-line boxes too (a line break there is Ctrl+Enter, as the form's hint says);
        ''' ↑/↓ leave a multi-line box only on its first/last line, and only when
        ''' MultilineMoveUpDown is set. ↑/↓ never leave a NumericUpDown (they change its value).
        ''' Before the first item comes Cls_FirstBeforeCtrl, when set.
        ''' </remarks>
        Public Class NSD_C_MoveInfo
            ''' <summary>複数行テキストでも↑↓で移動する</summary>
            Public MultilineMoveUpDown As Boolean
            ''' <summary>最初の項目の前のコントロール</summary>
            Public Cls_FirstBeforeCtrl As System.Windows.Forms.Control

            ''' <summary>
            ''' Cls_ItemList holds every item that AddControl accepted. Cls_MoveList is the
            ''' filtered, ordered copy that SetSkipList builds, and only its controls carry the key
            ''' handlers.
            ''' </summary>
            Private Cls_ItemList As New List(Of NSD_CM_ItemInfo)
            Private Cls_MoveList As New List(Of NSD_CM_ItemInfo)

            ''' <summary>移動対象を登録する</summary>
            Public Sub AddControl(ByVal ClsVal_Item As NSD_CM_ItemInfo)
                ' Items without a control are dropped without notice. Duplicates are not checked,
                ' so an item added twice is listed twice once SetSkipList runs.
                If ClsVal_Item IsNot Nothing AndAlso ClsVal_Item.Ctrl IsNot Nothing Then Cls_ItemList.Add(ClsVal_Item)
            End Sub

            ''' <summary>登録した項目を並び順に並べ、キー操作を仕込む</summary>
            Public Sub SetSkipList()
                ReleaseControls()
                ' Items with Bln_Move False never enter the list and get no handlers. OrderBy is a
                ' stable sort, so equal SIndexNo values keep their AddControl order: items added
                ' as 3, 1a, 1b become 1a, 1b, 3.
                Cls_MoveList = Cls_ItemList.Where(Function(x) x.Bln_Move).OrderBy(Function(x) x.SIndexNo).ToList()
                For Each ClsItem As NSD_CM_ItemInfo In Cls_MoveList
                    AddHandler ClsItem.Ctrl.PreviewKeyDown, AddressOf Ctrl_PreviewKeyDown
                    AddHandler ClsItem.Ctrl.KeyDown, AddressOf Ctrl_KeyDown
                Next
            End Sub

            ''' <summary>キー操作を外す</summary>
            Private Sub ReleaseControls()
                For Each ClsItem As NSD_CM_ItemInfo In Cls_MoveList
                    RemoveHandler ClsItem.Ctrl.PreviewKeyDown, AddressOf Ctrl_PreviewKeyDown
                    RemoveHandler ClsItem.Ctrl.KeyDown, AddressOf Ctrl_KeyDown
                Next
                Cls_MoveList.Clear()
            End Sub

            ''' <summary>移動方向（0は移動しない）</summary>
            Private Function GetMoveStep(ByVal Ctrl As System.Windows.Forms.Control, ByVal IntVal_Keys As Keys) As Integer
                ' TryCast gives Nothing for controls that are not text boxes, so BlnMulti is False
                ' for them and their arrows move focus at once.
                Dim Txt As TextBoxBase = TryCast(Ctrl, TextBoxBase)
                Dim BlnMulti As Boolean = Txt IsNot Nothing AndAlso Txt.Multiline
                ' KeyData carries the modifiers, so Ctrl+Enter or Shift+Down match no case and
                ' return 0. The control then keeps the key, so Ctrl+Enter still makes a line
                ' break.
                Select Case IntVal_Keys
                    Case Keys.Enter
                        Return 1
                    Case Keys.Enter Or Keys.Shift
                        Return -1
                    Case Keys.Down, Keys.Up
                        If TypeOf Ctrl Is NumericUpDown Then Return 0
                        Dim IntStep As Integer = If(IntVal_Keys = Keys.Down, 1, -1)
                        If Not BlnMulti Then Return IntStep
                        ' Without MultilineMoveUpDown, ↑ and ↓ in a multi-line box always stay
                        ' with the box for caret movement.
                        If Not MultilineMoveUpDown Then Return 0
                        ' First line: no line break before the caret; last line: none after it.
                        Dim IntCaret As Integer = Txt.SelectionStart
                        ' Example: text "ab" & vbCrLf & "cd" with the caret at 5 (after "c").
                        ' LastIndexOf(vbLf, 4) finds 3, so the caret is not on the first line and
                        ' ↑ stays in the box.
                        If IntStep < 0 AndAlso (IntCaret = 0 OrElse Txt.Text.LastIndexOf(vbLf, IntCaret - 1) < 0) Then Return -1
                        ' Down with the same text: at caret 1 the line feed at 3 is found, so the
                        ' key stays in the box; at caret 5 none follows and focus moves on.
                        If IntStep > 0 AndAlso Txt.Text.IndexOf(vbLf, IntCaret) < 0 Then Return 1
                End Select
                Return 0
            End Function

            ''' <summary>
            ''' Uses the same GetMoveStep test as Ctrl_KeyDown, so only keys that will really move
            ''' focus become input keys.
            ''' </summary>
            Private Sub Ctrl_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
                ' Check boxes would otherwise hand the arrows and Enter to the dialog-key handling.
                If GetMoveStep(DirectCast(sender, Control), e.KeyData) <> 0 Then e.IsInputKey = True
            End Sub

            Private Sub Ctrl_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
                Try
                    Dim IntStep As Integer = GetMoveStep(DirectCast(sender, Control), e.KeyData)
                    If IntStep = 0 Then Exit Sub
                    ' Handled and SuppressKeyPress keep the control from also acting on the key,
                    ' for example no KeyPress for Enter and no caret move for an arrow.
                    e.Handled = True
                    e.SuppressKeyPress = True
                    MoveNext(DirectCast(sender, Control), IntStep)
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' 次（IntVal_Step=1）または前（-1）の入力可能な項目へフォーカスを移す
            ''' </summary>
            ''' <returns>移動先（無ければNothing）</returns>
            Private Function MoveNext(ByVal Ctrl As System.Windows.Forms.Control, ByVal IntVal_Step As Integer) As System.Windows.Forms.Control
                ' Lookup is by control reference; a control not in the list gives -1 and nothing
                ' moves.
                Dim IntPos As Integer = Cls_MoveList.FindIndex(Function(x) x.Ctrl Is Ctrl)
                If IntPos < 0 Then Return Nothing
                IntPos += IntVal_Step
                ' Unselectable items are passed over in the same direction. With A, B, C, B
                ' disabled and Enter on A, C takes focus; Enter on C returns Nothing.
                Do While IntPos >= 0 AndAlso IntPos < Cls_MoveList.Count
                    Dim ClsItem As NSD_CM_ItemInfo = Cls_MoveList(IntPos)
                    ' The owning tab is selected before the CanSelect test so that a control on
                    ' another page can be reached. If the item is then passed over, that tab stays
                    ' selected.
                    If ClsItem.TabPage IsNot Nothing AndAlso TypeOf ClsItem.TabPage.Parent Is TabControl Then
                        DirectCast(ClsItem.TabPage.Parent, TabControl).SelectedTab = ClsItem.TabPage
                    End If
                    If ClsItem.Ctrl.CanSelect Then
                        ClsItem.Ctrl.Focus()
                        Return ClsItem.Ctrl
                    End If
                    IntPos += IntVal_Step
                Loop
                ' Only running off the front falls back to Cls_FirstBeforeCtrl; running off the
                ' end leaves focus unchanged.
                If IntPos < 0 AndAlso Cls_FirstBeforeCtrl IsNot Nothing AndAlso Cls_FirstBeforeCtrl.CanSelect Then
                    Cls_FirstBeforeCtrl.Focus()
                    Return Cls_FirstBeforeCtrl
                End If
                Return Nothing
            End Function

            ''' <summary>
            ''' Friend, so only this assembly can call it. Afterwards both lists are empty, and
            ''' SetSkipList attaches nothing until items are added again.
            ''' </summary>
            Friend Sub Dispose()
                ReleaseControls()
                Cls_ItemList.Clear()
                Cls_FirstBeforeCtrl = Nothing
            End Sub
        End Class
    End Class
End Namespace
