Option Explicit On
Option Infer Off

''' <summary>
''' This helper wraps one input assigned through SetTextBox (or SetNumericUpDown / SetComboBox) and
''' its list button (SetButton). It recolours the input and its labels on focus, fills the status
''' labels, filters the typed characters by InputString, opens the dialog given in SetDialogForm
''' from the button or the help key, scales the input font by InputTextSize, and raises its events
''' with itself as the sender.
''' </summary>
Namespace Global.NSDCtrl
Public Class NSDTextBox
	Implements IDisposable
	Private Cls_TextBox As TextBox = Nothing
	Private Cls_NumericUpDown As NumericUpDown = Nothing
	Private Cls_ComboBox As ComboBox = Nothing
	Private Cls_Button As Button = Nothing
	Private Cls_Label As Label = Nothing
	Private Cls_EqualValueLabel As Label = Nothing
	Private Cls_LabelCtrl As ArrayList = Nothing
	Private Cls_ChangeGetTextBoxList As ArrayList = Nothing
	Private Cls_ToolStripStatusLabel As ToolStripStatusLabel = Nothing
	Private Cls_ToolStripStatusLabel2 As ToolStripStatusLabel = Nothing
	Private Cls_DialogForm As Form = Nothing
	''' <summary>
	''' This holds the Text captured at GotFocus.
	''' </summary>
	Private StrCls_GotText As String = Nothing
	''' <summary>
	''' Set when the dialog wrote a new value while LostFocusDataChange is on, so the next LostFocus
	''' reports a change even though the box got the focus back after the dialog.
	''' </summary>
	Private BlnCls_DialogDataChange As Boolean = False
	Private BlnCls_GotLostTextChange As Boolean = False
	Private BlnCls_BackColorChange As Boolean = False
	''' <summary>
	''' The default focus colour is RGB 255,255,128, a light yellow. RGB returns an OLE colour,
	''' which is why FromOle is used.
	''' </summary>
	Private Cls_GotFocusColor As Color = ColorTranslator.FromOle(RGB(255, 255, 128))
	Private Cls_GotFocus_ComboBoxColor As Color = ColorTranslator.FromOle(RGB(255, 255, 128))
	Private Cls_LostFocusColor As Color = Color.White
	Private Cls_TextBoxForColor As Color = Color.Black
	Private BlnCls_LabelColorChange As Boolean = False
	Private Cls_GotFocus_LabelColor As Color = ColorTranslator.FromOle(RGB(0, 0, 255))
	Private Cls_LostFocus_LabelColor As Color = Color.Black
	Private StrCls_CustomMsg As String = Nothing
	Private StrCls_CustomMsg2 As String = Nothing
	Private IntCls_InputString As INPUT_STRING = INPUT_STRING.ALL
	Private IntCls_InputStyle As NSD_TEXT_INPUT_STYLE = NSD_TEXT_INPUT_STYLE.INPUT_NORMAL
	Private IntCls_InputTextSize As NSD_TEXT_INPUT_TEXT_SIZE = NSD_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL
	''' <summary>
	''' The font the box had when it was assigned (ResetStdFont goes back to it), and the width it
	''' had before InputTextChangeWidth widened it on focus.
	''' </summary>
	Private Cls_StdFont As Font = Nothing
	Private IntCls_StdWidth As Integer = 0
	Private BlnCls_Widened As Boolean = False
	Private Cls_InputFont As Font = Nothing
	Private Cls_ToolTip As New System.Windows.Forms.ToolTip

	Public Event Event_TextGotFocus As System.EventHandler
	Public Event Event_TextLostFocus As System.EventHandler
	Public Event Event_TextPreviewKeyDown As PreviewKeyDownEventHandler
	Public Event Event_NumericUpDownGotFocus As System.EventHandler
	Public Event Event_NumericUpDownLostFocus As System.EventHandler
	Public Event Event_ButtonGotFocus As System.EventHandler
	Public Event Event_ButtonLostFocus As System.EventHandler

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 終了処理
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Overridable Sub Dispose() Implements IDisposable.Dispose
		Try
			If Cls_ToolTip IsNot Nothing Then
				Call Cls_ToolTip.Dispose()
				Cls_ToolTip = Nothing
			End If
			' The handlers are detached so the controls no longer call back into this helper. The
			' controls, labels and the dialog stay owned by the form and are not disposed here.
			If Cls_TextBox IsNot Nothing Then
				RemoveHandler Cls_TextBox.GotFocus, AddressOf TextBox_GotFocus
				RemoveHandler Cls_TextBox.LostFocus, AddressOf TextBox_LostFocus
				RemoveHandler Cls_TextBox.PreviewKeyDown, AddressOf TextBox_PreviewKeyDown
				RemoveHandler Cls_TextBox.KeyPress, AddressOf TextBox_KeyPress
				RemoveHandler Cls_TextBox.TextChanged, AddressOf TextBox_TextChanged
				Cls_TextBox = Nothing
			End If
			If Cls_NumericUpDown IsNot Nothing Then
				RemoveHandler Cls_NumericUpDown.GotFocus, AddressOf NumericUpDown_GotFocus
				RemoveHandler Cls_NumericUpDown.LostFocus, AddressOf NumericUpDown_LostFocus
				Cls_NumericUpDown = Nothing
			End If
			If Cls_ComboBox IsNot Nothing Then
				RemoveHandler Cls_ComboBox.GotFocus, AddressOf ComboBox_GotFocus
				RemoveHandler Cls_ComboBox.LostFocus, AddressOf ComboBox_LostFocus
				Cls_ComboBox = Nothing
			End If
			If Cls_Button IsNot Nothing Then
				RemoveHandler Cls_Button.Click, AddressOf Button_Click
				RemoveHandler Cls_Button.GotFocus, AddressOf Button_GotFocus
				RemoveHandler Cls_Button.LostFocus, AddressOf Button_LostFocus
				Cls_Button = Nothing
			End If
			If Cls_LabelCtrl IsNot Nothing Then
				Cls_LabelCtrl.Clear()
				Cls_LabelCtrl = Nothing
			End If
			If Cls_ChangeGetTextBoxList IsNot Nothing Then
				Cls_ChangeGetTextBoxList.Clear()
				Cls_ChangeGetTextBoxList = Nothing
			End If
			Cls_Label = Nothing
			Cls_EqualValueLabel = Nothing
			Cls_ToolStripStatusLabel = Nothing
			Cls_ToolStripStatusLabel2 = Nothing
			Cls_DialogForm = Nothing
			MyParentForm = Nothing
			SetObject = Nothing
			SetCheckObject = Nothing
			SetInputCheckObject = Nothing
			SetOtherFormObject = Nothing
			SetLinkInfoObject = Nothing
			TableInfo = Nothing
			FKeyInfo = Nothing
			ParentInfo = Nothing
		Catch ex As Exception
		End Try
	End Sub

