Option Explicit On
Option Infer Off

''' <summary>
''' A list view with an automatic row-number column (SetAutoNo, SetAutoColumnsNo, StartNo),
''' column alignment and moving the selected rows up or down.
''' </summary>
Namespace Global.NSDCtrl
Public Class NSDListView
	Inherits ListView

	''' <summary>
	''' Sorting by a clicked column; the designer turns it off and no caller turns it on, so the
	''' rows keep the order the list is given.
	''' </summary>
	Public Property ColumnClickSort As Boolean = False
	Public Property SetAutoColumnsNo As Integer = 0
	Public Property SetAutoNo As Boolean = False
	Public Property StartNo As Integer = 1
	Public Property DBuffered() As Boolean
		Get
			Return Me.DoubleBuffered
		End Get
		Set(ByVal value As Boolean)
			Me.DoubleBuffered = value
		End Set
	End Property

	''' <summary>
	''' Writes StartNo, StartNo+1, ... into the number column of every row.
	''' </summary>
	Public Sub AutoNoRefresh()
		If SetAutoNo = False Then
			Exit Sub
		End If
		Call Me.BeginUpdate()
		Try
			For i As Integer = 0 To Me.Items.Count - 1
				Me.Items(i).SubItems(SetAutoColumnsNo).Text = (StartNo + i).ToString()
			Next
		Finally
			Call Me.EndUpdate()
		End Try
	End Sub

	''' <summary>
	''' Sets the text alignment of one column (LV_COL_VAL: the column's value alignment). Windows
	''' keeps the first column left-aligned through ColumnHeader, so the format is also set
	''' on the native column (LVM_SETCOLUMN with LVCF_FMT).
	''' </summary>
	Public Function ColumnTextAlign(ByVal IntVal_GetValue As NSD_LV_GETVALUE, ByVal IntVal_Column As Integer, ByVal IntVal_Fmt As NSD_LVCFMT) As Boolean
		If IntVal_Column < 0 OrElse IntVal_Column >= Me.Columns.Count Then
			Return False
		End If
		Select Case IntVal_Fmt
			Case NSD_LVCFMT.LVCFMT_LEFT
				Me.Columns(IntVal_Column).TextAlign = HorizontalAlignment.Left
			Case NSD_LVCFMT.LVCFMT_RIGHT
				Me.Columns(IntVal_Column).TextAlign = HorizontalAlignment.Right
			Case NSD_LVCFMT.LVCFMT_CENTER
				Me.Columns(IntVal_Column).TextAlign = HorizontalAlignment.Center
		End Select
		If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Me.IsHandleCreated Then
			Dim Col As New LVCOLUMN With {.mask = LVCF_FMT, .fmt = CInt(IntVal_Fmt)}
			Return SendMessage(Me.Handle, LVM_SETCOLUMN, New IntPtr(IntVal_Column), Col) <> IntPtr.Zero
		End If
		Return True
	End Function

	Private Const LVM_SETCOLUMN As Integer = &H1060
	Private Const LVCF_FMT As Integer = &H1
	<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Unicode)>
	Private Structure LVCOLUMN
		Public mask As Integer
		Public fmt As Integer
		Public cx As Integer
		Public pszText As IntPtr
		Public cchTextMax As Integer
		Public iSubItem As Integer
	End Structure
	<Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Unicode)>
	Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As LVCOLUMN) As IntPtr
	End Function

	''' <summary>
	''' Adds a row of the given texts; with SetAutoNo the row number is put in front of them at
	''' SetAutoColumnsNo.
	''' </summary>
	Public Function ItemAdd_StartAutoNo(ByVal StrVal_Items() As String) As ListViewItem
		Dim LstTexts As New List(Of String)(StrVal_Items)
		If SetAutoNo = True Then
			LstTexts.Insert(Math.Min(SetAutoColumnsNo, LstTexts.Count), (StartNo + Me.Items.Count).ToString())
		End If
		Return Me.Items.Add(New ListViewItem(LstTexts.ToArray()))
	End Function

	''' <summary>
	''' Moves every selected row one place up or down; rows already at the edge stay, and so does
	''' a row that would pass another selected row. The selection follows the rows.
	''' </summary>
	Public Function SelectedItemMoveUpAndDown(ByVal IntVal_Style As NSD_LV_ITEM_MOVE_STYLE) As Boolean
		If Me.SelectedItems.Count = 0 Then
			Return False
		End If
		Dim BlnMoved As Boolean = False
		Dim IntStep As Integer = If(IntVal_Style = NSD_LV_ITEM_MOVE_STYLE.NSD_ITM_UP, -1, 1)
		Dim LstSelected As New List(Of ListViewItem)
		For Each Itm As ListViewItem In Me.SelectedItems
			LstSelected.Add(Itm)
		Next
		' Rows nearest the moving edge go first so each moves into a free place.
		If IntStep > 0 Then
			LstSelected.Reverse()
		End If
		Call Me.BeginUpdate()
		Try
			Dim IntLimit As Integer = If(IntStep < 0, -1, Me.Items.Count)
			For Each Itm As ListViewItem In LstSelected
				Dim IntNew As Integer = Itm.Index + IntStep
				If IntNew = IntLimit OrElse Me.Items(IntNew).Selected Then
					IntLimit = Itm.Index
					Continue For
				End If
				Me.Items.RemoveAt(Itm.Index)
				Me.Items.Insert(IntNew, Itm)
				BlnMoved = True
			Next
			For Each Itm As ListViewItem In LstSelected
				Itm.Selected = True
			Next
		Finally
			Call Me.EndUpdate()
		End Try
		Call AutoNoRefresh()
		If Me.SelectedItems.Count > 0 Then
			Call Me.SelectedItems(0).EnsureVisible()
		End If
		Return BlnMoved
	End Function

	Public Enum NSD_LV_GETVALUE
		LV_COL_VAL
	End Enum
	''' <summary>
	''' The values of the Win32 LVCFMT flags.
	''' </summary>
	Public Enum NSD_LVCFMT
		LVCFMT_LEFT = 0
		LVCFMT_RIGHT = 1
		LVCFMT_CENTER = 2
	End Enum
	Public Enum NSD_LV_ITEM_MOVE_STYLE
		NSD_ITM_UP
		NSD_ITM_DOWN
	End Enum
End Class
End Namespace
