' Opens a color dialog for the form's line color, then defines nested data holders and constants
' for the form. The current and start colors live in an NSD_PG_LineColorInfo as HTML-style
' strings. Its property setters parse each string into a System.Drawing.Color, so the two forms
' stay in step. The click handler reads and writes the shared Cls_LineColorInfo instance.
Option Explicit On

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Seeds the dialog with the stored color string. On OK it paints the button with the chosen
    ''' color. It enables the write button only when the chosen string differs from the stored one,
    ''' then stores the new string.
    ''' </summary>
    Private Sub Btn_LineColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_LineColor.Click
        Try
            Using dlgColor As New Dialog_HelpListColor
                With dlgColor
                    .SelectStrColor = Cls_LineColorInfo.StrCls_NowColor
                    If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        Btn_LineColor.BackColor = .SelectColor
                        ' This check must come before the assignment below, because once NowColor
                        ' is set the two strings are always equal.
                        If .SelectStrColor <> Cls_LineColorInfo.StrCls_NowColor Then
                            SetEnabled_WriteButton(True)
                        End If
                        ' Going through the NowColor property also refreshes Cls_NowColor; for
                        ' example, "White" becomes Color.White via ColorTranslator.FromHtml.
                        Cls_LineColorInfo.NowColor = .SelectStrColor
                    End If
                End With
            End Using
            Me.Refresh()
        Catch ex As Exception
        End Try
    End Sub

#Region "DDMessage_Message_Main.xに記入する為データ(データタイプ)"
#Region "DDMessage_Message_Main.xに記入する為データ(構造体)"
    ''' <summary>
    ''' Bundles the arrays used for one read or write pass. Clone uses MemberwiseClone, so the copy
    ''' and the original share the same array instances.
    ''' </summary>
    Friend Class NSD_PG_DataReadWriteInfo
        Implements System.ICloneable

        Friend Obj_ClsData() As Object = Nothing
        Friend Int_TableFileNoList() As NSDDataFile.NSD_FILE_NO = Nothing
        Friend Int_CtrlTableInfoList() As SFrm_MessageMain.NSD_PG_CtrlTableInfo = Nothing

        Public Function Clone() As SFrm_MessageMain.NSD_PG_DataReadWriteInfo
            Return DirectCast(MemberwiseClone(), SFrm_MessageMain.NSD_PG_DataReadWriteInfo)
        End Function

        ''' <summary>
        ''' The explicit ICloneable member returns the typed Clone result.
        ''' </summary>
        Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Clone()
        End Function
    End Class

    ''' <summary>
    ''' The two indexes start at -1, which lies outside any zero-based index, and the lists stay
    ''' Nothing until assigned.
    ''' </summary>
    Public Class NSD_PG_Text_MaintenanceInfo
        Public Int_CtrlStyle As NSD_DenpyoDataInfo.NSD_D_DDI_ITEM_CTRL_STYLE = NSD_DenpyoDataInfo.NSD_D_DDI_ITEM_CTRL_STYLE.Style_Nothing
        Public Int_ItemIndex As Integer = -1
        Public Int_TextIndex As Integer = -1
        Public Cls_TextList As System.Collections.ArrayList = Nothing
        Public Cls_CtrlList As System.Collections.ArrayList = Nothing
    End Class

    Public Class NSD_PG_MaintenanceCtrlSettingInfo
        Public Int_CStyle As NSDControlMove.NSD_CM_Ctrl_Style = NSDControlMove.NSD_CM_Ctrl_Style.Style_TextBox
        Public Cls_DKind As NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo = Nothing
        Public Ctrl_TabPage As System.Windows.Forms.TabPage = Nothing
        Public Int_MIndex As Integer = 0
        Public Int_TxtBoxIndex As Integer = 0
        Public Int_CheckBoxIndex As Integer = 0
        Public Int_CmbBoxIndex As Integer = 0
        Public Int_SkipGroupNo As Integer = -1
        Public Int_SIndex As Integer = 0
    End Class

    ''' <summary>
    ''' Bln_SetOk starts False and the size fields start at -1. SetBound and Bounds stay Nothing
    ''' until filled.
    ''' </summary>
    Public Class NSD_PG_TagItemSize
        Public Bln_SetOk As Boolean = False
        Public SetBound() As Boolean
        Public Bounds() As System.Drawing.Rectangle
        Public Int_TabWakuWidth As Integer = -1
        Public Int_AfterSpaceX As Integer = -1
        Public Int_AfterSpaceWidth As Integer = -1
        Public Sng_Height As Single = -1.0F
    End Class

    Public Class NSD_PG_Ctrl_Color_Info
        Public ObjCls_Ctrl As Object = Nothing
        Public Cls_Color As System.Drawing.Color = Nothing
    End Class

    Friend Class NSD_PG_LineColorInfo
        Friend StrCls_NowColor As String = "White"
        Friend Cls_NowColor As System.Drawing.Color = System.Drawing.Color.White
        Friend StrCls_StartColor As String = "White"
        Friend Cls_StartColor As System.Drawing.Color = System.Drawing.Color.White

        ''' <summary>
        ''' The getter returns only the string. Writing StrCls_NowColor directly skips the Color
        ''' update that this setter performs.
        ''' </summary>
        Public Property NowColor() As String
            Get
                Return StrCls_NowColor
            End Get
            Set(ByVal value As String)
                StrCls_NowColor = value
                Cls_NowColor = System.Drawing.ColorTranslator.FromHtml(StrCls_NowColor)
            End Set
        End Property

        ''' <summary>
        ''' Works like NowColor, keeping StrCls_StartColor and Cls_StartColor in step.
        ''' </summary>
        Public Property StartColor() As String
            Get
                Return StrCls_StartColor
            End Get
            Set(ByVal value As String)
                StrCls_StartColor = value
                Cls_StartColor = System.Drawing.ColorTranslator.FromHtml(StrCls_StartColor)
            End Set
        End Property
    End Class
#End Region
#End Region

#Region "定数(TableNo,Index等)"
    Private Enum NSD_Deadline_XY As Integer
        X = 117
        Y = 45
        Month_Lbl_X = 32
        Month_Lbl_Y = 5
        Month_Txt_X = 3
        Month_Txt_Y = 1
        Day1_Lbl_X = 84
        Day1_Lbl_Y = 5
        Day1_Txt_X = 59
        Day1_Txt_Y = 1
        Day2_Lbl_X = 32
        Day2_Lbl_Y = 5
        Day2_Txt_X = 3
        Day2_Txt_Y = 1
    End Enum

    ''' <summary>
    ''' MaxIndex shares the value 0 with Table_MessageInfo, so it is the last valid table index.
    ''' Table_Unknown, at -1, falls below that range.
    ''' </summary>
    Friend Enum NSD_PG_CtrlTableInfo As Integer
        Table_Unknown = -1
        Table_MessageInfo = 0
        MaxIndex = 0
    End Enum
#End Region
End Class
