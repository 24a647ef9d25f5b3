Option Explicit On
Option Infer Off

''' <summary>
''' The NSDTextBox colouring for any other input (combo box, check box): on focus the control
''' takes GotFocusColor (with BackColorChange) and its labels take GotFocus_LabelColor; on
''' leaving both go back to the colours they had when assigned.
''' </summary>
Namespace Global
Public Class NSDControl
	Implements IDisposable
	Private Cls_Control As Control = Nothing
	Private Cls_LostFocusColor As Color = Color.White
	Private Cls_LabelCtrl As New ArrayList
	Private Cls_LabelForeColor As New ArrayList

	Public Property BackColorChange As Boolean = False
	Public Property GotFocusColor As Color = ColorTranslator.FromOle(RGB(255, 255, 128))
	Public Property GotFocus_LabelColor As Color = ColorTranslator.FromOle(RGB(0, 0, 255))

	Public Property SetControl() As Control
		Get
			Return Cls_Control
		End Get
		Set(ByVal value As Control)
			Call DetachControl()
			Cls_Control = value
			If Cls_Control IsNot Nothing Then
				Cls_LostFocusColor = Cls_Control.BackColor
				AddHandler Cls_Control.GotFocus, AddressOf Control_GotFocus
				AddHandler Cls_Control.LostFocus, AddressOf Control_LostFocus
			End If
		End Set
	End Property

	''' <summary>
	''' Adds a label recoloured with the control; the flag is not used.
	''' </summary>
	Public Function AddLabelCtrl(ByVal Ctrl As Control, ByVal BlnVal_Flag As Boolean) As Boolean
		If Ctrl Is Nothing Then
			Return False
		End If
		Call Cls_LabelCtrl.Add(Ctrl)
		Call Cls_LabelForeColor.Add(Ctrl.ForeColor)
		Return True
	End Function

	Private Sub Control_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
		Try
			If BackColorChange = True Then
				Cls_Control.BackColor = GotFocusColor
			End If
			For i As Integer = 0 To Cls_LabelCtrl.Count - 1
				CType(Cls_LabelCtrl(i), Control).ForeColor = GotFocus_LabelColor
			Next
		Catch ex As Exception
		End Try
	End Sub

	Private Sub Control_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
		Try
			If BackColorChange = True Then
				Cls_Control.BackColor = Cls_LostFocusColor
			End If
			For i As Integer = 0 To Cls_LabelCtrl.Count - 1
				CType(Cls_LabelCtrl(i), Control).ForeColor = CType(Cls_LabelForeColor(i), Color)
			Next
		Catch ex As Exception
		End Try
	End Sub

	Private Sub DetachControl()
		If Cls_Control IsNot Nothing Then
			RemoveHandler Cls_Control.GotFocus, AddressOf Control_GotFocus
			RemoveHandler Cls_Control.LostFocus, AddressOf Control_LostFocus
			Cls_Control = Nothing
		End If
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Call DetachControl()
		Cls_LabelCtrl.Clear()
		Cls_LabelForeColor.Clear()
	End Sub
End Class
End Namespace
