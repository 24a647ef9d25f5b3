Option Explicit On
Option Infer Off

''' <summary>
''' A help label made from a form label: it takes the label's text, font, colours and place in
''' its parent, and AutoSizeRefresh fits it to its text plus the given margins.
''' </summary>
Namespace Global.NSDCtrl
Public Class NSDLabel
	Inherits Label
	Private IntCls_MarginWidth As Integer = 0
	Private IntCls_MarginHeight As Integer = 0

	''' <param name="Lbl">the label whose text and place are taken over</param>
	''' <param name="IntVal_MarginWidth">extra width added to the text width</param>
	''' <param name="IntVal_MarginHeight">extra height added to the text height</param>
	Public Sub New(ByVal Lbl As Label, ByVal IntVal_MarginWidth As Integer, ByVal IntVal_MarginHeight As Integer)
		MyBase.New()
		IntCls_MarginWidth = IntVal_MarginWidth
		IntCls_MarginHeight = IntVal_MarginHeight
		Me.AutoSize = False
		If Lbl IsNot Nothing Then
			Me.Text = Lbl.Text
			Me.Font = Lbl.Font
			Me.ForeColor = Lbl.ForeColor
			Me.BackColor = Lbl.BackColor
			Me.Bounds = Lbl.Bounds
			If Lbl.Parent IsNot Nothing Then
				Lbl.Parent.Controls.Add(Me)
				Call Me.BringToFront()
			End If
		End If
	End Sub
	''' <summary>
	''' True: AutoSizeRefresh fits width and height; False: only the width.
	''' </summary>
	Public Property AutoSizeWHChange As Boolean = False
	Public Sub AutoSizeRefresh()
		Try
			Dim Sz As Size = TextRenderer.MeasureText(Me.Text, Me.Font)
			Me.Width = Sz.Width + IntCls_MarginWidth
			If AutoSizeWHChange = True Then
				Me.Height = Sz.Height + IntCls_MarginHeight
			End If
		Catch ex As Exception
		End Try
	End Sub
End Class
End Namespace