#Region "コントロール"
	''' <summary>
	''' The original BackColor and font are captured on the first assignment, so LostFocus
	''' and ResetStdFont can restore them. Setting LostFocusColor afterwards overrides the colour.
	''' </summary>
	Public Property SetTextBox() As TextBox
		Get
			Return Cls_TextBox
		End Get
		Set(ByVal value As TextBox)
			If Cls_TextBox Is Nothing Then
				Cls_LostFocusColor = value.BackColor
				Cls_StdFont = value.Font
			End If
			Cls_TextBox = value
			AddHandler Cls_TextBox.GotFocus, AddressOf TextBox_GotFocus
			AddHandler Cls_TextBox.LostFocus, AddressOf TextBox_LostFocus
			AddHandler Cls_TextBox.PreviewKeyDown, AddressOf TextBox_PreviewKeyDown
			AddHandler Cls_TextBox.KeyPress, AddressOf TextBox_KeyPress
			AddHandler Cls_TextBox.TextChanged, AddressOf TextBox_TextChanged
			Call SetImeMode()
		End Set
	End Property
	Public Property SetNumericUpDown() As NumericUpDown
		Get
			Return Cls_NumericUpDown
		End Get
		Set(ByVal value As NumericUpDown)
			Cls_NumericUpDown = value
			AddHandler Cls_NumericUpDown.GotFocus, AddressOf NumericUpDown_GotFocus
			AddHandler Cls_NumericUpDown.LostFocus, AddressOf NumericUpDown_LostFocus
		End Set
	End Property
	Public Property SetComboBox() As ComboBox
		Get
			Return Cls_ComboBox
		End Get
		Set(ByVal value As ComboBox)
			Cls_ComboBox = value
			AddHandler Cls_ComboBox.GotFocus, AddressOf ComboBox_GotFocus
			AddHandler Cls_ComboBox.LostFocus, AddressOf ComboBox_LostFocus
		End Set
	End Property
	''' <summary>
	''' The list button. Its Click opens SetDialogForm unless RunButton is RUN_NOTHING, which the
	''' form sets when it handles the button itself.
	''' </summary>
	Public Property SetButton() As Button
		Get
			Return Cls_Button
		End Get
		Set(ByVal value As Button)
			Cls_Button = value
			AddHandler Cls_Button.Click, AddressOf Button_Click
			AddHandler Cls_Button.GotFocus, AddressOf Button_GotFocus
			AddHandler Cls_Button.LostFocus, AddressOf Button_LostFocus
		End Set
	End Property
	Public Property SetLabel() As Label
		Get
			Return Cls_Label
		End Get
		Set(ByVal value As Label)
			Cls_Label = value
		End Set
	End Property
	''' <summary>
	''' A label that always shows the same value as the text box.
	''' </summary>
	Public Property SetEqualValueLabel() As Label
		Get
			Return Cls_EqualValueLabel
		End Get
		Set(ByVal value As Label)
			Cls_EqualValueLabel = value
			If Cls_EqualValueLabel IsNot Nothing AndAlso Cls_TextBox IsNot Nothing Then
				Cls_EqualValueLabel.Text = Cls_TextBox.Text
			End If
		End Set
	End Property
	''' <summary>
	''' Boxes that belong to this one; the form clears them together with it.
	''' </summary>
	Public Property SetOtherTextBox As TextBox
	Public Property SetOtherTextBoxs As TextBox()
	''' <summary>
	''' The dialog opened from the button or the help key: a calendar (its chosen date is written
	''' into the box) or, with HelpStyle Style_HelpList, a help list that gets this helper as its
	''' Caller and reports its result through its own event.
	''' </summary>
	Public Property SetDialogForm() As Form
		Get
			Return Cls_DialogForm
		End Get
		Set(ByVal value As Form)
			Cls_DialogForm = value
		End Set
	End Property
	Public Property MyParentForm As Form
	Public Property SetToolStripStatusLabel() As ToolStripStatusLabel
		Get
			Return Cls_ToolStripStatusLabel
		End Get
		Set(ByVal value As ToolStripStatusLabel)
			Cls_ToolStripStatusLabel = value
		End Set
	End Property
	Public Property SetToolStripStatusLabel2() As ToolStripStatusLabel
		Get
			Return Cls_ToolStripStatusLabel2
		End Get
		Set(ByVal value As ToolStripStatusLabel)
			Cls_ToolStripStatusLabel2 = value
		End Set
	End Property
	Public Property LabelCtrlList() As ArrayList
		Get
			Return Cls_LabelCtrl
		End Get
		Set(ByVal value As ArrayList)
			Cls_LabelCtrl = value
		End Set
	End Property
	Public ReadOnly Property LabelCtrl(ByVal IntVal_Index As Integer) As Control
		Get
			If Cls_LabelCtrl IsNot Nothing AndAlso IntVal_Index >= 0 AndAlso IntVal_Index < Cls_LabelCtrl.Count Then
				Return CType(Cls_LabelCtrl(IntVal_Index), Control)
			End If
			Return Nothing
		End Get
	End Property
	''' <summary>
	''' Adds a label or group box that is recoloured together with SetLabel. The flag is not used
	''' by this helper.
	''' </summary>
	Public Function AddLabelCtrl(ByVal Ctrl As Control, ByVal BlnVal_Flag As Boolean) As Boolean
		Try
			If Cls_LabelCtrl Is Nothing Then
				Cls_LabelCtrl = New ArrayList
			End If
			Call Cls_LabelCtrl.Add(Ctrl)
			Return True
		Catch ex As Exception
		End Try
		Return False
	End Function
	''' <summary>
	''' A box added here receives this box's text whenever it changes.
	''' </summary>
	Public Sub AddChangeGetTextBox(ByVal ClsVal_TextBox As NSDTextBox)
		If Cls_ChangeGetTextBoxList Is Nothing Then
			Cls_ChangeGetTextBoxList = New ArrayList
		End If
		Call Cls_ChangeGetTextBoxList.Add(ClsVal_TextBox)
	End Sub
#End Region

#Region "フォームが預けるオブジェクト"
	Public Property SetObject As Object
	Public Property SetCheckObject As Object
	Public Property SetInputCheckObject As Object
	Public Property SetOtherFormObject As Object
	Public Property SetLinkInfoObject As Object
	Public Property TableInfo As Object
	Public Property FKeyInfo As Object
	Public Property ParentInfo As Object
	Public Property IndexNo As Integer = -1
	Public Property StyleNo As Integer = -1
	Public Property IME_KanaFilePath As String
#End Region

#Region "色・動作"
	Public Property BackColorChange() As Boolean
		Get
			Return BlnCls_BackColorChange
		End Get
		Set(ByVal value As Boolean)
			BlnCls_BackColorChange = value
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
	Public Property GotFocusColor() As Color
		Get
			Return Cls_GotFocusColor
		End Get
		Set(ByVal value As Color)
			Cls_GotFocusColor = value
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
	Public Property GotFocus_LabelColor() As Color
		Get
			Return Cls_GotFocus_LabelColor
		End Get
		Set(ByVal value As Color)
			Cls_GotFocus_LabelColor = value
		End Set
	End Property
	Public Property GotFocus_ComboBoxColor() As Color
		Get
			Return Cls_GotFocus_ComboBoxColor
		End Get
		Set(ByVal value As Color)
			Cls_GotFocus_ComboBoxColor = value
		End Set
	End Property
	''' <summary>
	''' The text colour of the box, applied at once.
	''' </summary>
	Public Property TextBoxForColor() As Color
		Get
			Return Cls_TextBoxForColor
		End Get
		Set(ByVal value As Color)
			Cls_TextBoxForColor = value
			If Cls_TextBox IsNot Nothing Then
				Cls_TextBox.ForeColor = value
			End If
		End Set
	End Property
	Public Property GotFocusSelectedText As Boolean = False
	''' <summary>
	''' True when Text differs between the last GotFocus and the following LostFocus.
	''' </summary>
	Public Property GotLostTextChange() As Boolean
		Get
			Return BlnCls_GotLostTextChange
		End Get
		Set(ByVal value As Boolean)
			BlnCls_GotLostTextChange = value
		End Set
	End Property
	Public Property TextInitialize As Boolean = False
	Public Property LostFocusDataChange As Boolean = False
	Public Property LostFocusSizeReturn As Boolean = False
	Public Property MoneySetKanma As Boolean = False
	Public Property RunButton As NSD_TEXT_BUTTON = NSD_TEXT_BUTTON.RUN_DIALOG
	''' <summary>
	''' When True the help key in the box opens the dialog like the button does.
	''' </summary>
	Public Property RunButtonHelpOnOff As Boolean = True
	Public Property HelpOnKey As Keys = Keys.None
	Public Property HelpStyle As NSD_TEXT_HELP_STYLE = NSD_TEXT_HELP_STYLE.Style_Calender
	Public Property InputCustomMsg() As String
		Get
			Return StrCls_CustomMsg
		End Get
		Set(ByVal value As String)
			StrCls_CustomMsg = value
			If String.IsNullOrEmpty(value) = False AndAlso Cls_TextBox IsNot Nothing AndAlso Cls_ToolTip IsNot Nothing Then
				Call Cls_ToolTip.SetToolTip(Cls_TextBox, value)
			End If
		End Set
	End Property
	Public Property InputCustomMsg2() As String
		Get
			Return StrCls_CustomMsg2
		End Get
		Set(ByVal value As String)
			StrCls_CustomMsg2 = value
		End Set
	End Property
	Public Property InputString() As INPUT_STRING
		Get
			Return IntCls_InputString
		End Get
		Set(ByVal value As INPUT_STRING)
			IntCls_InputString = value
			Call SetImeMode()
		End Set
	End Property
	Public Property InputStyle() As NSD_TEXT_INPUT_STYLE
		Get
			Return IntCls_InputStyle
		End Get
		Set(ByVal value As NSD_TEXT_INPUT_STYLE)
			IntCls_InputStyle = value
			Call SetImeMode()
		End Set
	End Property
#End Region

#Region "文字サイズ"
	''' <summary>
	''' Width of the sample text for each NSD_TEXT_INPUT_TEXT_SIZE (index 0 = SIZE_NORMAL). With
	''' InputTextChangeWidth the box is widened on focus by the ratio of the chosen size to
	''' SIZE_NORMAL; LostFocusSizeReturn narrows it again on leaving.
	''' </summary>
	Public Property FontSizeRate As Single()
	Public Property InputTextChangeWidth As Boolean = False
	''' <summary>
	''' The font for the chosen text size; applied by InputTextSize.
	''' </summary>
	Public Property SetInputFont() As Font
		Get
			Return Cls_InputFont
		End Get
		Set(ByVal value As Font)
			Cls_InputFont = value
		End Set
	End Property
	Public Property InputTextSize() As NSD_TEXT_INPUT_TEXT_SIZE
		Get
			Return IntCls_InputTextSize
		End Get
		Set(ByVal value As NSD_TEXT_INPUT_TEXT_SIZE)
			IntCls_InputTextSize = value
			If Cls_TextBox Is Nothing OrElse value = NSD_TEXT_INPUT_TEXT_SIZE.TEXT_INPUT_TEXT_SIZE_NONE Then
				Exit Property
			End If
			If Cls_InputFont IsNot Nothing Then
				Cls_TextBox.Font = Cls_InputFont
			ElseIf value = NSD_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL Then
				Call ResetStdFont()
			End If
		End Set
	End Property
	''' <summary>
	''' Puts the box back to the font it had when it was assigned (and to its unwidened width).
	''' The width set by the display-size scaling is kept.
	''' </summary>
	Public Sub ResetStdFont()
		If Cls_TextBox Is Nothing Then
			Exit Sub
		End If
		If Cls_StdFont IsNot Nothing Then
			Cls_TextBox.Font = Cls_StdFont
		End If
		Call SetSizeWidth(False)
	End Sub
	''' <summary>
	''' Widens the box by FontSizeRate(InputTextSize) / FontSizeRate(SIZE_NORMAL), or puts it back.
	''' </summary>
	Private Sub SetSizeWidth(ByVal BlnVal_Wide As Boolean)
		If Cls_TextBox Is Nothing Then
			Exit Sub
		End If
		If BlnVal_Wide = False Then
			If BlnCls_Widened Then
				Cls_TextBox.Width = IntCls_StdWidth
				BlnCls_Widened = False
			End If
			Exit Sub
		End If
		Dim IntIdx As Integer = CInt(IntCls_InputTextSize)
		If InputTextChangeWidth AndAlso BlnCls_Widened = False AndAlso FontSizeRate IsNot Nothing _
			AndAlso IntIdx > 0 AndAlso IntIdx < FontSizeRate.Length AndAlso FontSizeRate(0) > 0 Then
			IntCls_StdWidth = Cls_TextBox.Width
			Cls_TextBox.Width = CInt(IntCls_StdWidth * FontSizeRate(IntIdx) / FontSizeRate(0))
			BlnCls_Widened = True
		End If
	End Sub
#End Region

#Region "色の変更"
	''' <summary>
	''' Applies the focus colours (True) or the normal colours (False) to the input and its labels.
	''' </summary>
	Public Sub ChangeColor(ByVal BlnVal_GotFocus As Boolean)
		Try
			If BlnCls_BackColorChange = True Then
				Dim ClsBack As Color = If(BlnVal_GotFocus, Cls_GotFocusColor, Cls_LostFocusColor)
				If Cls_TextBox IsNot Nothing Then
					Cls_TextBox.BackColor = ClsBack
				End If
				If Cls_NumericUpDown IsNot Nothing Then
					Cls_NumericUpDown.BackColor = ClsBack
				End If
				If Cls_ComboBox IsNot Nothing Then
					Cls_ComboBox.BackColor = If(BlnVal_GotFocus, Cls_GotFocus_ComboBoxColor, Cls_LostFocusColor)
				End If
			End If
			If BlnCls_LabelColorChange = True Then
				Dim ClsFore As Color = If(BlnVal_GotFocus, Cls_GotFocus_LabelColor, Cls_LostFocus_LabelColor)
				If Cls_Label IsNot Nothing Then
					Cls_Label.ForeColor = ClsFore
				End If
				If Cls_LabelCtrl IsNot Nothing Then
					For i As Integer = 0 To Cls_LabelCtrl.Count - 1
						CType(Cls_LabelCtrl(i), Control).ForeColor = ClsFore
					Next
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub
	Private Sub SetStatusText()
		If Cls_ToolStripStatusLabel IsNot Nothing Then
			Cls_ToolStripStatusLabel.Text = StrCls_CustomMsg
		End If
		If Cls_ToolStripStatusLabel2 IsNot Nothing Then
			Cls_ToolStripStatusLabel2.Text = StrCls_CustomMsg2
		End If
	End Sub
#End Region

#Region "入力"
	''' <summary>
	''' Number, date, post code and e-mail input is typed without the IME.
	''' </summary>
	Private Sub SetImeMode()
		If Cls_TextBox Is Nothing Then
			Exit Sub
		End If
		If IntCls_InputString <> INPUT_STRING.ALL OrElse IntCls_InputStyle <> NSD_TEXT_INPUT_STYLE.INPUT_NORMAL Then
			Cls_TextBox.ImeMode = ImeMode.Disable
		End If
	End Sub
	''' <summary>
	''' Characters the InputString does not allow are refused; control keys always pass.
	''' </summary>
	Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
		Try
			If Char.IsControl(e.KeyChar) Then
				Exit Sub
			End If
			Select Case IntCls_InputString
				Case INPUT_STRING.Number
					e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse "-.,".IndexOf(e.KeyChar) >= 0)
				Case INPUT_STRING.DateNo
					e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "/"c)
				Case INPUT_STRING.ZipCode
					e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "-"c)
			End Select
		Catch ex As Exception
		End Try
	End Sub
	Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			If Cls_EqualValueLabel IsNot Nothing Then
				Cls_EqualValueLabel.Text = Cls_TextBox.Text
			End If
			If Cls_ChangeGetTextBoxList IsNot Nothing Then
				For Each ClsOther As NSDTextBox In Cls_ChangeGetTextBoxList
					If ClsOther IsNot Nothing AndAlso ClsOther.SetTextBox IsNot Nothing Then
						ClsOther.SetTextBox.Text = Cls_TextBox.Text
					End If
				Next
			End If
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Tidies the text on leaving: dates typed as 8 digits or with single-digit parts become
	''' yyyy/MM/dd, 7-digit post codes get their hyphen, and MoneySetKanma groups the digits.
	''' </summary>
	Private Sub FormatText()
		Dim StrText As String = Cls_TextBox.Text.Trim()
		If StrText.Length = 0 Then
			Exit Sub
		End If
		Dim DtmDate As Date
		Dim DecValue As Decimal
		If IntCls_InputString = INPUT_STRING.DateNo Then
			If StrText.Length = 8 AndAlso IsNumeric(StrText) Then
				StrText = StrText.Substring(0, 4) & "/" & StrText.Substring(4, 2) & "/" & StrText.Substring(6, 2)
			End If
			If Date.TryParseExact(StrText, New String() {"yyyy/M/d", "yyyy/MM/dd"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, DtmDate) Then
				Cls_TextBox.Text = DtmDate.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
			End If
		ElseIf IntCls_InputStyle = NSD_TEXT_INPUT_STYLE.INPUT_ZIPCODE OrElse IntCls_InputString = INPUT_STRING.ZipCode Then
			If StrText.Length = 7 AndAlso IsNumeric(StrText) Then
				Cls_TextBox.Text = StrText.Substring(0, 3) & "-" & StrText.Substring(3)
			End If
		ElseIf MoneySetKanma = True AndAlso Decimal.TryParse(StrText.Replace(",", ""), DecValue) Then
			Cls_TextBox.Text = DecValue.ToString("#,0.##")
		End If
	End Sub
	''' <summary>
	''' Checks the box as one e-mail address (local part, "@", and a domain with at least one dot).
	''' </summary>
	Public Function IsOkMailAddress() As Boolean
		If Cls_TextBox Is Nothing Then
			Return False
		End If
		Return System.Text.RegularExpressions.Regex.IsMatch(Cls_TextBox.Text.Trim(), _
			"^[A-Za-z0-9!#$%&'*+/=?^_`{|}~-]+(\.[A-Za-z0-9!#$%&'*+/=?^_`{|}~-]+)*@[A-Za-z0-9]([A-Za-z0-9-]*[A-Za-z0-9])?(\.[A-Za-z0-9]([A-Za-z0-9-]*[A-Za-z0-9])?)+$")
	End Function
#End Region

#Region "ダイアログ"
	''' <summary>
	''' Opens SetDialogForm. A help list gets this helper as Caller and reports through its own
	''' event. Any other dialog is taken as the calendar: it starts on the date in the box, and on
	''' OK its chosen date is written back as yyyy/MM/dd.
	''' </summary>
	Private Sub ShowDialogForm()
		If Cls_DialogForm Is Nothing Then
			Exit Sub
		End If
		Try
			Dim ObjForm As Object = Cls_DialogForm
			If HelpStyle = NSD_TEXT_HELP_STYLE.Style_HelpList Then
				ObjForm.Caller = Me
				Cls_DialogForm.ShowDialog(MyParentForm)
				Exit Sub
			End If
			Dim DtmDate As Date
			If Cls_TextBox IsNot Nothing AndAlso Date.TryParse(Cls_TextBox.Text, DtmDate) Then
				ObjForm.SelectionStart = DtmDate
				ObjForm.SelectionEnd = DtmDate
			End If
			If Cls_DialogForm.ShowDialog(MyParentForm) = DialogResult.OK AndAlso Cls_TextBox IsNot Nothing Then
				Dim StrNew As String = CDate(ObjForm.Month_Calender.SelectionStart).ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
				If StrNew <> Cls_TextBox.Text Then
					Cls_TextBox.Text = StrNew
					BlnCls_DialogDataChange = LostFocusDataChange
				End If
				Cls_TextBox.Focus()
			End If
		Catch ex As Exception
		End Try
	End Sub
	Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		If RunButton = NSD_TEXT_BUTTON.RUN_DIALOG Then
			Call ShowDialogForm()
		End If
	End Sub
#End Region

#Region "フォーカス・キーイベント"
	Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			' This snapshot is compared at focus loss to set GotLostTextChange.
			StrCls_GotText = Cls_TextBox.Text
			If MoneySetKanma = True Then
				Cls_TextBox.Text = Cls_TextBox.Text.Replace(",", "")
			End If
			Call ChangeColor(True)
			Call SetSizeWidth(True)
			If GotFocusSelectedText = True Then
				Call Cls_TextBox.SelectAll()
			End If
			Call SetStatusText()
			RaiseEvent Event_TextGotFocus(Me, e)
		Catch ex As Exception
		End Try
	End Sub
	Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			Call FormatText()
			BlnCls_GotLostTextChange = BlnCls_DialogDataChange OrElse Not String.Equals(StrCls_GotText, Cls_TextBox.Text)
			BlnCls_DialogDataChange = False
			Call ChangeColor(False)
			If LostFocusSizeReturn = True Then
				Call SetSizeWidth(False)
			End If
			RaiseEvent Event_TextLostFocus(Me, e)
		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' The form's handlers run first; the help key then opens the dialog when RunButtonHelpOnOff
	''' is on.
	''' </summary>
	Private Sub TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
		Try
			RaiseEvent Event_TextPreviewKeyDown(Me, e)
			If HelpOnKey <> Keys.None AndAlso e.KeyCode = HelpOnKey AndAlso RunButtonHelpOnOff = True _
				AndAlso RunButton = NSD_TEXT_BUTTON.RUN_DIALOG AndAlso Cls_DialogForm IsNot Nothing Then
				Call ShowDialogForm()
			End If
		Catch ex As Exception
		End Try
	End Sub
	Private Sub NumericUpDown_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Call ChangeColor(True)
		Call SetStatusText()
		RaiseEvent Event_NumericUpDownGotFocus(Me, e)
	End Sub
	Private Sub NumericUpDown_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Call ChangeColor(False)
		RaiseEvent Event_NumericUpDownLostFocus(Me, e)
	End Sub
	Private Sub ComboBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Call ChangeColor(True)
		Call SetStatusText()
	End Sub
	Private Sub ComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Call ChangeColor(False)
	End Sub
	Private Sub Button_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Call SetStatusText()
		RaiseEvent Event_ButtonGotFocus(Me, e)
	End Sub
	Private Sub Button_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		RaiseEvent Event_ButtonLostFocus(Me, e)
	End Sub
#End Region

	Public Enum INPUT_STRING
		ALL
		Number
		DateNo
		ZipCode
	End Enum
	Public Enum NSD_TEXT_CHANGE_OTHER_TEXT_STYLE
		STYLE_NotChange
	End Enum
	Public Enum NSD_TEXT_INPUT_STYLE
		INPUT_NORMAL
		INPUT_ZIPCODE
		INPUT_EMAIL
	End Enum
	''' <summary>
	''' SIZE_NORMAL..SIZE_05 are the indexes of FontSizeRate; NONE means "the current setting".
	''' </summary>
	Public Enum NSD_TEXT_INPUT_TEXT_SIZE
		TEXT_INPUT_TEXT_SIZE_NONE = -1
		SIZE_NORMAL = 0
		SIZE_01
		SIZE_02
		SIZE_03
		SIZE_04
		SIZE_05
	End Enum
	Public Enum NSD_TEXT_BUTTON
		RUN_DIALOG
		RUN_NOTHING
	End Enum
	Public Enum NSD_TEXT_HELP_STYLE
		Style_Calender
		Style_HelpList
	End Enum
End Class
End Namespace
