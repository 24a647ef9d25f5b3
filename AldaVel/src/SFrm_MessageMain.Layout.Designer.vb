Partial Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SFrm_MessageMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.TSMI_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Write = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_New = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_End = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Visible = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_InputTxtSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_InputTxtSize_01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_InputTxtSize_02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_InputTxtSize_03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_InputTxtSize_04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_InputTxtSize_05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_InputTxtSize_06 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_DispColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_DispSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Size_Normal = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Size_Middle = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Size_Large = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Tool = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Account = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_EAddress = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_OpenLogFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Option = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SearchKeyRefresh_TSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_ChangeNo = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_HELP = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_HELP_Contents = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_HELP_HP = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_HELP_Version = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer_SetFocus = New System.Windows.Forms.Timer(Me.components)
        Me.Btn_Day01_Help = New System.Windows.Forms.Button()
        Me.Txt_Memo = New System.Windows.Forms.TextBox()
        Me.Lbl_UseKind = New System.Windows.Forms.Label()
        Me.Txt_UseKind = New System.Windows.Forms.TextBox()
        Me.Btn_Memo = New System.Windows.Forms.Button()
        Me.Cmb_UseKind = New System.Windows.Forms.ComboBox()
        Me.Lbl_LastWriteDay = New System.Windows.Forms.Label()
        Me.Lbl_Memo = New System.Windows.Forms.Label()
        Me.Txt_LastWriteDay = New System.Windows.Forms.TextBox()
        Me.GB_Main = New NSDCtrl.NSDGroupBox()
        Me.Btn_LineColor = New System.Windows.Forms.Button()
        Me.Lbl_ListColor = New System.Windows.Forms.Label()
        Me.Lbl_Text_Help_Msg = New System.Windows.Forms.Label()
        Me.Lbl_LastWriteDay_Value = New System.Windows.Forms.Label()
        Me.Lbl_Before_SenderYMD_Value = New System.Windows.Forms.Label()
        Me.Lbl_Next_SenderYMD_Value = New System.Windows.Forms.Label()
        Me.Btn_SenderAddress_Help = New System.Windows.Forms.Button()
        Me.Btn_Text = New System.Windows.Forms.Button()
        Me.Txt_Before_SenderYMD = New System.Windows.Forms.TextBox()
        Me.Lbl_Before_SenderYMD = New System.Windows.Forms.Label()
        Me.Btn_HelpList = New System.Windows.Forms.Button()
        Me.Txt_SenderAddress = New System.Windows.Forms.TextBox()
        Me.Lbl_SenderAddress = New System.Windows.Forms.Label()
        Me.Txt_Next_SenderYMD = New System.Windows.Forms.TextBox()
        Me.Lbl_Next_SenderYMD = New System.Windows.Forms.Label()
        Me.GB_SenderDay = New NSDCtrl.NSDGroupBox()
        Me.Chk_SenderDay02 = New System.Windows.Forms.CheckBox()
        Me.Chk_SenderDay01 = New System.Windows.Forms.CheckBox()
        Me.Lbl_SenderDay03 = New System.Windows.Forms.Label()
        Me.NUD_SenderDay01 = New System.Windows.Forms.NumericUpDown()
        Me.NUD_SenderDay03 = New System.Windows.Forms.NumericUpDown()
        Me.Lbl_SenderDay01 = New System.Windows.Forms.Label()
        Me.Chk_SenderDay03 = New System.Windows.Forms.CheckBox()
        Me.NUD_SenderDay02 = New System.Windows.Forms.NumericUpDown()
        Me.Lbl_SenderDay02 = New System.Windows.Forms.Label()
        Me.GB_Deadline = New NSDCtrl.NSDGroupBox()
        Me.P_Day02 = New System.Windows.Forms.Panel()
        Me.Lbl_Day02_Month = New System.Windows.Forms.Label()
        Me.Txt_Day02_Month = New System.Windows.Forms.TextBox()
        Me.Lbl_Day02_Day = New System.Windows.Forms.Label()
        Me.Txt_Day02_Day = New System.Windows.Forms.TextBox()
        Me.Cmb_Day02_Day = New System.Windows.Forms.ComboBox()
        Me.P_Day01 = New System.Windows.Forms.Panel()
        Me.Lbl_Day01 = New System.Windows.Forms.Label()
        Me.Txt_Day01 = New System.Windows.Forms.TextBox()
        Me.Cmb_DeadlineStyle = New System.Windows.Forms.ComboBox()
        Me.Txt_DeadlineStyle = New System.Windows.Forms.TextBox()
        Me.Lbl_DeadlineStyle = New System.Windows.Forms.Label()
        Me.Lbl_Text = New System.Windows.Forms.Label()
        Me.Txt_Text = New System.Windows.Forms.TextBox()
        Me.Lbl_Subject = New System.Windows.Forms.Label()
        Me.Lbl_EditKind = New System.Windows.Forms.Label()
        Me.Lbl_No = New System.Windows.Forms.Label()
        Me.Txt_Subject = New System.Windows.Forms.TextBox()
        Me.Txt_No = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Lbl_WriteCount = New System.Windows.Forms.Label()
        Me.GB_Search = New NSDCtrl.NSDGroupBox()
        Me.P_Search = New System.Windows.Forms.Panel()
        Me.P_NUD = New System.Windows.Forms.Panel()
        Me.NUD_DispData = New System.Windows.Forms.NumericUpDown()
        Me.Btn_FirstData = New System.Windows.Forms.Button()
        Me.Btn_NextData = New System.Windows.Forms.Button()
        Me.Btn_BeforeData = New System.Windows.Forms.Button()
        Me.Lbl_MaxDataCount = New System.Windows.Forms.Label()
        Me.Btn_LastData = New System.Windows.Forms.Button()
        Me.Txt_Search05 = New System.Windows.Forms.TextBox()
        Me.Txt_Search04 = New System.Windows.Forms.TextBox()
        Me.Txt_Search03 = New System.Windows.Forms.TextBox()
        Me.Txt_Search02 = New System.Windows.Forms.TextBox()
        Me.Cmb_SearchKeyName = New System.Windows.Forms.ComboBox()
        Me.Txt_Search01 = New System.Windows.Forms.TextBox()
        Me.P_KeyInfo = New System.Windows.Forms.Panel()
        Me.Txt_D_Year = New System.Windows.Forms.TextBox()
        Me.Txt_D_Month = New System.Windows.Forms.TextBox()
        Me.Txt_D_Day = New System.Windows.Forms.TextBox()
        Me.Chk_SenderDay04 = New System.Windows.Forms.CheckBox()
        Me.NUD_SenderDay04 = New System.Windows.Forms.NumericUpDown()
        Me.Txt_Next_SenderMonth = New System.Windows.Forms.TextBox()
        Me.Txt_Next_SenderDay = New System.Windows.Forms.TextBox()
        Me.Txt_SenderName = New System.Windows.Forms.TextBox()
        Me.Timer_AutoSearchKeyRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GB_Main.SuspendLayout()
        Me.GB_SenderDay.SuspendLayout()
        CType(Me.NUD_SenderDay01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_SenderDay03, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_SenderDay02, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB_Deadline.SuspendLayout()
        Me.P_Day02.SuspendLayout()
        Me.P_Day01.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GB_Search.SuspendLayout()
        Me.P_Search.SuspendLayout()
        Me.P_NUD.SuspendLayout()
        CType(Me.NUD_DispData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_SenderDay04, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'MenuStrip1
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_File, Me.TSMI_Visible, Me.TSMI_Tool, Me.TSMI_HELP})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(559, 26)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "ファイル(&F)"
        'TSMI_File
        Me.TSMI_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Write, Me.TSMI_New, Me.ToolStripSeparator3, Me.TSMI_Delete, Me.ToolStripSeparator1, Me.TSMI_End})
        Me.TSMI_File.Name = "TSMI_File"
        Me.TSMI_File.Size = New System.Drawing.Size(85, 22)
        Me.TSMI_File.Text = "ファイル(&F)"
        'TSMI_Write
        Me.TSMI_Write.Name = "TSMI_Write"
        Me.TSMI_Write.Size = New System.Drawing.Size(122, 22)
        Me.TSMI_Write.Text = "登録(&W)"
        'TSMI_New
        Me.TSMI_New.Name = "TSMI_New"
        Me.TSMI_New.Size = New System.Drawing.Size(122, 22)
        Me.TSMI_New.Text = "新規(&N)"
        'ToolStripSeparator3
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(119, 6)
        'TSMI_Delete
        Me.TSMI_Delete.Name = "TSMI_Delete"
        Me.TSMI_Delete.Size = New System.Drawing.Size(122, 22)
        Me.TSMI_Delete.Text = "削除(&D)"
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(119, 6)
        'TSMI_End
        Me.TSMI_End.Name = "TSMI_End"
        Me.TSMI_End.Size = New System.Drawing.Size(122, 22)
        Me.TSMI_End.Text = "終了(&X)"
        'TSMI_Visible
        Me.TSMI_Visible.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_InputTxtSize, Me.TSMI_DispColor, Me.ToolStripSeparator2, Me.TSMI_DispSize})
        Me.TSMI_Visible.Name = "TSMI_Visible"
        Me.TSMI_Visible.Size = New System.Drawing.Size(62, 22)
        Me.TSMI_Visible.Text = "表示(&V)"
        'TSMI_InputTxtSize
        Me.TSMI_InputTxtSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_InputTxtSize_01, Me.TSMI_InputTxtSize_02, Me.TSMI_InputTxtSize_03, Me.TSMI_InputTxtSize_04, Me.TSMI_InputTxtSize_05, Me.TSMI_InputTxtSize_06})
        Me.TSMI_InputTxtSize.Enabled = False
        Me.TSMI_InputTxtSize.Name = "TSMI_InputTxtSize"
        Me.TSMI_InputTxtSize.Size = New System.Drawing.Size(211, 22)
        Me.TSMI_InputTxtSize.Text = "入力テキストのサイズ(&I)"
        Me.TSMI_InputTxtSize.Visible = False
        'TSMI_InputTxtSize_01
        Me.TSMI_InputTxtSize_01.Name = "TSMI_InputTxtSize_01"
        Me.TSMI_InputTxtSize_01.Size = New System.Drawing.Size(119, 22)
        Me.TSMI_InputTxtSize_01.Text = "標準"
        'TSMI_InputTxtSize_02
        Me.TSMI_InputTxtSize_02.Name = "TSMI_InputTxtSize_02"
        Me.TSMI_InputTxtSize_02.Size = New System.Drawing.Size(119, 22)
        Me.TSMI_InputTxtSize_02.Text = "01Point"
        'TSMI_InputTxtSize_03
        Me.TSMI_InputTxtSize_03.Name = "TSMI_InputTxtSize_03"
        Me.TSMI_InputTxtSize_03.Size = New System.Drawing.Size(119, 22)
        Me.TSMI_InputTxtSize_03.Text = "02Point"
        'TSMI_InputTxtSize_04
        Me.TSMI_InputTxtSize_04.Name = "TSMI_InputTxtSize_04"
        Me.TSMI_InputTxtSize_04.Size = New System.Drawing.Size(119, 22)
        Me.TSMI_InputTxtSize_04.Text = "03Point"
        'TSMI_InputTxtSize_05
        Me.TSMI_InputTxtSize_05.Name = "TSMI_InputTxtSize_05"
        Me.TSMI_InputTxtSize_05.Size = New System.Drawing.Size(119, 22)
        Me.TSMI_InputTxtSize_05.Text = "04Point"
        'TSMI_InputTxtSize_06
        Me.TSMI_InputTxtSize_06.Name = "TSMI_InputTxtSize_06"
        Me.TSMI_InputTxtSize_06.Size = New System.Drawing.Size(119, 22)
        Me.TSMI_InputTxtSize_06.Text = "05Point"
        'TSMI_DispColor
        Me.TSMI_DispColor.Name = "TSMI_DispColor"
        Me.TSMI_DispColor.Size = New System.Drawing.Size(211, 22)
        Me.TSMI_DispColor.Text = "色の設定(&C)"
        'ToolStripSeparator2
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(208, 6)
        Me.ToolStripSeparator2.Visible = False
        'TSMI_DispSize
        Me.TSMI_DispSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Size_Normal, Me.TSMI_Size_Middle, Me.TSMI_Size_Large})
        Me.TSMI_DispSize.Enabled = False
        Me.TSMI_DispSize.Name = "TSMI_DispSize"
        Me.TSMI_DispSize.Size = New System.Drawing.Size(211, 22)
        Me.TSMI_DispSize.Text = "画面サイズ(&S)"
        Me.TSMI_DispSize.Visible = False
        'TSMI_Size_Normal
        Me.TSMI_Size_Normal.Name = "TSMI_Size_Normal"
        Me.TSMI_Size_Normal.Size = New System.Drawing.Size(100, 22)
        Me.TSMI_Size_Normal.Text = "標準"
        'TSMI_Size_Middle
        Me.TSMI_Size_Middle.Name = "TSMI_Size_Middle"
        Me.TSMI_Size_Middle.Size = New System.Drawing.Size(100, 22)
        Me.TSMI_Size_Middle.Text = "中"
        'TSMI_Size_Large
        Me.TSMI_Size_Large.Name = "TSMI_Size_Large"
        Me.TSMI_Size_Large.Size = New System.Drawing.Size(100, 22)
        Me.TSMI_Size_Large.Text = "大"
        'TSMI_Tool
        Me.TSMI_Tool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Account, Me.TSMI_EAddress, Me.TSMI_OpenLogFile, Me.TSMI_Option, Me.ToolStripSeparator5, Me.SearchKeyRefresh_TSMI, Me.ToolStripSeparator4, Me.TSMI_ChangeNo})
        Me.TSMI_Tool.Name = "TSMI_Tool"
        Me.TSMI_Tool.Size = New System.Drawing.Size(74, 22)
        Me.TSMI_Tool.Text = "ツール(&T)"
        'TSMI_Account
        Me.TSMI_Account.Name = "TSMI_Account"
        Me.TSMI_Account.Size = New System.Drawing.Size(250, 22)
        Me.TSMI_Account.Text = "電子メールアカウントの設定(&A)"
        'TSMI_EAddress
        Me.TSMI_EAddress.Enabled = False
        Me.TSMI_EAddress.Name = "TSMI_EAddress"
        Me.TSMI_EAddress.Size = New System.Drawing.Size(250, 22)
        Me.TSMI_EAddress.Text = "メールアドレス設定(&M)"
        Me.TSMI_EAddress.Visible = False
        'TSMI_OpenLogFile
        Me.TSMI_OpenLogFile.Name = "TSMI_OpenLogFile"
        Me.TSMI_OpenLogFile.Size = New System.Drawing.Size(250, 22)
        Me.TSMI_OpenLogFile.Text = "送信ログ表示(&L)"
        'TSMI_Option
        Me.TSMI_Option.Name = "TSMI_Option"
        Me.TSMI_Option.Size = New System.Drawing.Size(250, 22)
        Me.TSMI_Option.Text = "オプション(&O)"
        'ToolStripSeparator5
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(247, 6)
        'SearchKeyRefresh_TSMI
        Me.SearchKeyRefresh_TSMI.Name = "SearchKeyRefresh_TSMI"
        Me.SearchKeyRefresh_TSMI.Size = New System.Drawing.Size(250, 22)
        Me.SearchKeyRefresh_TSMI.Text = "検索キーの再構築(&S)"
        'ToolStripSeparator4
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(247, 6)
        'TSMI_ChangeNo
        Me.TSMI_ChangeNo.Name = "TSMI_ChangeNo"
        Me.TSMI_ChangeNo.Size = New System.Drawing.Size(250, 22)
        Me.TSMI_ChangeNo.Text = "№変更(&C)"
        'TSMI_HELP
        Me.TSMI_HELP.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_HELP_Contents, Me.ToolStripSeparator9, Me.TSMI_HELP_HP, Me.ToolStripSeparator8, Me.TSMI_HELP_Version})
        Me.TSMI_HELP.Name = "TSMI_HELP"
        Me.TSMI_HELP.Size = New System.Drawing.Size(75, 22)
        Me.TSMI_HELP.Text = "ヘルプ(&H)"
        'TSMI_HELP_Contents
        Me.TSMI_HELP_Contents.Name = "TSMI_HELP_Contents"
        Me.TSMI_HELP_Contents.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.TSMI_HELP_Contents.Size = New System.Drawing.Size(275, 22)
        Me.TSMI_HELP_Contents.Text = "ヘルプ(&H)"
        'ToolStripSeparator9
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(272, 6)
        'TSMI_HELP_HP
        Me.TSMI_HELP_HP.Image = CType(resources.GetObject("TSMI_HELP_HP.Image"), System.Drawing.Image)
        Me.TSMI_HELP_HP.ImageTransparentColor = System.Drawing.Color.Black
        Me.TSMI_HELP_HP.Name = "TSMI_HELP_HP"
        Me.TSMI_HELP_HP.Size = New System.Drawing.Size(275, 22)
        Me.TSMI_HELP_HP.Text = "サンプル社のホームページ(&N)"
        'ToolStripSeparator8
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(272, 6)
        'TSMI_HELP_Version
        Me.TSMI_HELP_Version.Name = "TSMI_HELP_Version"
        Me.TSMI_HELP_Version.Size = New System.Drawing.Size(275, 22)
        Me.TSMI_HELP_Version.Text = "バージョン情報(&A)..."
        'StatusStrip1
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 482)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(559, 23)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 16
        Me.StatusStrip1.Text = "StatusStrip1"
        'ToolStripStatusLabel1
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(136, 18)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        'ToolStripStatusLabel2
        Me.ToolStripStatusLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripStatusLabel2.ForeColor = System.Drawing.Color.Blue
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(136, 18)
        Me.ToolStripStatusLabel2.Text = "ToolStripStatusLabel2"
        'ImageList1
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        'Btn_Day01_Help
        Me.Btn_Day01_Help.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Day01_Help.Location = New System.Drawing.Point(117, 1)
        Me.Btn_Day01_Help.Name = "Btn_Day01_Help"
        Me.Btn_Day01_Help.Size = New System.Drawing.Size(17, 18)
        Me.Btn_Day01_Help.TabIndex = 2
        Me.Btn_Day01_Help.TabStop = False
        Me.Btn_Day01_Help.UseVisualStyleBackColor = True
        'Txt_Memo
        Me.Txt_Memo.Enabled = False
        Me.Txt_Memo.Location = New System.Drawing.Point(693, 300)
        Me.Txt_Memo.Multiline = True
        Me.Txt_Memo.Name = "Txt_Memo"
        Me.Txt_Memo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Txt_Memo.Size = New System.Drawing.Size(70, 53)
        Me.Txt_Memo.TabIndex = 28
        Me.Txt_Memo.Visible = False
        Me.Txt_Memo.WordWrap = False
        'Lbl_UseKind
        Me.Lbl_UseKind.AutoSize = True
        Me.Lbl_UseKind.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_UseKind.Location = New System.Drawing.Point(279, 27)
        Me.Lbl_UseKind.Name = "Lbl_UseKind"
        Me.Lbl_UseKind.Size = New System.Drawing.Size(35, 12)
        Me.Lbl_UseKind.TabIndex = 2
        Me.Lbl_UseKind.Text = "状態："
        'Txt_UseKind
        Me.Txt_UseKind.Enabled = False
        Me.Txt_UseKind.Location = New System.Drawing.Point(338, 3)
        Me.Txt_UseKind.Name = "Txt_UseKind"
        Me.Txt_UseKind.Size = New System.Drawing.Size(23, 19)
        Me.Txt_UseKind.TabIndex = 31
        Me.Txt_UseKind.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_UseKind.Visible = False
        'Btn_Memo
        Me.Btn_Memo.Enabled = False
        Me.Btn_Memo.ForeColor = System.Drawing.Color.Black
        Me.Btn_Memo.Location = New System.Drawing.Point(778, 334)
        Me.Btn_Memo.Name = "Btn_Memo"
        Me.Btn_Memo.Size = New System.Drawing.Size(64, 19)
        Me.Btn_Memo.TabIndex = 29
        Me.Btn_Memo.Text = "Memo"
        Me.Btn_Memo.UseVisualStyleBackColor = True
        Me.Btn_Memo.Visible = False
        'Cmb_UseKind
        Me.Cmb_UseKind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_UseKind.FormattingEnabled = True
        Me.Cmb_UseKind.Location = New System.Drawing.Point(320, 23)
        Me.Cmb_UseKind.Name = "Cmb_UseKind"
        Me.Cmb_UseKind.Size = New System.Drawing.Size(78, 20)
        Me.Cmb_UseKind.TabIndex = 3
        'Lbl_LastWriteDay
        Me.Lbl_LastWriteDay.AutoSize = True
        Me.Lbl_LastWriteDay.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_LastWriteDay.Location = New System.Drawing.Point(11, 376)
        Me.Lbl_LastWriteDay.Name = "Lbl_LastWriteDay"
        Me.Lbl_LastWriteDay.Size = New System.Drawing.Size(47, 12)
        Me.Lbl_LastWriteDay.TabIndex = 20
        Me.Lbl_LastWriteDay.Text = "更新日："
        'Lbl_Memo
        Me.Lbl_Memo.AutoSize = True
        Me.Lbl_Memo.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Memo.Enabled = False
        Me.Lbl_Memo.Location = New System.Drawing.Point(634, 341)
        Me.Lbl_Memo.Name = "Lbl_Memo"
        Me.Lbl_Memo.Size = New System.Drawing.Size(45, 12)
        Me.Lbl_Memo.TabIndex = 27
        Me.Lbl_Memo.Text = "メモ(&M)："
        Me.Lbl_Memo.Visible = False
        'Txt_LastWriteDay
        Me.Txt_LastWriteDay.Enabled = False
        Me.Txt_LastWriteDay.Location = New System.Drawing.Point(184, 371)
        Me.Txt_LastWriteDay.Name = "Txt_LastWriteDay"
        Me.Txt_LastWriteDay.Size = New System.Drawing.Size(74, 19)
        Me.Txt_LastWriteDay.TabIndex = 22
        Me.Txt_LastWriteDay.Visible = False
        'GB_Main
        Me.GB_Main.Border3D = False
        Me.GB_Main.Border3DStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.GB_Main.BorderColor = System.Drawing.Color.White
        Me.GB_Main.BorderFourSides = NSDCtrl.NSDGroupBox.NSDGroupBox_BorderFourSides.Left_Top_Right_Bottom
        Me.GB_Main.BorderStyle = System.Windows.Forms.ButtonBorderStyle.Solid
        Me.GB_Main.BorderWidth = 1
        Me.GB_Main.Controls.Add(Me.Btn_LineColor)
        Me.GB_Main.Controls.Add(Me.Lbl_ListColor)
        Me.GB_Main.Controls.Add(Me.Lbl_Text_Help_Msg)
        Me.GB_Main.Controls.Add(Me.Lbl_LastWriteDay_Value)
        Me.GB_Main.Controls.Add(Me.Lbl_Before_SenderYMD_Value)
        Me.GB_Main.Controls.Add(Me.Lbl_Next_SenderYMD_Value)
        Me.GB_Main.Controls.Add(Me.Btn_SenderAddress_Help)
        Me.GB_Main.Controls.Add(Me.Btn_Text)
        Me.GB_Main.Controls.Add(Me.Txt_Before_SenderYMD)
        Me.GB_Main.Controls.Add(Me.Lbl_Before_SenderYMD)
        Me.GB_Main.Controls.Add(Me.Btn_HelpList)
        Me.GB_Main.Controls.Add(Me.Txt_SenderAddress)
        Me.GB_Main.Controls.Add(Me.Lbl_SenderAddress)
        Me.GB_Main.Controls.Add(Me.Txt_Next_SenderYMD)
        Me.GB_Main.Controls.Add(Me.Lbl_Next_SenderYMD)
        Me.GB_Main.Controls.Add(Me.GB_SenderDay)
        Me.GB_Main.Controls.Add(Me.GB_Deadline)
        Me.GB_Main.Controls.Add(Me.Lbl_Text)
        Me.GB_Main.Controls.Add(Me.Txt_Text)
        Me.GB_Main.Controls.Add(Me.Lbl_UseKind)
        Me.GB_Main.Controls.Add(Me.Txt_UseKind)
        Me.GB_Main.Controls.Add(Me.Cmb_UseKind)
        Me.GB_Main.Controls.Add(Me.Lbl_LastWriteDay)
        Me.GB_Main.Controls.Add(Me.Txt_LastWriteDay)
        Me.GB_Main.Controls.Add(Me.Lbl_Subject)
        Me.GB_Main.Controls.Add(Me.Lbl_EditKind)
        Me.GB_Main.Controls.Add(Me.Lbl_No)
        Me.GB_Main.Controls.Add(Me.Txt_Subject)
        Me.GB_Main.Controls.Add(Me.Txt_No)
        Me.GB_Main.GBBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GB_Main.Location = New System.Drawing.Point(5, 32)
        Me.GB_Main.Name = "GB_Main"
        Me.GB_Main.Size = New System.Drawing.Size(548, 400)
        Me.GB_Main.TabIndex = 0
        Me.GB_Main.TabStop = False
        Me.GB_Main.TextBackStyle = NSDCtrl.NSDGroupBox.NSDGroupBox_TextBackStyle.NO_Header
        'Btn_LineColor
        Me.Btn_LineColor.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Btn_LineColor.Location = New System.Drawing.Point(482, 23)
        Me.Btn_LineColor.Name = "Btn_LineColor"
        Me.Btn_LineColor.Size = New System.Drawing.Size(51, 20)
        Me.Btn_LineColor.TabIndex = 81
        Me.Btn_LineColor.UseVisualStyleBackColor = True
        'Lbl_ListColor
        Me.Lbl_ListColor.AutoSize = True
        Me.Lbl_ListColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_ListColor.Location = New System.Drawing.Point(453, 27)
        Me.Lbl_ListColor.Name = "Lbl_ListColor"
        Me.Lbl_ListColor.Size = New System.Drawing.Size(23, 12)
        Me.Lbl_ListColor.TabIndex = 33
        Me.Lbl_ListColor.Text = "色："
        'Lbl_Text_Help_Msg
        Me.Lbl_Text_Help_Msg.AutoSize = True
        Me.Lbl_Text_Help_Msg.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Text_Help_Msg.Location = New System.Drawing.Point(128, 174)
        Me.Lbl_Text_Help_Msg.Name = "Lbl_Text_Help_Msg"
        Me.Lbl_Text_Help_Msg.Size = New System.Drawing.Size(143, 12)
        Me.Lbl_Text_Help_Msg.TabIndex = 32
        Me.Lbl_Text_Help_Msg.Text = "(改行入力：<Ctrl>+<Enter>)"
        'Lbl_LastWriteDay_Value
        Me.Lbl_LastWriteDay_Value.AutoSize = True
        Me.Lbl_LastWriteDay_Value.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_LastWriteDay_Value.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_LastWriteDay_Value.Location = New System.Drawing.Point(128, 376)
        Me.Lbl_LastWriteDay_Value.Name = "Lbl_LastWriteDay_Value"
        Me.Lbl_LastWriteDay_Value.Size = New System.Drawing.Size(38, 12)
        Me.Lbl_LastWriteDay_Value.TabIndex = 21
        Me.Lbl_LastWriteDay_Value.Text = "Label1"
        'Lbl_Before_SenderYMD_Value
        Me.Lbl_Before_SenderYMD_Value.AutoSize = True
        Me.Lbl_Before_SenderYMD_Value.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Before_SenderYMD_Value.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Before_SenderYMD_Value.Location = New System.Drawing.Point(128, 352)
        Me.Lbl_Before_SenderYMD_Value.Name = "Lbl_Before_SenderYMD_Value"
        Me.Lbl_Before_SenderYMD_Value.Size = New System.Drawing.Size(38, 12)
        Me.Lbl_Before_SenderYMD_Value.TabIndex = 18
        Me.Lbl_Before_SenderYMD_Value.Text = "Label1"
        'Lbl_Next_SenderYMD_Value
        Me.Lbl_Next_SenderYMD_Value.AutoSize = True
        Me.Lbl_Next_SenderYMD_Value.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Next_SenderYMD_Value.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_Next_SenderYMD_Value.Location = New System.Drawing.Point(128, 328)
        Me.Lbl_Next_SenderYMD_Value.Name = "Lbl_Next_SenderYMD_Value"
        Me.Lbl_Next_SenderYMD_Value.Size = New System.Drawing.Size(38, 12)
        Me.Lbl_Next_SenderYMD_Value.TabIndex = 15
        Me.Lbl_Next_SenderYMD_Value.Text = "Label1"
        'Btn_SenderAddress_Help
        Me.Btn_SenderAddress_Help.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_SenderAddress_Help.Location = New System.Drawing.Point(482, 48)
        Me.Btn_SenderAddress_Help.Name = "Btn_SenderAddress_Help"
        Me.Btn_SenderAddress_Help.Size = New System.Drawing.Size(52, 19)
        Me.Btn_SenderAddress_Help.TabIndex = 6
        Me.Btn_SenderAddress_Help.TabStop = False
        Me.Btn_SenderAddress_Help.Text = "アドレス"
        Me.Btn_SenderAddress_Help.UseVisualStyleBackColor = True
        'Btn_Text
        Me.Btn_Text.ForeColor = System.Drawing.Color.Black
        Me.Btn_Text.Location = New System.Drawing.Point(482, 98)
        Me.Btn_Text.Name = "Btn_Text"
        Me.Btn_Text.Size = New System.Drawing.Size(51, 19)
        Me.Btn_Text.TabIndex = 11
        Me.Btn_Text.Text = "編集"
        Me.Btn_Text.UseVisualStyleBackColor = True
        'Txt_Before_SenderYMD
        Me.Txt_Before_SenderYMD.Enabled = False
        Me.Txt_Before_SenderYMD.Location = New System.Drawing.Point(184, 346)
        Me.Txt_Before_SenderYMD.Name = "Txt_Before_SenderYMD"
        Me.Txt_Before_SenderYMD.Size = New System.Drawing.Size(107, 19)
        Me.Txt_Before_SenderYMD.TabIndex = 19
        Me.Txt_Before_SenderYMD.Visible = False
        'Lbl_Before_SenderYMD
        Me.Lbl_Before_SenderYMD.AutoSize = True
        Me.Lbl_Before_SenderYMD.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Before_SenderYMD.Location = New System.Drawing.Point(11, 352)
        Me.Lbl_Before_SenderYMD.Name = "Lbl_Before_SenderYMD"
        Me.Lbl_Before_SenderYMD.Size = New System.Drawing.Size(95, 12)
        Me.Lbl_Before_SenderYMD.TabIndex = 17
        Me.Lbl_Before_SenderYMD.Text = "前回送信年月日："
        'Btn_HelpList
        Me.Btn_HelpList.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_HelpList.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_HelpList.Location = New System.Drawing.Point(208, 25)
        Me.Btn_HelpList.Name = "Btn_HelpList"
        Me.Btn_HelpList.Size = New System.Drawing.Size(17, 18)
        Me.Btn_HelpList.TabIndex = 2
        Me.Btn_HelpList.TabStop = False
        Me.Btn_HelpList.UseVisualStyleBackColor = False
        'Txt_SenderAddress
        Me.Txt_SenderAddress.Location = New System.Drawing.Point(128, 48)
        Me.Txt_SenderAddress.Name = "Txt_SenderAddress"
        Me.Txt_SenderAddress.Size = New System.Drawing.Size(348, 19)
        Me.Txt_SenderAddress.TabIndex = 5
        'Lbl_SenderAddress
        Me.Lbl_SenderAddress.AutoSize = True
        Me.Lbl_SenderAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_SenderAddress.Location = New System.Drawing.Point(11, 51)
        Me.Lbl_SenderAddress.Name = "Lbl_SenderAddress"
        Me.Lbl_SenderAddress.Size = New System.Drawing.Size(63, 12)
        Me.Lbl_SenderAddress.TabIndex = 4
        Me.Lbl_SenderAddress.Text = "送信先(&D)："
        'Txt_Next_SenderYMD
        Me.Txt_Next_SenderYMD.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Txt_Next_SenderYMD.Enabled = False
        Me.Txt_Next_SenderYMD.Location = New System.Drawing.Point(184, 328)
        Me.Txt_Next_SenderYMD.Name = "Txt_Next_SenderYMD"
        Me.Txt_Next_SenderYMD.Size = New System.Drawing.Size(74, 12)
        Me.Txt_Next_SenderYMD.TabIndex = 16
        Me.Txt_Next_SenderYMD.Visible = False
        'Lbl_Next_SenderYMD
        Me.Lbl_Next_SenderYMD.AutoSize = True
        Me.Lbl_Next_SenderYMD.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Next_SenderYMD.Location = New System.Drawing.Point(11, 328)
        Me.Lbl_Next_SenderYMD.Name = "Lbl_Next_SenderYMD"
        Me.Lbl_Next_SenderYMD.Size = New System.Drawing.Size(95, 12)
        Me.Lbl_Next_SenderYMD.TabIndex = 14
        Me.Lbl_Next_SenderYMD.Text = "次回送信年月日："
        'GB_SenderDay
        Me.GB_SenderDay.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GB_SenderDay.Border3D = False
        Me.GB_SenderDay.Border3DStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.GB_SenderDay.BorderColor = System.Drawing.Color.White
        Me.GB_SenderDay.BorderFourSides = NSDCtrl.NSDGroupBox.NSDGroupBox_BorderFourSides.Left_Top_Right_Bottom
        Me.GB_SenderDay.BorderStyle = System.Windows.Forms.ButtonBorderStyle.Solid
        Me.GB_SenderDay.BorderWidth = 1
        Me.GB_SenderDay.Controls.Add(Me.Chk_SenderDay02)
        Me.GB_SenderDay.Controls.Add(Me.Chk_SenderDay01)
        Me.GB_SenderDay.Controls.Add(Me.Lbl_SenderDay03)
        Me.GB_SenderDay.Controls.Add(Me.NUD_SenderDay01)
        Me.GB_SenderDay.Controls.Add(Me.NUD_SenderDay03)
        Me.GB_SenderDay.Controls.Add(Me.Lbl_SenderDay01)
        Me.GB_SenderDay.Controls.Add(Me.Chk_SenderDay03)
        Me.GB_SenderDay.Controls.Add(Me.NUD_SenderDay02)
        Me.GB_SenderDay.Controls.Add(Me.Lbl_SenderDay02)
        Me.GB_SenderDay.GBBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GB_SenderDay.Location = New System.Drawing.Point(11, 274)
        Me.GB_SenderDay.Name = "GB_SenderDay"
        Me.GB_SenderDay.Size = New System.Drawing.Size(526, 45)
        Me.GB_SenderDay.TabIndex = 13
        Me.GB_SenderDay.TabStop = False
        Me.GB_SenderDay.Text = "送信設定"
        Me.GB_SenderDay.TextBackStyle = NSDCtrl.NSDGroupBox.NSDGroupBox_TextBackStyle.NO_Header
        'Chk_SenderDay02
        Me.Chk_SenderDay02.AutoSize = True
        Me.Chk_SenderDay02.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Chk_SenderDay02.Location = New System.Drawing.Point(249, 19)
        Me.Chk_SenderDay02.Name = "Chk_SenderDay02"
        Me.Chk_SenderDay02.Size = New System.Drawing.Size(15, 14)
        Me.Chk_SenderDay02.TabIndex = 3
        Me.Chk_SenderDay02.UseVisualStyleBackColor = False
        'Chk_SenderDay01
        Me.Chk_SenderDay01.AutoSize = True
        Me.Chk_SenderDay01.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Chk_SenderDay01.Location = New System.Drawing.Point(117, 19)
        Me.Chk_SenderDay01.Name = "Chk_SenderDay01"
        Me.Chk_SenderDay01.Size = New System.Drawing.Size(15, 14)
        Me.Chk_SenderDay01.TabIndex = 0
        Me.Chk_SenderDay01.UseVisualStyleBackColor = False
        'Lbl_SenderDay03
        Me.Lbl_SenderDay03.AutoSize = True
        Me.Lbl_SenderDay03.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_SenderDay03.Location = New System.Drawing.Point(453, 21)
        Me.Lbl_SenderDay03.Name = "Lbl_SenderDay03"
        Me.Lbl_SenderDay03.Size = New System.Drawing.Size(29, 12)
        Me.Lbl_SenderDay03.TabIndex = 8
        Me.Lbl_SenderDay03.Text = "日前"
        'NUD_SenderDay01
        Me.NUD_SenderDay01.Location = New System.Drawing.Point(135, 17)
        Me.NUD_SenderDay01.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NUD_SenderDay01.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUD_SenderDay01.Name = "NUD_SenderDay01"
        Me.NUD_SenderDay01.Size = New System.Drawing.Size(48, 19)
        Me.NUD_SenderDay01.TabIndex = 1
        Me.NUD_SenderDay01.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NUD_SenderDay01.Value = New Decimal(New Integer() {500, 0, 0, 0})
        'NUD_SenderDay03
        Me.NUD_SenderDay03.Location = New System.Drawing.Point(399, 17)
        Me.NUD_SenderDay03.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NUD_SenderDay03.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUD_SenderDay03.Name = "NUD_SenderDay03"
        Me.NUD_SenderDay03.Size = New System.Drawing.Size(48, 19)
        Me.NUD_SenderDay03.TabIndex = 7
        Me.NUD_SenderDay03.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NUD_SenderDay03.Value = New Decimal(New Integer() {500, 0, 0, 0})
        'Lbl_SenderDay01
        Me.Lbl_SenderDay01.AutoSize = True
        Me.Lbl_SenderDay01.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_SenderDay01.Location = New System.Drawing.Point(189, 21)
        Me.Lbl_SenderDay01.Name = "Lbl_SenderDay01"
        Me.Lbl_SenderDay01.Size = New System.Drawing.Size(29, 12)
        Me.Lbl_SenderDay01.TabIndex = 2
        Me.Lbl_SenderDay01.Text = "日前"
        'Chk_SenderDay03
        Me.Chk_SenderDay03.AutoSize = True
        Me.Chk_SenderDay03.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Chk_SenderDay03.Location = New System.Drawing.Point(381, 19)
        Me.Chk_SenderDay03.Name = "Chk_SenderDay03"
        Me.Chk_SenderDay03.Size = New System.Drawing.Size(15, 14)
        Me.Chk_SenderDay03.TabIndex = 6
        Me.Chk_SenderDay03.UseVisualStyleBackColor = False
        'NUD_SenderDay02
        Me.NUD_SenderDay02.Location = New System.Drawing.Point(267, 17)
        Me.NUD_SenderDay02.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NUD_SenderDay02.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUD_SenderDay02.Name = "NUD_SenderDay02"
        Me.NUD_SenderDay02.Size = New System.Drawing.Size(48, 19)
        Me.NUD_SenderDay02.TabIndex = 4
        Me.NUD_SenderDay02.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NUD_SenderDay02.Value = New Decimal(New Integer() {500, 0, 0, 0})
        'Lbl_SenderDay02
        Me.Lbl_SenderDay02.AutoSize = True
        Me.Lbl_SenderDay02.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_SenderDay02.Location = New System.Drawing.Point(321, 21)
        Me.Lbl_SenderDay02.Name = "Lbl_SenderDay02"
        Me.Lbl_SenderDay02.Size = New System.Drawing.Size(29, 12)
        Me.Lbl_SenderDay02.TabIndex = 5
        Me.Lbl_SenderDay02.Text = "日前"
        'GB_Deadline
        Me.GB_Deadline.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GB_Deadline.Border3D = False
        Me.GB_Deadline.Border3DStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.GB_Deadline.BorderColor = System.Drawing.Color.White
        Me.GB_Deadline.BorderFourSides = NSDCtrl.NSDGroupBox.NSDGroupBox_BorderFourSides.Left_Top_Right_Bottom
        Me.GB_Deadline.BorderStyle = System.Windows.Forms.ButtonBorderStyle.Solid
        Me.GB_Deadline.BorderWidth = 1
        Me.GB_Deadline.Controls.Add(Me.P_Day02)
        Me.GB_Deadline.Controls.Add(Me.P_Day01)
        Me.GB_Deadline.Controls.Add(Me.Cmb_DeadlineStyle)
        Me.GB_Deadline.Controls.Add(Me.Txt_DeadlineStyle)
        Me.GB_Deadline.Controls.Add(Me.Lbl_DeadlineStyle)
        Me.GB_Deadline.GBBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GB_Deadline.Location = New System.Drawing.Point(11, 193)
        Me.GB_Deadline.Name = "GB_Deadline"
        Me.GB_Deadline.Size = New System.Drawing.Size(526, 75)
        Me.GB_Deadline.TabIndex = 12
        Me.GB_Deadline.TabStop = False
        Me.GB_Deadline.Text = "期日設定"
        Me.GB_Deadline.TextBackStyle = NSDCtrl.NSDGroupBox.NSDGroupBox_TextBackStyle.NO_Header
        'P_Day02
        Me.P_Day02.Controls.Add(Me.Lbl_Day02_Month)
        Me.P_Day02.Controls.Add(Me.Txt_Day02_Month)
        Me.P_Day02.Controls.Add(Me.Lbl_Day02_Day)
        Me.P_Day02.Controls.Add(Me.Txt_Day02_Day)
        Me.P_Day02.Controls.Add(Me.Cmb_Day02_Day)
        Me.P_Day02.Location = New System.Drawing.Point(318, 46)
        Me.P_Day02.Margin = New System.Windows.Forms.Padding(0)
        Me.P_Day02.Name = "P_Day02"
        Me.P_Day02.Size = New System.Drawing.Size(234, 20)
        Me.P_Day02.TabIndex = 69
        'Lbl_Day02_Month
        Me.Lbl_Day02_Month.AutoSize = True
        Me.Lbl_Day02_Month.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Day02_Month.Location = New System.Drawing.Point(32, 4)
        Me.Lbl_Day02_Month.Name = "Lbl_Day02_Month"
        Me.Lbl_Day02_Month.Size = New System.Drawing.Size(17, 12)
        Me.Lbl_Day02_Month.TabIndex = 2
        Me.Lbl_Day02_Month.Text = "月"
        'Txt_Day02_Month
        Me.Txt_Day02_Month.Location = New System.Drawing.Point(3, 0)
        Me.Txt_Day02_Month.Name = "Txt_Day02_Month"
        Me.Txt_Day02_Month.Size = New System.Drawing.Size(23, 19)
        Me.Txt_Day02_Month.TabIndex = 1
        Me.Txt_Day02_Month.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Lbl_Day02_Day
        Me.Lbl_Day02_Day.AutoSize = True
        Me.Lbl_Day02_Day.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Day02_Day.Location = New System.Drawing.Point(84, 4)
        Me.Lbl_Day02_Day.Name = "Lbl_Day02_Day"
        Me.Lbl_Day02_Day.Size = New System.Drawing.Size(17, 12)
        Me.Lbl_Day02_Day.TabIndex = 4
        Me.Lbl_Day02_Day.Text = "日"
        'Txt_Day02_Day
        Me.Txt_Day02_Day.Location = New System.Drawing.Point(59, 0)
        Me.Txt_Day02_Day.Name = "Txt_Day02_Day"
        Me.Txt_Day02_Day.Size = New System.Drawing.Size(23, 19)
        Me.Txt_Day02_Day.TabIndex = 3
        Me.Txt_Day02_Day.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Cmb_Day02_Day
        Me.Cmb_Day02_Day.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Day02_Day.Enabled = False
        Me.Cmb_Day02_Day.FormattingEnabled = True
        Me.Cmb_Day02_Day.Location = New System.Drawing.Point(120, 0)
        Me.Cmb_Day02_Day.Name = "Cmb_Day02_Day"
        Me.Cmb_Day02_Day.Size = New System.Drawing.Size(78, 20)
        Me.Cmb_Day02_Day.TabIndex = 0
        Me.Cmb_Day02_Day.Visible = False
        'P_Day01
        Me.P_Day01.Controls.Add(Me.Lbl_Day01)
        Me.P_Day01.Controls.Add(Me.Txt_Day01)
        Me.P_Day01.Controls.Add(Me.Btn_Day01_Help)
        Me.P_Day01.Location = New System.Drawing.Point(114, 46)
        Me.P_Day01.Margin = New System.Windows.Forms.Padding(0)
        Me.P_Day01.Name = "P_Day01"
        Me.P_Day01.Size = New System.Drawing.Size(190, 20)
        Me.P_Day01.TabIndex = 3
        'Lbl_Day01
        Me.Lbl_Day01.AutoSize = True
        Me.Lbl_Day01.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Day01.Location = New System.Drawing.Point(0, 5)
        Me.Lbl_Day01.Name = "Lbl_Day01"
        Me.Lbl_Day01.Size = New System.Drawing.Size(35, 12)
        Me.Lbl_Day01.TabIndex = 0
        Me.Lbl_Day01.Text = "日付："
        'Txt_Day01
        Me.Txt_Day01.Location = New System.Drawing.Point(41, 0)
        Me.Txt_Day01.Name = "Txt_Day01"
        Me.Txt_Day01.Size = New System.Drawing.Size(74, 19)
        Me.Txt_Day01.TabIndex = 1
        'Cmb_DeadlineStyle
        Me.Cmb_DeadlineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_DeadlineStyle.FormattingEnabled = True
        Me.Cmb_DeadlineStyle.Location = New System.Drawing.Point(117, 18)
        Me.Cmb_DeadlineStyle.Name = "Cmb_DeadlineStyle"
        Me.Cmb_DeadlineStyle.Size = New System.Drawing.Size(141, 20)
        Me.Cmb_DeadlineStyle.TabIndex = 1
        'Txt_DeadlineStyle
        Me.Txt_DeadlineStyle.Enabled = False
        Me.Txt_DeadlineStyle.Location = New System.Drawing.Point(266, 18)
        Me.Txt_DeadlineStyle.Name = "Txt_DeadlineStyle"
        Me.Txt_DeadlineStyle.Size = New System.Drawing.Size(21, 19)
        Me.Txt_DeadlineStyle.TabIndex = 2
        Me.Txt_DeadlineStyle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_DeadlineStyle.Visible = False
        'Lbl_DeadlineStyle
        Me.Lbl_DeadlineStyle.AutoSize = True
        Me.Lbl_DeadlineStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_DeadlineStyle.Location = New System.Drawing.Point(9, 21)
        Me.Lbl_DeadlineStyle.Name = "Lbl_DeadlineStyle"
        Me.Lbl_DeadlineStyle.Size = New System.Drawing.Size(50, 12)
        Me.Lbl_DeadlineStyle.TabIndex = 0
        Me.Lbl_DeadlineStyle.Text = "種類(&K)："
        'Lbl_Text
        Me.Lbl_Text.AutoSize = True
        Me.Lbl_Text.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Text.Location = New System.Drawing.Point(11, 101)
        Me.Lbl_Text.Name = "Lbl_Text"
        Me.Lbl_Text.Size = New System.Drawing.Size(51, 12)
        Me.Lbl_Text.TabIndex = 9
        Me.Lbl_Text.Text = "本文(&C)："
        'Txt_Text
        Me.Txt_Text.Location = New System.Drawing.Point(128, 98)
        Me.Txt_Text.Multiline = True
        Me.Txt_Text.Name = "Txt_Text"
        Me.Txt_Text.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Txt_Text.Size = New System.Drawing.Size(348, 73)
        Me.Txt_Text.TabIndex = 10
        'Lbl_Subject
        Me.Lbl_Subject.AutoSize = True
        Me.Lbl_Subject.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_Subject.Location = New System.Drawing.Point(11, 76)
        Me.Lbl_Subject.Name = "Lbl_Subject"
        Me.Lbl_Subject.Size = New System.Drawing.Size(50, 12)
        Me.Lbl_Subject.TabIndex = 7
        Me.Lbl_Subject.Text = "件名(&S)："
        'Lbl_EditKind
        Me.Lbl_EditKind.AutoSize = True
        Me.Lbl_EditKind.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_EditKind.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_EditKind.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_EditKind.ForeColor = System.Drawing.Color.Blue
        Me.Lbl_EditKind.Location = New System.Drawing.Point(8, 3)
        Me.Lbl_EditKind.Name = "Lbl_EditKind"
        Me.Lbl_EditKind.Size = New System.Drawing.Size(56, 17)
        Me.Lbl_EditKind.TabIndex = 0
        Me.Lbl_EditKind.Text = "Label1"
        Me.Lbl_EditKind.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        ' GDI+ text: under Mono the GDI text path draws no bold Japanese (新規/編集)
        Me.Lbl_EditKind.UseCompatibleTextRendering = True
        'Lbl_No
        Me.Lbl_No.AutoSize = True
        Me.Lbl_No.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Lbl_No.Location = New System.Drawing.Point(11, 27)
        Me.Lbl_No.Name = "Lbl_No"
        Me.Lbl_No.Size = New System.Drawing.Size(94, 12)
        Me.Lbl_No.TabIndex = 0
        Me.Lbl_No.Text = "スケジュール№(&P)："
        'Txt_Subject
        Me.Txt_Subject.Location = New System.Drawing.Point(128, 73)
        Me.Txt_Subject.Name = "Txt_Subject"
        Me.Txt_Subject.Size = New System.Drawing.Size(348, 19)
        Me.Txt_Subject.TabIndex = 8
        'Txt_No
        Me.Txt_No.Location = New System.Drawing.Point(128, 24)
        Me.Txt_No.Name = "Txt_No"
        Me.Txt_No.Size = New System.Drawing.Size(74, 19)
        Me.Txt_No.TabIndex = 1
        'Panel1
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.Lbl_WriteCount)
        Me.Panel1.Enabled = False
        Me.Panel1.Location = New System.Drawing.Point(636, 120)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(554, 25)
        Me.Panel1.TabIndex = 20
        Me.Panel1.Visible = False
        'Lbl_WriteCount
        Me.Lbl_WriteCount.AutoSize = True
        Me.Lbl_WriteCount.Location = New System.Drawing.Point(10, 6)
        Me.Lbl_WriteCount.Name = "Lbl_WriteCount"
        Me.Lbl_WriteCount.Size = New System.Drawing.Size(67, 12)
        Me.Lbl_WriteCount.TabIndex = 0
        Me.Lbl_WriteCount.Text = "登録数(n件)"
        'GB_Search
        Me.GB_Search.Border3D = False
        Me.GB_Search.Border3DStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.GB_Search.BorderColor = System.Drawing.Color.White
        Me.GB_Search.BorderFourSides = NSDCtrl.NSDGroupBox.NSDGroupBox_BorderFourSides.Left_Top_Right_Bottom
        Me.GB_Search.BorderStyle = System.Windows.Forms.ButtonBorderStyle.Solid
        Me.GB_Search.BorderWidth = 1
        Me.GB_Search.Controls.Add(Me.P_Search)
        Me.GB_Search.Controls.Add(Me.Txt_Search05)
        Me.GB_Search.Controls.Add(Me.Txt_Search04)
        Me.GB_Search.Controls.Add(Me.Txt_Search03)
        Me.GB_Search.Controls.Add(Me.Txt_Search02)
        Me.GB_Search.Controls.Add(Me.Cmb_SearchKeyName)
        Me.GB_Search.Controls.Add(Me.Txt_Search01)
        Me.GB_Search.Enabled = False
        Me.GB_Search.GBBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GB_Search.Location = New System.Drawing.Point(636, 47)
        Me.GB_Search.Name = "GB_Search"
        Me.GB_Search.Size = New System.Drawing.Size(548, 45)
        Me.GB_Search.TabIndex = 1
        Me.GB_Search.TabStop = False
        Me.GB_Search.TextBackStyle = NSDCtrl.NSDGroupBox.NSDGroupBox_TextBackStyle.NO_Header
        Me.GB_Search.Visible = False
        'P_Search
        Me.P_Search.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.P_Search.Controls.Add(Me.P_NUD)
        Me.P_Search.Controls.Add(Me.Btn_FirstData)
        Me.P_Search.Controls.Add(Me.Btn_NextData)
        Me.P_Search.Controls.Add(Me.Btn_BeforeData)
        Me.P_Search.Controls.Add(Me.Lbl_MaxDataCount)
        Me.P_Search.Controls.Add(Me.Btn_LastData)
        Me.P_Search.Enabled = False
        Me.P_Search.Location = New System.Drawing.Point(600, 37)
        Me.P_Search.Name = "P_Search"
        Me.P_Search.Size = New System.Drawing.Size(392, 20)
        Me.P_Search.TabIndex = 3
        Me.P_Search.Visible = False
        'P_NUD
        Me.P_NUD.Controls.Add(Me.NUD_DispData)
        Me.P_NUD.Location = New System.Drawing.Point(120, 1)
        Me.P_NUD.Name = "P_NUD"
        Me.P_NUD.Size = New System.Drawing.Size(78, 20)
        Me.P_NUD.TabIndex = 6
        'NUD_DispData
        Me.NUD_DispData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NUD_DispData.Enabled = False
        Me.NUD_DispData.ForeColor = System.Drawing.Color.Black
        Me.NUD_DispData.Location = New System.Drawing.Point(0, 0)
        Me.NUD_DispData.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.NUD_DispData.Name = "NUD_DispData"
        Me.NUD_DispData.Size = New System.Drawing.Size(78, 19)
        Me.NUD_DispData.TabIndex = 0
        Me.NUD_DispData.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NUD_DispData.Visible = False
        'Btn_FirstData
        Me.Btn_FirstData.ForeColor = System.Drawing.Color.Black
        Me.Btn_FirstData.Location = New System.Drawing.Point(1, 0)
        Me.Btn_FirstData.Name = "Btn_FirstData"
        Me.Btn_FirstData.Size = New System.Drawing.Size(56, 19)
        Me.Btn_FirstData.TabIndex = 0
        Me.Btn_FirstData.Text = "|<先頭"
        Me.Btn_FirstData.UseVisualStyleBackColor = True
        'Btn_NextData
        Me.Btn_NextData.Enabled = False
        Me.Btn_NextData.ForeColor = System.Drawing.Color.Black
        Me.Btn_NextData.Location = New System.Drawing.Point(265, 0)
        Me.Btn_NextData.Name = "Btn_NextData"
        Me.Btn_NextData.Size = New System.Drawing.Size(47, 19)
        Me.Btn_NextData.TabIndex = 4
        Me.Btn_NextData.Text = "次へ>"
        Me.Btn_NextData.UseVisualStyleBackColor = True
        Me.Btn_NextData.Visible = False
        'Btn_BeforeData
        Me.Btn_BeforeData.Enabled = False
        Me.Btn_BeforeData.ForeColor = System.Drawing.Color.Black
        Me.Btn_BeforeData.Location = New System.Drawing.Point(59, 0)
        Me.Btn_BeforeData.Name = "Btn_BeforeData"
        Me.Btn_BeforeData.Size = New System.Drawing.Size(48, 19)
        Me.Btn_BeforeData.TabIndex = 1
        Me.Btn_BeforeData.Text = "<前へ"
        Me.Btn_BeforeData.UseVisualStyleBackColor = True
        Me.Btn_BeforeData.Visible = False
        'Lbl_MaxDataCount
        Me.Lbl_MaxDataCount.Enabled = False
        Me.Lbl_MaxDataCount.ForeColor = System.Drawing.Color.Black
        Me.Lbl_MaxDataCount.Location = New System.Drawing.Point(201, 3)
        Me.Lbl_MaxDataCount.Name = "Lbl_MaxDataCount"
        Me.Lbl_MaxDataCount.Size = New System.Drawing.Size(78, 14)
        Me.Lbl_MaxDataCount.TabIndex = 3
        Me.Lbl_MaxDataCount.Text = "/999999"
        Me.Lbl_MaxDataCount.Visible = False
        'Btn_LastData
        Me.Btn_LastData.ForeColor = System.Drawing.Color.Black
        Me.Btn_LastData.Location = New System.Drawing.Point(315, 0)
        Me.Btn_LastData.Name = "Btn_LastData"
        Me.Btn_LastData.Size = New System.Drawing.Size(53, 19)
        Me.Btn_LastData.TabIndex = 5
        Me.Btn_LastData.Text = "最終>|"
        Me.Btn_LastData.UseVisualStyleBackColor = True
        'Txt_Search05
        Me.Txt_Search05.HideSelection = False
        Me.Txt_Search05.Location = New System.Drawing.Point(553, 87)
        Me.Txt_Search05.Name = "Txt_Search05"
        Me.Txt_Search05.Size = New System.Drawing.Size(260, 19)
        Me.Txt_Search05.TabIndex = 34
        'Txt_Search04
        Me.Txt_Search04.HideSelection = False
        Me.Txt_Search04.Location = New System.Drawing.Point(617, 65)
        Me.Txt_Search04.Name = "Txt_Search04"
        Me.Txt_Search04.Size = New System.Drawing.Size(260, 19)
        Me.Txt_Search04.TabIndex = 33
        'Txt_Search03
        Me.Txt_Search03.HideSelection = False
        Me.Txt_Search03.Location = New System.Drawing.Point(675, 37)
        Me.Txt_Search03.Name = "Txt_Search03"
        Me.Txt_Search03.Size = New System.Drawing.Size(260, 19)
        Me.Txt_Search03.TabIndex = 32
        'Txt_Search02
        Me.Txt_Search02.HideSelection = False
        Me.Txt_Search02.Location = New System.Drawing.Point(675, 16)
        Me.Txt_Search02.Name = "Txt_Search02"
        Me.Txt_Search02.Size = New System.Drawing.Size(260, 19)
        Me.Txt_Search02.TabIndex = 31
        'Cmb_SearchKeyName
        Me.Cmb_SearchKeyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_SearchKeyName.FormattingEnabled = True
        Me.Cmb_SearchKeyName.Location = New System.Drawing.Point(6, 14)
        Me.Cmb_SearchKeyName.Name = "Cmb_SearchKeyName"
        Me.Cmb_SearchKeyName.Size = New System.Drawing.Size(138, 20)
        Me.Cmb_SearchKeyName.TabIndex = 0
        'Txt_Search01
        Me.Txt_Search01.Location = New System.Drawing.Point(150, 14)
        Me.Txt_Search01.Name = "Txt_Search01"
        Me.Txt_Search01.Size = New System.Drawing.Size(374, 19)
        Me.Txt_Search01.TabIndex = 1
        'P_KeyInfo
        Me.P_KeyInfo.Location = New System.Drawing.Point(5, 438)
        Me.P_KeyInfo.Name = "P_KeyInfo"
        Me.P_KeyInfo.Size = New System.Drawing.Size(548, 38)
        Me.P_KeyInfo.TabIndex = 21
        'Txt_D_Year
        Me.Txt_D_Year.Enabled = False
        Me.Txt_D_Year.Location = New System.Drawing.Point(640, 199)
        Me.Txt_D_Year.Name = "Txt_D_Year"
        Me.Txt_D_Year.Size = New System.Drawing.Size(10, 19)
        Me.Txt_D_Year.TabIndex = 38
        Me.Txt_D_Year.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_D_Year.Visible = False
        'Txt_D_Month
        Me.Txt_D_Month.Enabled = False
        Me.Txt_D_Month.Location = New System.Drawing.Point(656, 199)
        Me.Txt_D_Month.Name = "Txt_D_Month"
        Me.Txt_D_Month.Size = New System.Drawing.Size(10, 19)
        Me.Txt_D_Month.TabIndex = 39
        Me.Txt_D_Month.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_D_Month.Visible = False
        'Txt_D_Day
        Me.Txt_D_Day.Enabled = False
        Me.Txt_D_Day.Location = New System.Drawing.Point(672, 199)
        Me.Txt_D_Day.Name = "Txt_D_Day"
        Me.Txt_D_Day.Size = New System.Drawing.Size(10, 19)
        Me.Txt_D_Day.TabIndex = 40
        Me.Txt_D_Day.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_D_Day.Visible = False
        'Chk_SenderDay04
        Me.Chk_SenderDay04.AutoSize = True
        Me.Chk_SenderDay04.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Chk_SenderDay04.Enabled = False
        Me.Chk_SenderDay04.Location = New System.Drawing.Point(640, 242)
        Me.Chk_SenderDay04.Name = "Chk_SenderDay04"
        Me.Chk_SenderDay04.Size = New System.Drawing.Size(83, 16)
        Me.Chk_SenderDay04.TabIndex = 76
        Me.Chk_SenderDay04.Text = "送信日①(&I)"
        Me.Chk_SenderDay04.UseVisualStyleBackColor = False
        Me.Chk_SenderDay04.Visible = False
        'NUD_SenderDay04
        Me.NUD_SenderDay04.Enabled = False
        Me.NUD_SenderDay04.Location = New System.Drawing.Point(729, 242)
        Me.NUD_SenderDay04.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NUD_SenderDay04.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUD_SenderDay04.Name = "NUD_SenderDay04"
        Me.NUD_SenderDay04.Size = New System.Drawing.Size(48, 19)
        Me.NUD_SenderDay04.TabIndex = 77
        Me.NUD_SenderDay04.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NUD_SenderDay04.Value = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NUD_SenderDay04.Visible = False
        'Txt_Next_SenderMonth
        Me.Txt_Next_SenderMonth.Enabled = False
        Me.Txt_Next_SenderMonth.Location = New System.Drawing.Point(640, 264)
        Me.Txt_Next_SenderMonth.Name = "Txt_Next_SenderMonth"
        Me.Txt_Next_SenderMonth.Size = New System.Drawing.Size(10, 19)
        Me.Txt_Next_SenderMonth.TabIndex = 78
        Me.Txt_Next_SenderMonth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_Next_SenderMonth.Visible = False
        'Txt_Next_SenderDay
        Me.Txt_Next_SenderDay.Enabled = False
        Me.Txt_Next_SenderDay.Location = New System.Drawing.Point(656, 264)
        Me.Txt_Next_SenderDay.Name = "Txt_Next_SenderDay"
        Me.Txt_Next_SenderDay.Size = New System.Drawing.Size(10, 19)
        Me.Txt_Next_SenderDay.TabIndex = 79
        Me.Txt_Next_SenderDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_Next_SenderDay.Visible = False
        'Txt_SenderName
        Me.Txt_SenderName.Enabled = False
        Me.Txt_SenderName.Location = New System.Drawing.Point(672, 264)
        Me.Txt_SenderName.Name = "Txt_SenderName"
        Me.Txt_SenderName.Size = New System.Drawing.Size(10, 19)
        Me.Txt_SenderName.TabIndex = 80
        Me.Txt_SenderName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_SenderName.Visible = False
        'SFrm_MessageMain
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightBlue
        Me.ClientSize = New System.Drawing.Size(559, 505)
        Me.Controls.Add(Me.Txt_SenderName)
        Me.Controls.Add(Me.Txt_Next_SenderDay)
        Me.Controls.Add(Me.Txt_Next_SenderMonth)
        Me.Controls.Add(Me.Chk_SenderDay04)
        Me.Controls.Add(Me.NUD_SenderDay04)
        Me.Controls.Add(Me.Txt_D_Day)
        Me.Controls.Add(Me.Txt_D_Month)
        Me.Controls.Add(Me.Txt_D_Year)
        Me.Controls.Add(Me.P_KeyInfo)
        Me.Controls.Add(Me.GB_Main)
        Me.Controls.Add(Me.Txt_Memo)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GB_Search)
        Me.Controls.Add(Me.Btn_Memo)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Lbl_Memo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SFrm_MessageMain"
        Me.Text = "スケジュール自動メール送信ツール"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GB_Main.ResumeLayout(False)
        Me.GB_Main.PerformLayout()
        Me.GB_SenderDay.ResumeLayout(False)
        Me.GB_SenderDay.PerformLayout()
        CType(Me.NUD_SenderDay01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_SenderDay03, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_SenderDay02, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GB_Deadline.ResumeLayout(False)
        Me.GB_Deadline.PerformLayout()
        Me.P_Day02.ResumeLayout(False)
        Me.P_Day02.PerformLayout()
        Me.P_Day01.ResumeLayout(False)
        Me.P_Day01.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GB_Search.ResumeLayout(False)
        Me.GB_Search.PerformLayout()
        Me.P_Search.ResumeLayout(False)
        Me.P_NUD.ResumeLayout(False)
        CType(Me.NUD_DispData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_SenderDay04, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
