' Wraps a Windows Forms CheckBox and hooks its focus, key, paint, validation and check events to
' add behaviour around it. On focus it can recolor the box and its labels, put messages in
' status-strip labels and draw a border, and on leaving focus it restores the colors and records
' whether Checked differs from its value at focus time. Checking or unchecking sets Enabled on
' every registered dependent control to match. Each hooked event is raised again through this
' class's own events with the wrapper as sender. SetCheckBox must be assigned before the other
' members that use the box, and Dispose detaches the handlers it added.
Option Explicit On
Option Infer Off

Imports System.Drawing
Imports System.Windows.Forms

Namespace Global.NSDCtrl
Public Class NSDCheckBox
	Implements IDisposable
	''' <summary>
	''' The wrapped box; every handler in this class is attached to it, and the border drawing and
	''' the Enabled sync read from it.
	''' </summary>
	Private Cls_CheckBox As CheckBox = Nothing
	Private Cls_Label As Label = Nothing
	''' <summary>
	''' Extra controls whose ForeColor is switched with Cls_Label's on focus changes; the list is
	''' created on the first AddLabelCtrl or supplied whole through LabelCtrlList.
	''' </summary>
	Private Cls_LabelCtrl As ArrayList = Nothing
	Private Cls_ToolStripStatusLabel As ToolStripStatusLabel = Nothing
	Private Cls_ToolStripStatusLabel2 As ToolStripStatusLabel = Nothing
	Private Cls_Object As Object = Nothing
	Private Cls_CheckObject As Object = Nothing
	Private Cls_InputCheckObject As Object = Nothing
	''' <summary>
	''' Controls whose Enabled flag follows the box's Checked state, filled by AddCheckedEnabledCtrl
	''' and applied in Enabled_CheckedChanged.
	''' </summary>
	Private Cls_CheckedEnabledCtrlList As ArrayList = Nothing
	''' <summary>
	''' Checked value captured in CheckBox_GotFocus, compared against the value at LostFocus to fill
	''' BlnCls_GotLostCheckChange.
	''' </summary>
	Private BlnCls_GotChecked As Boolean = False
	Private BlnCls_GotLostCheckChange As Boolean = False
	Private BlnCls_PreviewKeyDown_IsCursorKey As Boolean = False
	Private BlnCls_BackColorChange As Boolean = False
	Private Cls_GotFocusColor As Color = ColorTranslator.FromOle(RGB(255, 255, 128))
	Private Cls_CheckBoxForColor As Color = Color.Black
	''' <summary>
	''' White is only the starting value; the first SetCheckBox call replaces it with the box's own
	''' BackColor so LostFocus restores the original look.
	''' </summary>
	Private Cls_LostFocusColor As Color = Color.White
	Private BlnCls_LabelColorChange As Boolean = False
	Private Cls_GotFocus_LabelColor As Color = ColorTranslator.FromOle(RGB(0, 0, 255))
	Private Cls_LostFocus_LabelColor As Color = Color.Black
	Private StrCls_CustomMsg As String
	Private StrCls_CustomMsg2 As String
	Private BlnCls_PaintBorder As Boolean = False
	Private IntCls_GotFocusBorderStyle As CYRIBEX_CheckBox_BorderStyle = CYRIBEX_CheckBox_BorderStyle.Solid
	Private IntCls_LostFocusBorderStyle As CYRIBEX_CheckBox_BorderStyle = CYRIBEX_CheckBox_BorderStyle.None
	Private Cls_BorderColor As Color = Color.Black
	Private SngCls_BorderWidth As Single = 1.0F
	''' <summary>
	''' Set by the focus handlers and read by CheckBox_Paint to choose between the got-focus and
	''' lost-focus border styles.
	''' </summary>
	Private BlnCls_FocusOn As Boolean = False
	Private Cls_ToolTip As New System.Windows.Forms.ToolTip
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 1.GotFocus設定
	'''  ・GotFocusカラー：背景色などの色が変わる
	'''    GotFocusの場合、コントロールは、数値を編集されていない、若しくは数値を変更する
	'''    １編集作業の終了と判断できるため、背景色：黄色などに対象コントロールに色を変えて編集関始
	'''    を行っていることを示す。
	'''  ・IsInputKeyイベントの上書き
	'''    GotFocus、LostFocus時はTabキーは使用せず、「←、↑、→、↓」にてコントロールの移動を
	'''    行うため。
	''' 2.LostFocus設定
	'''  ・LostFocusカラー：元々の色に戻す
	'''    元々の色に戻す、フォーカスされている時に色を変えていることが「見え見え」であるため、
	'''    静かに見つからないように、元々の色に戻す。
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Event Event_CheckBoxGotFocus As CheckBoxGotFocusEventHandler
	Public Sub New()
		Try
		Catch ex As Exception
		End Try
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 終了処理
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Overridable Sub Dispose() Implements IDisposable.Dispose
		' Any exception here is swallowed, so teardown stops silently at the failing step and the
		' steps after it are skipped.
		Try
			If Cls_ToolTip IsNot Nothing Then
				Call Cls_ToolTip.Dispose()
				Cls_ToolTip = Nothing
			End If
			If Cls_Label IsNot Nothing Then
				Cls_Label = Nothing
			End If
			If Cls_LabelCtrl IsNot Nothing Then
				' Entries are cleared in the ArrayList object itself, so a list that was handed in
				' through LabelCtrlList is emptied for its other holders as well.
				For i As Integer = 0 To Cls_LabelCtrl.Count - 1
					Cls_LabelCtrl(i) = Nothing
				Next
				Cls_LabelCtrl = Nothing
			End If
			If Cls_ToolStripStatusLabel IsNot Nothing Then
				Cls_ToolStripStatusLabel = Nothing
			End If
			If Cls_ToolStripStatusLabel2 IsNot Nothing Then
				Cls_ToolStripStatusLabel2 = Nothing
			End If
			If Cls_Object IsNot Nothing Then
				Cls_Object = Nothing
			End If
			If Cls_CheckObject IsNot Nothing Then
				Cls_CheckObject = Nothing
			End If
			If Cls_InputCheckObject IsNot Nothing Then
				Cls_InputCheckObject = Nothing
			End If
			If Cls_CheckedEnabledCtrlList IsNot Nothing Then
				For i As Integer = 0 To Cls_CheckedEnabledCtrlList.Count - 1
					Cls_CheckedEnabledCtrlList(i) = Nothing
				Next
				Cls_CheckedEnabledCtrlList.Clear()
				Cls_CheckedEnabledCtrlList = Nothing
			End If
			' Handlers are removed last so the box no longer calls into this object once Dispose
			' returns.
			If Cls_CheckBox IsNot Nothing Then
				Try
					RemoveHandler Cls_CheckBox.GotFocus, AddressOf CheckBox_GotFocus
					RemoveHandler Cls_CheckBox.Validated, AddressOf CheckBox_Validated
					RemoveHandler Cls_CheckBox.LostFocus, AddressOf CheckBox_LostFocus
					RemoveHandler Cls_CheckBox.PreviewKeyDown, AddressOf CheckBox_PreviewKeyDown
					RemoveHandler Cls_CheckBox.Paint, AddressOf CheckBox_Paint
					RemoveHandler Cls_CheckBox.CheckedChanged, AddressOf CheckBox_CheckedChanged
				Catch ex As Exception
				End Try
				Cls_CheckBox = Nothing
			End If
		Catch ex As Exception
		End Try
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Setter 
	''' ※CheckBox_CheckedChangedでEnableの設定のみ行うため、CheckBox_CheckedChangedが
	''' 　動作せず、 Enabled_CheckedChangedを呼び出す場合は、
	''' 　Enabled_CheckedChangedの存在しない箇所でCheckBox_CheckedChangedを呼び出すこと。
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property SetCheckBox() As CheckBox
		Get
			Return Cls_CheckBox
		End Get
		Set(ByVal value As CheckBox)
			' Only the first assignment captures the box's BackColor as the lost-focus color;
			' swapping boxes later keeps the earlier color. The value must not be Nothing, because
			' BackColor or AddHandler would then throw, and this setter has no Try block.
			If Cls_CheckBox Is Nothing Then
				Cls_LostFocusColor = value.BackColor
			Else
				' A box assigned before is detached first, so no handler is left on it or added twice.
				RemoveHandler Cls_CheckBox.GotFocus, AddressOf CheckBox_GotFocus
				RemoveHandler Cls_CheckBox.Validated, AddressOf CheckBox_Validated
				RemoveHandler Cls_CheckBox.LostFocus, AddressOf CheckBox_LostFocus
				RemoveHandler Cls_CheckBox.PreviewKeyDown, AddressOf CheckBox_PreviewKeyDown
				RemoveHandler Cls_CheckBox.Paint, AddressOf CheckBox_Paint
				RemoveHandler Cls_CheckBox.CheckedChanged, AddressOf CheckBox_CheckedChanged
			End If
			Cls_CheckBox = value
			AddHandler Cls_CheckBox.GotFocus, AddressOf CheckBox_GotFocus
			AddHandler Cls_CheckBox.Validated, AddressOf CheckBox_Validated
			AddHandler Cls_CheckBox.LostFocus, AddressOf CheckBox_LostFocus
			AddHandler Cls_CheckBox.PreviewKeyDown, AddressOf CheckBox_PreviewKeyDown
			AddHandler Cls_CheckBox.Paint, AddressOf CheckBox_Paint
			AddHandler Cls_CheckBox.CheckedChanged, AddressOf CheckBox_CheckedChanged
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Setter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property SetLabel() As Label
		Get
			Return Cls_Label
		End Get
		Set(ByVal value As Label)
			Cls_Label = value
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Getter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Default Public Property LabelCtrl(ByVal IntVal_Index As Integer) As Control
		Get
			' Indices at or past Count return Nothing rather than throwing; the index is checked
			' only against the upper end, so it must not be negative.
			If Cls_LabelCtrl IsNot Nothing Then
				If Cls_LabelCtrl.Count - 1 >= IntVal_Index Then
					Return CType(Cls_LabelCtrl(IntVal_Index), Control)
				Else
					Return Nothing
				End If
			Else
				Return Nothing
			End If
		End Get
		Set(ByVal value As Control)
			' Only an existing slot is replaced; an out-of-range index or a missing list makes the
			' set do nothing, so the list never grows here.
			If Cls_LabelCtrl IsNot Nothing Then
				If Cls_LabelCtrl.Count - 1 >= IntVal_Index Then
					Cls_LabelCtrl(IntVal_Index) = Nothing
					Cls_LabelCtrl(IntVal_Index) = value
				Else
				End If
			Else
			End If
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Setter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property LabelCtrlList() As ArrayList
		Get
			Return Cls_LabelCtrl
		End Get
		Set(ByVal value As ArrayList)
			' The caller's ArrayList is kept by reference, not copied, so later changes on either
			' side are shared.
			Cls_LabelCtrl = value
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Setter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property SetToolStripStatusLabel() As ToolStripStatusLabel
		Get
			Return Cls_ToolStripStatusLabel
		End Get
		Set(ByVal value As ToolStripStatusLabel)
			Cls_ToolStripStatusLabel = value
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Setter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property SetToolStripStatusLabel2() As ToolStripStatusLabel
		Get
			Return Cls_ToolStripStatusLabel2
		End Get
		Set(ByVal value As ToolStripStatusLabel)
			Cls_ToolStripStatusLabel2 = value
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Setter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property SetObject() As Object
		Get
			Return Cls_Object
		End Get
		Set(ByVal value As Object)
			Cls_Object = value
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Setter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property SetCheckObject() As Object
		Get
			Return Cls_CheckObject
		End Get
		Set(ByVal value As Object)
			Cls_CheckObject = value
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Setter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property SetInputCheckObject() As Object
		Get
			Return Cls_InputCheckObject
		End Get
		Set(ByVal value As Object)
			Cls_InputCheckObject = value
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Getter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property CustomMsg() As String
		Get
			Return StrCls_CustomMsg
		End Get
		Set(ByVal value As String)
			' The tooltip attaches to whatever box is held now, so SetCheckBox should come first;
			' an empty or Nothing message leaves any earlier tooltip in place.
			StrCls_CustomMsg = value
			If String.IsNullOrEmpty(StrCls_CustomMsg) = False Then
				Call Cls_ToolTip.SetToolTip(Cls_CheckBox, StrCls_CustomMsg)
			End If
		End Set
	End Property
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Getter 
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Property CustomMsg2() As String
		Get
			Return StrCls_CustomMsg2
		End Get
		Set(ByVal value As String)
			' Only stored; CheckBox_GotFocus copies it into the second status label.
			StrCls_CustomMsg2 = value
		End Set
	End Property
	Public Property BackColorChange() As Boolean
		Get
			Return BlnCls_BackColorChange
		End Get
		Set(ByVal value As Boolean)
			BlnCls_BackColorChange = value
		End Set
	End Property
	Public Property GotFocusColor() As Color
		Get
			Return Cls_GotFocusColor
		End Get
		Set(ByVal value As Color)
			Cls_GotFocusColor = value
		End Set
	End Property
	Public Property CheckBoxForColor() As Color
		Get
			Return Cls_CheckBoxForColor
		End Get
		Set(ByVal value As Color)
			Cls_CheckBoxForColor = value
		End Set
	End Property
	Public Property LostFocusColor() As Color
		Get
			Return Cls_LostFocusColor
		End Get
		Set(ByVal value As Color)
			Cls_LostFocusColor = value
		End Set
	End Property
	Public Property LabelColorChange() As Boolean
		Get
			Return BlnCls_LabelColorChange
		End Get
		Set(ByVal value As Boolean)
			BlnCls_LabelColorChange = value
		End Set
	End Property
	Public Property GotFocus_LabelColor() As Color
		Get
			Return Cls_GotFocus_LabelColor
		End Get
		Set(ByVal value As Color)
			Cls_GotFocus_LabelColor = value
		End Set
	End Property
	Public Property LostFocus_LabelColor() As Color
		Get
			Return Cls_LostFocus_LabelColor
		End Get
		Set(ByVal value As Color)
			Cls_LostFocus_LabelColor = value
		End Set
	End Property
	Public Property PaintBorder() As Boolean
		Get
			Return BlnCls_PaintBorder
		End Get
		Set(ByVal value As Boolean)
			BlnCls_PaintBorder = value

			'変更時にInvalidateを呼び出さないと、編集時に枠線を消すことは出来ない
			If BlnCls_PaintBorder = True Then
				If Cls_CheckBox IsNot Nothing Then
					Call Cls_CheckBox.Invalidate()
				End If
			End If
		End Set
	End Property
	Public Property GotFocusBorderStyle() As CYRIBEX_CheckBox_BorderStyle
		Get
			Return IntCls_GotFocusBorderStyle
		End Get
		Set(ByVal value As CYRIBEX_CheckBox_BorderStyle)
			IntCls_GotFocusBorderStyle = value

			'Invalidateを呼び出し。即時編集枠線を消す
			If BlnCls_PaintBorder = True Then
				If Cls_CheckBox IsNot Nothing Then
					Call Cls_CheckBox.Invalidate()
				End If
			End If
		End Set
	End Property
	Public Property LostFocusBorderStyle() As CYRIBEX_CheckBox_BorderStyle
		Get
			Return IntCls_LostFocusBorderStyle
		End Get
		Set(ByVal value As CYRIBEX_CheckBox_BorderStyle)
			IntCls_LostFocusBorderStyle = value

			'Invalidateを呼び出し。即時編集枠線を消す
			If BlnCls_PaintBorder = True Then
				If Cls_CheckBox IsNot Nothing Then
					Call Cls_CheckBox.Invalidate()
				End If
			End If
		End Set
	End Property
	Public Property BorderColor() As Color
		Get
			Return Cls_BorderColor
		End Get
		Set(ByVal value As Color)
			Cls_BorderColor = value

			'Invalidateを呼び出し。即時編集枠線を消す
			If BlnCls_PaintBorder = True Then
				If Cls_CheckBox IsNot Nothing Then
					Call Cls_CheckBox.Invalidate()
				End If
			End If
		End Set
	End Property
	Public Property BorderWidth() As Single
		Get
			Return SngCls_BorderWidth
		End Get
		Set(ByVal value As Single)
			SngCls_BorderWidth = value

			'Invalidateを呼び出し。即時編集枠線を消す
			If BlnCls_PaintBorder = True Then
				If Cls_CheckBox IsNot Nothing Then
					Call Cls_CheckBox.Invalidate()
				End If
			End If
		End Set
	End Property
	Public Property GetCursorKeyEvents() As Boolean
		Get
			Return BlnCls_PreviewKeyDown_IsCursorKey
		End Get
		Set(ByVal value As Boolean)
			' When True, CheckBox_PreviewKeyDown marks the arrow keys as input keys for the box.
			BlnCls_PreviewKeyDown_IsCursorKey = value
		End Set
	End Property
	Public Property GotChecked() As Boolean
		Get
			Return BlnCls_GotChecked
		End Get
		Set(ByVal value As Boolean)
			' Normally written by CheckBox_GotFocus; a caller may overwrite it to change the
			' baseline that LostFocus compares against.
			BlnCls_GotChecked = value
		End Set
	End Property
	Public Property GotLostCheckChange() As Boolean
		Get
			Return BlnCls_GotLostCheckChange
		End Get
		Set(ByVal value As Boolean)
			' Filled in CheckBox_LostFocus; it stays from the last focus cycle until the next
			' LostFocus overwrites it.
			BlnCls_GotLostCheckChange = value
		End Set
	End Property
	Private Sub CheckBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			' The focus flag is set first so that a Paint triggered by the BackColor change below
			' already draws the got-focus border.
			BlnCls_FocusOn = True
			' Snapshot for the LostFocus comparison, e.g. False here and True at LostFocus makes
			' GotLostCheckChange True.
			BlnCls_GotChecked = CType(sender, CheckBox).Checked
			If BlnCls_BackColorChange = True Then
				CType(sender, CheckBox).BackColor = Cls_GotFocusColor
			End If
			If BlnCls_LabelColorChange = True Then
				If Cls_Label IsNot Nothing Then
					Cls_Label.ForeColor = Cls_GotFocus_LabelColor
				End If
				If Cls_LabelCtrl IsNot Nothing Then
					For i As Integer = 0 To Cls_LabelCtrl.Count - 1
						' Elements come from an untyped ArrayList, so ForeColor is resolved
						' late-bound; an entry without that member throws, and the Try ends the
						' handler, which skips the status text and the event.
						Cls_LabelCtrl(i).ForeColor = Cls_GotFocus_LabelColor
					Next
				End If
			End If
			If Cls_ToolStripStatusLabel IsNot Nothing Then
				' The status labels are overwritten on every focus entry and are not cleared on
				' LostFocus.
				Cls_ToolStripStatusLabel.Text = CustomMsg
			End If
			If Cls_ToolStripStatusLabel2 IsNot Nothing Then
				Cls_ToolStripStatusLabel2.Text = CustomMsg2
			End If
			' Subscribers receive this wrapper as sender, not the CheckBox; use SetCheckBox to
			' reach the box.
			RaiseEvent Event_CheckBoxGotFocus(Me, e)
		Catch ex As Exception
		End Try
	End Sub
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' InputKeyイベントの上書き
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Sub CheckBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
		'対応していなければ、２重処理を行っている可能性がある
		Try
			' Marking the arrows as input keys keeps Windows Forms from treating them as focus
			' navigation, so the box's KeyDown handlers receive them; other keys keep default
			' handling.
			If BlnCls_PreviewKeyDown_IsCursorKey = True Then
				Select Case e.KeyCode
					Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
						e.IsInputKey = True
				End Select
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Paintイベント
	''' </summary>
	''' -----------------------------------------------------------------------------
	Private Sub CheckBox_Paint(ByVal sender As System.Object, ByVal e As PaintEventArgs)
		Try
			If BlnCls_PaintBorder = True Then
				Dim IntLoc_BorderStyle As CYRIBEX_CheckBox_BorderStyle = CYRIBEX_CheckBox_BorderStyle.None
				' Chooses the style from the focus flag rather than the Focused property, so the
				' drawing follows the GotFocus and LostFocus handlers of this class.
				If BlnCls_FocusOn = True Then
					IntLoc_BorderStyle = IntCls_GotFocusBorderStyle
				Else
					IntLoc_BorderStyle = IntCls_LostFocusBorderStyle
				End If
				' None draws nothing, which also keeps the value 0 away from ConvertToDashStyle.
				If IntLoc_BorderStyle <> CYRIBEX_CheckBox_BorderStyle.None Then
					Using drawPen As New Pen(Cls_BorderColor, SngCls_BorderWidth)
						drawPen.DashStyle = ConvertToDashStyle(IntLoc_BorderStyle)
						Dim rect As New Rectangle(Cls_CheckBox.ClientRectangle.X, Cls_CheckBox.ClientRectangle.Y, Cls_CheckBox.ClientRectangle.Width, Cls_CheckBox.ClientRectangle.Height)
						' Insets the rectangle by half the pen width, rounded down, and shrinks it
						' by the width. With ClientRectangle (0,0,100,20) and width 2 this gives
						' X=1, Y=1, Width=98, Height=18, so the line stays inside the client area.
						rect.X = rect.X + (rect.X + CInt(Math.Floor(SngCls_BorderWidth / 2.0F)))
						rect.Y = rect.Y + (rect.Y + CInt(Math.Floor(SngCls_BorderWidth / 2.0F)))
						' CType from Single to Integer rounds to the nearest whole number instead
						' of truncating, so a width of 1.5 on 100 gives 98.5, which rounds to 98.
						rect.Width = CType(rect.Width - SngCls_BorderWidth, Integer)
						rect.Height = CType(rect.Height - SngCls_BorderWidth, Integer)
						e.Graphics.DrawRectangle(drawPen, rect)
					End Using
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' ConvertToDashStyle
	''' </summary>
	''' <param name="style"></param>
	''' -----------------------------------------------------------------------------
	Private Function ConvertToDashStyle(ByVal style As CYRIBEX_CheckBox_BorderStyle) As Drawing.Drawing2D.DashStyle
		' The border-style enum sits one above DashStyle: Solid 1 maps to DashStyle.Solid 0, Dash
		' 2 to Dash 1, and so on through DashDotDot 5 to DashDotDot 4. None would give -1, which
		' CheckBox_Paint never passes.
		Return CType(style - 1, Drawing.Drawing2D.DashStyle)
	End Function

	Private Sub CheckBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			' Only forwards the event with the wrapper as sender; no check-state or color work
			' happens on validation.
			RaiseEvent Event_CheckBoxValidated(Me, e)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub CheckBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			' Cleared before the BackColor change so that a repaint caused by it draws the
			' lost-focus border.
			BlnCls_FocusOn = False
			' True only when Checked differs from the snapshot taken at GotFocus, e.g. True then
			' True gives False, and False then True gives True.
			BlnCls_GotLostCheckChange = Not (BlnCls_GotChecked = CType(sender, CheckBox).Checked)

			If BlnCls_BackColorChange = True Then
				' Restores the color captured from the box on the first SetCheckBox or set later
				' through LostFocusColor.
				CType(sender, CheckBox).BackColor = Cls_LostFocusColor
			End If
			If BlnCls_LabelColorChange = True Then
				If Cls_Label IsNot Nothing Then
					Cls_Label.ForeColor = Cls_LostFocus_LabelColor
				End If
			End If
			If BlnCls_LabelColorChange = True Then
				If Cls_LabelCtrl IsNot Nothing Then
					For i As Integer = 0 To Cls_LabelCtrl.Count - 1
						Cls_LabelCtrl(i).ForeColor = Cls_LostFocus_LabelColor
					Next
				End If
			End If
			' Raised after the colors are restored and GotLostCheckChange is updated, so
			' subscribers can read that flag.
			RaiseEvent Event_CheckBoxLostFocus(Me, e)
		Catch ex As Exception
		End Try
	End Sub

	Private Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			'「チェックボックスがチェックなし＝Trueであれば、対象コントロールを非表示、表示」
			Call Enabled_CheckedChanged()
			RaiseEvent Event_CheckBoxCheckedChanged(Me, e)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' These three events, like Event_CheckBoxGotFocus, are raised only from the matching private
	''' handlers above, with the wrapper as sender.
	''' </summary>
	Public Event Event_CheckBoxValidated As CheckBoxValidatedEventHandler
	Public Event Event_CheckBoxLostFocus As CheckBoxLostFocusEventHandler
	Public Event Event_CheckBoxCheckedChanged As CheckBoxCheckedChangedEventHandler
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Cls_LabelCtrlリストへの
	'''  ・追加
	''' </summary>
	''' <param name="Ref_Ctrl"></param>
	''' -----------------------------------------------------------------------------
	Public Function AddLabelCtrl(ByRef Ref_Ctrl As Control) As Boolean
		Dim rtn As Boolean = False
		Try
			' The list is created lazily, so LabelCtrl and LabelCtrlList return Nothing until the
			' first add. Duplicates are not checked, and the result is False only if Add throws.
			If Cls_LabelCtrl Is Nothing Then
				Cls_LabelCtrl = New ArrayList
			End If
			Call Cls_LabelCtrl.Add(Ref_Ctrl)
			rtn = True
		Catch ex As Exception
		End Try
		Return rtn
	End Function
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' CheckedChangedで動作するコントロールリスト　への
	'''  ・追加
	''' </summary>
	''' <param name="Ref_Ctrl"></param>
	''' -----------------------------------------------------------------------------
	Public Function AddCheckedEnabledCtrl(ByRef Ref_Ctrl As Control) As Boolean
		Dim rtn As Boolean = False
		Try
			' Created on first use; the same control may be added more than once, and False comes
			' back only if Add throws.
			If Cls_CheckedEnabledCtrlList Is Nothing Then
				Cls_CheckedEnabledCtrlList = New ArrayList
			End If
			Call Cls_CheckedEnabledCtrlList.Add(Ref_Ctrl)
			rtn = True
		Catch ex As Exception
		End Try
		Return rtn
	End Function
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 動作処理（外部で１度CheckBoxのCheckedChangedを呼び出す必要あり)
	'''  ・リストのすべてのコントロールのEnabledをチェック状態に合わせる。
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Sub Enabled_CheckedChanged()
		Try
			'「チェックボックスがチェックなし＝Trueであれば、対象コントロールを非表示、表示」
			If Cls_CheckedEnabledCtrlList IsNot Nothing Then
				' Requires the box to be set already; if it is Nothing the exception is swallowed
				' and no control changes. CheckedChanged fires only on a change, so callers run
				' this once themselves to sync the initial state.
				Dim BlnLoc_Checked As Boolean = Cls_CheckBox.Checked
				For i As Integer = 0 To Cls_CheckedEnabledCtrlList.Count - 1
					' Late-bound on the untyped list, so each entry must expose Enabled; unchecked
					' disables every listed control and checked enables them.
					Cls_CheckedEnabledCtrlList(i).Enabled = BlnLoc_Checked
				Next
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' All four delegates match the EventHandler signature, carrying the wrapper as sender and the
	''' original EventArgs.
	''' </summary>
	Public Delegate Sub CheckBoxCheckedChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub CheckBoxGotFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub CheckBoxLostFocusEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	Public Delegate Sub CheckBoxValidatedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
	''' <summary>
	''' Values 1 to 5 must stay one above the matching DashStyle members, because ConvertToDashStyle
	''' maps them by subtracting 1; None (0) means no border.
	''' </summary>
	Public Enum CYRIBEX_CheckBox_BorderStyle As Integer
		None = 0
		Solid = 1
		Dash = 2
		Dot = 3
		DashDot = 4
		DashDotDot = 5
	End Enum
End Class
End Namespace
