<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents TSMI_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Write As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_End As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Visible As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_InputTxtSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_InputTxtSize_01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_InputTxtSize_02 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_InputTxtSize_03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_InputTxtSize_04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_InputTxtSize_05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_InputTxtSize_06 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_DispColor As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_DispSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Size_Normal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Size_Middle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Size_Large As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Tool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_ChangeNo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_HELP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_HELP_Contents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_HELP_HP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_HELP_Version As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Timer_SetFocus As System.Windows.Forms.Timer
    Friend WithEvents GB_Main As NSDCtrl.NSDGroupBox
    Friend WithEvents Lbl_Subject As System.Windows.Forms.Label
    Friend WithEvents Lbl_EditKind As System.Windows.Forms.Label
    Friend WithEvents Lbl_No As System.Windows.Forms.Label
    Friend WithEvents Txt_Subject As System.Windows.Forms.TextBox
    Friend WithEvents Txt_No As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Lbl_WriteCount As System.Windows.Forms.Label
    Friend WithEvents GB_Search As NSDCtrl.NSDGroupBox
    Friend WithEvents P_Search As System.Windows.Forms.Panel
    Friend WithEvents P_NUD As System.Windows.Forms.Panel
    Friend WithEvents NUD_DispData As System.Windows.Forms.NumericUpDown
    Friend WithEvents Btn_FirstData As System.Windows.Forms.Button
    Friend WithEvents Btn_NextData As System.Windows.Forms.Button
    Friend WithEvents Btn_BeforeData As System.Windows.Forms.Button
    Friend WithEvents Lbl_MaxDataCount As System.Windows.Forms.Label
    Friend WithEvents Btn_LastData As System.Windows.Forms.Button
    Friend WithEvents Txt_Search05 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Search04 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Search03 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Search02 As System.Windows.Forms.TextBox
    Friend WithEvents Cmb_SearchKeyName As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_Search01 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_HelpList As System.Windows.Forms.Button
    Friend WithEvents Txt_LastWriteDay As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_LastWriteDay As System.Windows.Forms.Label
    Friend WithEvents Btn_Memo As System.Windows.Forms.Button
    Friend WithEvents Txt_Memo As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_UseKind As System.Windows.Forms.Label
    Friend WithEvents Txt_UseKind As System.Windows.Forms.TextBox
    Friend WithEvents Cmb_UseKind As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_Memo As System.Windows.Forms.Label
    Friend WithEvents Btn_Day01_Help As System.Windows.Forms.Button
    Friend WithEvents P_KeyInfo As System.Windows.Forms.Panel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Lbl_Text As System.Windows.Forms.Label
    Friend WithEvents Txt_Text As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Day02_Month As System.Windows.Forms.Label
    Friend WithEvents Txt_Day02_Month As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Day02_Day As System.Windows.Forms.Label
    Friend WithEvents Txt_Day02_Day As System.Windows.Forms.TextBox
    Friend WithEvents Cmb_Day02_Day As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_Day01 As System.Windows.Forms.Label
    Friend WithEvents Txt_Day01 As System.Windows.Forms.TextBox
    Friend WithEvents Cmb_DeadlineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_DeadlineStyle As System.Windows.Forms.Label
    Friend WithEvents Txt_DeadlineStyle As System.Windows.Forms.TextBox
    Friend WithEvents Chk_SenderDay01 As System.Windows.Forms.CheckBox
    Friend WithEvents Lbl_SenderDay03 As System.Windows.Forms.Label
    Friend WithEvents NUD_SenderDay03 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Chk_SenderDay03 As System.Windows.Forms.CheckBox
    Friend WithEvents Lbl_SenderDay02 As System.Windows.Forms.Label
    Friend WithEvents NUD_SenderDay02 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Chk_SenderDay02 As System.Windows.Forms.CheckBox
    Friend WithEvents Lbl_SenderDay01 As System.Windows.Forms.Label
    Friend WithEvents NUD_SenderDay01 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GB_SenderDay As NSDCtrl.NSDGroupBox
    Friend WithEvents GB_Deadline As NSDCtrl.NSDGroupBox
    Friend WithEvents Txt_D_Year As System.Windows.Forms.TextBox
    Friend WithEvents Txt_D_Month As System.Windows.Forms.TextBox
    Friend WithEvents Txt_D_Day As System.Windows.Forms.TextBox
    Friend WithEvents Chk_SenderDay04 As System.Windows.Forms.CheckBox
    Friend WithEvents NUD_SenderDay04 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Txt_Next_SenderYMD As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Next_SenderYMD As System.Windows.Forms.Label
    Friend WithEvents Txt_Next_SenderMonth As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Next_SenderDay As System.Windows.Forms.TextBox
    Friend WithEvents Txt_SenderAddress As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_SenderAddress As System.Windows.Forms.Label
    Friend WithEvents Txt_SenderName As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Before_SenderYMD As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Before_SenderYMD As System.Windows.Forms.Label
    Friend WithEvents P_Day02 As System.Windows.Forms.Panel
    Friend WithEvents P_Day01 As System.Windows.Forms.Panel
    Friend WithEvents Btn_Text As System.Windows.Forms.Button
    Friend WithEvents Btn_SenderAddress_Help As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Account As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_Option As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_EAddress As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Lbl_LastWriteDay_Value As System.Windows.Forms.Label
    Friend WithEvents Lbl_Before_SenderYMD_Value As System.Windows.Forms.Label
    Friend WithEvents Lbl_Next_SenderYMD_Value As System.Windows.Forms.Label
    Friend WithEvents TSMI_OpenLogFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Lbl_Text_Help_Msg As System.Windows.Forms.Label
    Friend WithEvents Lbl_ListColor As System.Windows.Forms.Label
    Friend WithEvents SearchKeyRefresh_TSMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Timer_AutoSearchKeyRefresh As System.Windows.Forms.Timer
    Friend WithEvents Btn_LineColor As System.Windows.Forms.Button

    Private CstIntCls_ConditionsCheck As Integer = 1
    Private CstIntCls_ConditionsNotRun As Integer = 2
    Private StrCls_MyTableName As String = Nothing
    Private StrCls_MyTableListName As String = Nothing
    Private Cls_FileInfo As NSDDataFile.NSD_DataFileInfo = Nothing
    Private Cls_MainCtrlInfo As NSD_DenpyoDataInfo.NSD_AnyTableOneCtrlInfo = Nothing
    Private IntPrv_MainCtrlInfoNo As NSD_PG_CtrlTableInfo = NSD_PG_CtrlTableInfo.Table_MessageInfo
    Private Cls_SystemTableWrite As NSDSystemTableWrite = Nothing
    Private Cls_InputCommon As NSDInputCommon = Nothing
    Private Cls_TabManager As NSDTabPageManager = Nothing
    Private Cls_CmbBoxList As ArrayList = Nothing
    Private Cls_ButtonList As ArrayList = Nothing
    Private Cls_ControlInfo As NSDClass.NSD_ControlInfo = New NSDClass.NSD_ControlInfo()
    Private Cls_KeyInfo As NSDClass.NSD_ControlFKeyInfo = Nothing
    Private Cls_FKey As ClsSystemMain.NSDPgSystemKeyInfo = Nothing
    Private Cls_DropDownComboButtonImage As System.Drawing.Bitmap = Nothing
    Private StrCls_NoInputTextBoxGotFocusText As String = Nothing
    Private Cls_LastInputTextBox As System.Windows.Forms.TextBox = Nothing
    Private Cls_LastInputTextBoxCheck As System.Windows.Forms.TextBox() = Nothing
    Private Cls_HelpLabelList As ArrayList = Nothing
    Private Cls_SearchTextBox As NSDTextBox() = Nothing
    Private Cls_SearchKeyList As NSDDataFile.NSD_DATA_SearchKeyInfo() = Nothing
    Private StrCls_IME_KanaFilePath As String = Nothing
    Private Cls_SearchInfo As NSDDataFile.NSD_SEARCH_DATA_NAME_INFO = Nothing
    Private IntCls_SearchInfoNo As Integer = -1
    Private Cls_SearchKey As NSDDataFile.NSD_DATA_SearchKeyInfo = Nothing
    Private Cls_SearchFieldInfo As NSDDataFile.NSD_SEARCH_KEY_FIELDS_INFO() = Nothing
    Private SngCls_FontRate As Single() = Nothing
    Private Int32Cls_ReadDataID_MaxCount As Integer = 0
    Private Int64Cls_ReadDataID As Long() = Nothing
    Private BlnCls_NUD_DispData_ValueChanged_Flag As Boolean = False
    Private Cls_HelpComboBoxList As NSDSearchDataInfo.NSD_HelpSelectDispInfo() = Nothing
    Private Cls_HelpList As SFrm_HelpList() = Nothing
    Private Cls_OtherForm As NSD_PG_CtrlInfo.NSD_PG_OtherFormInfo() = Nothing
    Private IntCls_MainTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_Unknown
    Private IntCls_LinkageTableNo As NSDSystemTable.TableNo() = Nothing
    Private IntCls_DataStyleNo As Integer = 0
    Private Int32Cls_ChangeCount As Integer() = Nothing
    Private Cls_SpeciallyIndexInfo As NSDClass.NSD_ControlToBuffer_Info.NSD_CONTROL_SPECIALLY_INDEX_INFO = New NSDClass.NSD_ControlToBuffer_Info.NSD_CONTROL_SPECIALLY_INDEX_INFO()
    Private Cls_StateInfo As NSDClass.NSD_ControlStateInfo = Nothing
    Private IntCls_DispDataNo As Integer = -1
    Private BlnCls_CallDenpyouInput As Boolean = False
    Private BlnCls_CheckRun_ClearData As Boolean = False
    Private BlnCls_Restart As Boolean = False
    Private BlnCls_WriteProgramIni_NotSave As Boolean = False
    Private BlnCls_FormClosing As Boolean = False
    Private BlnCls_Start As Boolean = False
    Private BlnCls_SetInitData As Boolean = False
    Private Cls_InitGoodsInfo As Object() = Nothing
    Private IntCls_InitGoodsTableNo As NSDSystemTable.TableNo() = Nothing
    Private Cls_WriteIDList As ArrayList = Nothing
    Private Cls_EmailAddress As Dialog_Address = Nothing
    Private Cls_Code_TextBox As NSDTextBox = Nothing
    Private Cls_Subject_TextBox As NSDTextBox = Nothing
    Private Cls_Address_TextBox As NSDTextBox = Nothing
    Private Cls_Text_TextBox As NSDTextBox = Nothing
    Private Cls_Day01_TextBox As NSDTextBox = Nothing
    Private Cls_Day02_Month_TextBox As NSDTextBox = Nothing
    Private Cls_Day02_Day_TextBox As NSDTextBox = Nothing
    Private Cls_Before_SenderYMD_TextBox As NSDTextBox = Nothing
    Private Cls_DataInputLastDay_TextBox As NSDTextBox = Nothing
    Private BlnCls_WriteEnabledBlock As Boolean = False
    Private Cls_CheckDataReadWriteInfo As NSD_PG_DataReadWriteInfo = Nothing
    Private BlnCls_ClearOrReadData As Boolean = False
    Private BlnCls_Delete_Enabled As Boolean = False
    Private Cls_ColorCmbBox As NSDHtmlColor = Nothing
    Private Cls_LineColorInfo As NSD_PG_LineColorInfo = Nothing
    Private BlnCls_RefreshSearchKey As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
