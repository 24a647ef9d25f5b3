Option Explicit On
Option Infer Off

''' <summary>
''' A group box that paints itself: the inside is filled with GBBackColor, the caption is drawn
''' without a header band (NO_Header), and the border is drawn in BorderColor with the given
''' width and style, or as a 3D border. The form recolours BorderColor to show which group holds
''' the focus.
''' </summary>
Namespace Global.NSDCtrl
Public Class NSDGroupBox
	Inherits GroupBox
	''' <summary>
	''' These defaults give a one-pixel solid white border on all four sides over a fill in the
	''' system control colour.
	''' </summary>
	Private Cls_BorderColor As Color = Color.White
	Private BlnCls_Border3D As Boolean = False
	Private IntCls_Border3DStyle As Border3DStyle = Border3DStyle.Adjust
	Private IntCls_BorderFourSides As NSDGroupBox_BorderFourSides = NSDGroupBox_BorderFourSides.Left_Top_Right_Bottom
	Private IntCls_BorderStyle As ButtonBorderStyle = ButtonBorderStyle.Solid
	Private IntCls_BorderWidth As Integer = 1
	Private Cls_GBBackColor As Color = SystemColors.Control
	Private IntCls_TextBackStyle As NSDGroupBox_TextBackStyle = NSDGroupBox_TextBackStyle.NO_Header

	Public Sub New()
		MyBase.New()
		' UserPaint hands all drawing to OnPaint. AllPaintingInWmPaint and OptimizedDoubleBuffer
		' keep the fill, text and border from flickering. ResizeRedraw repaints on every resize,
		' because the border follows the control's size.
		Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
	End Sub

	Public Property BorderColor() As Color
		Get
			Return Cls_BorderColor
		End Get
		Set(ByVal value As Color)
			' Every setter invalidates the control, so a new value shows on the next paint. This
			' is how a focus-driven change of BorderColor becomes visible at once.
			Cls_BorderColor = value
			Call Me.Invalidate()
		End Set
	End Property
	Public Property Border3D() As Boolean
		Get
			Return BlnCls_Border3D
		End Get
		Set(ByVal value As Boolean)
			BlnCls_Border3D = value
			Call Me.Invalidate()
		End Set
	End Property
	Public Property Border3DStyle() As Border3DStyle
		Get
			Return IntCls_Border3DStyle
		End Get
		Set(ByVal value As Border3DStyle)
			IntCls_Border3DStyle = value
			Call Me.Invalidate()
		End Set
	End Property
	Public Property BorderFourSides() As NSDGroupBox_BorderFourSides
		Get
			Return IntCls_BorderFourSides
		End Get
		Set(ByVal value As NSDGroupBox_BorderFourSides)
			IntCls_BorderFourSides = value
			Call Me.Invalidate()
		End Set
	End Property
	Public Property BorderStyle() As ButtonBorderStyle
		Get
			Return IntCls_BorderStyle
		End Get
		Set(ByVal value As ButtonBorderStyle)
			IntCls_BorderStyle = value
			Call Me.Invalidate()
		End Set
	End Property
	Public Property BorderWidth() As Integer
		Get
			Return IntCls_BorderWidth
		End Get
		Set(ByVal value As Integer)
			' Besides the line thickness, the width also moves the caption: a width of 3 places
			' the text at (7, 5).
			IntCls_BorderWidth = value
			Call Me.Invalidate()
		End Set
	End Property
	''' <summary>
	''' The fill colour inside the border (BackColor stays the colour behind the control).
	''' </summary>
	Public Property GBBackColor() As Color
		Get
			Return Cls_GBBackColor
		End Get
		Set(ByVal value As Color)
			' OnPaint fills the whole client rectangle with this colour before drawing anything
			' else.
			Cls_GBBackColor = value
			Call Me.Invalidate()
		End Set
	End Property
	Public Property TextBackStyle() As NSDGroupBox_TextBackStyle
		Get
			Return IntCls_TextBackStyle
		End Get
		Set(ByVal value As NSDGroupBox_TextBackStyle)
			IntCls_TextBackStyle = value
			Call Me.Invalidate()
		End Set
	End Property

	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		' An exception during drawing is swallowed, leaving whatever was already painted.
		Try
			Dim Rect As Rectangle = Me.ClientRectangle
			' The fill is drawn first, so the caption and border that follow sit on top of it.
			Using BrBack As New SolidBrush(Cls_GBBackColor)
				e.Graphics.FillRectangle(BrBack, Rect)
			End Using
			If String.IsNullOrEmpty(Me.Text) = False Then
				' The caption is inset from the border by the border width plus a fixed margin.
				' The default width of 1 puts it at (5, 3).
				TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, New Point(IntCls_BorderWidth + 4, IntCls_BorderWidth + 2), Me.ForeColor)
			End If
			' The 3D border takes precedence: when it is on, BorderColor, BorderWidth and
			' BorderStyle are not used. Otherwise a width of 0 or the style None draws no border
			' at all.
			If BlnCls_Border3D = True Then
				ControlPaint.DrawBorder3D(e.Graphics, Rect, IntCls_Border3DStyle)
			ElseIf IntCls_BorderWidth > 0 AndAlso IntCls_BorderStyle <> ButtonBorderStyle.None Then
				' Left_Top_Right_Bottom: every side is drawn.
				ControlPaint.DrawBorder(e.Graphics, Rect, _
					Cls_BorderColor, IntCls_BorderWidth, IntCls_BorderStyle, _
					Cls_BorderColor, IntCls_BorderWidth, IntCls_BorderStyle, _
					Cls_BorderColor, IntCls_BorderWidth, IntCls_BorderStyle, _
					Cls_BorderColor, IntCls_BorderWidth, IntCls_BorderStyle)
			End If
		Catch ex As Exception
		End Try
	End Sub

	Public Enum NSDGroupBox_BorderFourSides
		Left_Top_Right_Bottom
	End Enum
	Public Enum NSDGroupBox_TextBackStyle
		NO_Header
	End Enum
End Class
End Namespace
