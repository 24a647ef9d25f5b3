Namespace Global
    ''' <summary>プログラム・システム設定（XmlSerializerで保存）</summary>
    ''' <remarks>
    ''' AldaVelとDDSenderの両方が読み書きするため、保存するのは公開フィールドのみで、読込→書込で値は変わりません。
    ''' 入れ子の情報クラスはNewの時点で作成済みです（ファイルにない項目は既定値のまま）。
    ''' Color_*は保存せず、Str_*の色名称から起動時に変換します。
    ''' </remarks>
    Public Class ClsSystemMain

        ''' <summary>プログラム情報（[ユーザー設定フォルダー]\システム名.In2）</summary>
        Public Class NSDPgInfo
            ''' <summary>データフォルダー</summary>
            Public Str_SystemDataFolder As String
            ''' <summary>クライアントデータフォルダー</summary>
            Public Str_SystemClientDataFolder As String
            ''' <summary>プリンター情報フォルダー</summary>
            Public Str_SystemPrinterInfoFolder As String
            ''' <summary>システム情報（データフォルダーのシステム名.NSDから読み込みます）</summary>
            Public Cls_SystemInfo As New NSDPgSystemInfo
        End Class

        ''' <summary>システム情報（[データフォルダー]\システム名.NSD）</summary>
        Public Class NSDPgSystemInfo
            ''' <summary>マスター登録時の桁数（テーブル番号順）</summary>
            Public Int_MasterTable_MasterCountNo As Integer()
            ''' <summary>マスター登録時の桁数設定の有無（テーブル番号順）</summary>
            Public Bln_MasterTable_MasterCountNo As Boolean()
            ''' <summary>送信ログファイル名</summary>
            Public Str_LogFileName As String
            ''' <summary>送信ログを書き込む場合True</summary>
            Public Bln_LogFileName As Boolean = False
            ''' <summary>前回ログ書込日（yyyy/MM/dd）：DDSenderが「スケジュールなし」を1日1回にするために使用</summary>
            Public Str_BeforeLogFileWriteYMD As String
            ''' <summary>登録前の確認メッセージ</summary>
            Public Bln_BeforeWriteMsg As Boolean = True
            ''' <summary>最終入力項目でEnter時に登録</summary>
            Public Bln_LastDataInputWrite As Boolean = False
            ''' <summary>プログラム終了時の確認メッセージ</summary>
            Public Bln_PgEndMsg As Boolean = True
            ''' <summary>新規番号の自動採番</summary>
            Public Bln_SetAutoNo As Boolean = True
            ''' <summary>登録後に新規入力にする</summary>
            Public Bln_WriteAfterNewData As Boolean = True
            ''' <summary>クライアント情報（クライアントデータフォルダーのClientInfo.NSDから読み込みます）</summary>
            Public Cls_SystemCliantInfo As New NSDPgSystemCliantInfo
            ''' <summary>機能キー</summary>
            Public Cls_SystemKeyInfo As New NSDPgSystemKeyInfo
        End Class

        ''' <summary>クライアント情報（[クライアントデータフォルダー]\ClientInfo.NSD）</summary>
        Public Class NSDPgSystemCliantInfo
            ''' <summary>ヘルプリスト：検索キー番号</summary>
            Public Int_Help_SearchKeyNo As Integer()
            ''' <summary>ヘルプリスト：検索文字列</summary>
            Public Str_Help_SearchStringNo As String()
            ''' <summary>ヘルプリスト：自動検索</summary>
            Public Bln_Help_AutoStringCheck As Boolean()
            ''' <summary>ヘルプリスト：列幅（";"区切り）</summary>
            Public Str_Help_ColumnsWidth As String()
            ''' <summary>ヘルプリスト：画面位置・サイズ（","区切り）</summary>
            Public Str_Help_FormSize As String()
            ''' <summary>カレンダー表示月数（Dialog_Calender.NSD_CALENDER_MONTH_COUNT）</summary>
            Public Int_DispMonthCount As Integer = 0
            ''' <summary>画面・入力文字サイズ</summary>
            Public Cls_DispSize As New NSDPgDispSizeInfo
            ''' <summary>画面の色</summary>
            Public Cls_SystemColorInfo As New NSDPgSystemColorInfo
        End Class

        ''' <summary>画面サイズ・入力文字サイズ</summary>
        Public Class NSDPgDispSizeInfo
            ''' <summary>
            ''' Defaults to STATE_NORMAL when the file has no value. GetTextFontSize reads this
            ''' field whenever it is passed a negative screen size, and hands it to
            ''' NSD_ControlStateInfo.GetStateRate to get the size multiplier.
            ''' </summary>
            Public Int_DispSize As Global.NSDClass.NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE = Global.NSDClass.NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE.STATE_NORMAL
            ''' <summary>
            ''' GetTextFontSize reads this when passed a negative text size. It converts the value
            ''' to Integer and clamps it to 0–5, then uses it as an index into its 9/10/11/12/14/16
            ''' pt table. A stored value outside that range therefore falls back to 9 pt (below 0)
            ''' or 16 pt (above 5) rather than failing.
            ''' </summary>
            Public Int_InputTextSize As Global.NSDCtrl.NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE = Global.NSDCtrl.NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL
        End Class

        ''' <summary>画面の色（HTML色名称で保存）</summary>
        Public Class NSDPgSystemColorInfo
            ''' <summary>入力中の背景色</summary>
            Public Str_InputTextBackColor As String = "#FFFF80"
            ''' <summary>入力文字色</summary>
            Public Str_TextForColor As String = "Black"
            ''' <summary>見出し（ラベル・枠）の色</summary>
            Public Str_TitleForColor As String = "Blue"
            ''' <summary>変更項目の背景色</summary>
            Public Str_ChangeBackColor As String = "#FFC0C0"
            ''' <summary>
            ''' The default colour equals the default name "#FFFF80" (red 255, green 255, blue 128),
            ''' so the name and the colour agree even before the names are converted at start.
            ''' Dialog_Color always writes each Str_ name together with its Color_ value, so the
            ''' pair stays consistent while the program runs.
            ''' </summary>
            <Xml.Serialization.XmlIgnore()> Public Color_InputTextBackColor As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 255, 128)
            ''' <summary>
            ''' Matches the default name "Black". When the saved name changes, this field only
            ''' follows it after the name is converted again.
            ''' </summary>
            <Xml.Serialization.XmlIgnore()> Public Color_TextForColor As System.Drawing.Color = System.Drawing.Color.Black
            ''' <summary>
            ''' Matches the default name "Blue". PaintMenuUnderLine draws its line in this colour
            ''' and switches to SystemColors.Highlight only when this colour is Color.Empty.
            ''' </summary>
            <Xml.Serialization.XmlIgnore()> Public Color_TitleForColor As System.Drawing.Color = System.Drawing.Color.Blue
            ''' <summary>
            ''' Matches the default name "#FFC0C0" (255, 192, 192). Any new colour pair added here
            ''' needs both a saved Str_ field and an ignored Color_ field for the conversion to
            ''' work.
            ''' </summary>
            <Xml.Serialization.XmlIgnore()> Public Color_ChangeBackColor As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 192, 192)
        End Class

        ''' <summary>機能キー（F1～F12）</summary>
        ''' <remarks>ProcessCmdKeyで先に処理されるため、入力で使うキー(PageUp/Down・Enterなど)は割り当てません</remarks>
        Public Class NSDPgSystemKeyInfo
            ''' <summary>
            ''' XmlSerializer stores each Keys value by its enum member name. A hand-edited file
            ''' must therefore use valid Keys names, or reading the settings fails. Each of the
            ''' twelve defaults is a different key from F1 to F12.
            ''' </summary>
            Public Int_Key_HELPList As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F1
            ''' <summary>
            ''' Defaults to F2. No code here checks that two actions get different keys, so a
            ''' duplicate assignment is kept as written.
            ''' </summary>
            Public Int_Key_NEWData As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F2
            Public Int_Key_Delete As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F3
            Public Int_Key_Print As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F4
            Public Int_Key_LookFolder As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F5
            Public Int_Key_BeforeData As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F6
            Public Int_Key_AfterData As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F7
            Public Int_Key_FirstData As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F8
            Public Int_Key_LastData As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F9
            ''' <summary>
            ''' Defaults to F10, which ends the program.
            ''' </summary>
            Public Int_Key_END As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F10
            Public Int_Key_INSERT As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F11
            ''' <summary>
            ''' Defaults to F12, which writes the record.
            ''' </summary>
            Public Int_Key_Write As System.Windows.Forms.Keys = System.Windows.Forms.Keys.F12
        End Class

        ''' <summary>伝票スタイル情報（PrinterInfo.NSD）</summary>
        Public Class NSDDenpyouStyleInfo
            ''' <summary>
            ''' Starts as Nothing. No code here sizes or fills this array.
            ''' </summary>
            Public IntCls_DenpyouStyleNo As Integer()
            ''' <summary>
            ''' Also starts as Nothing. No code here ties its length to IntCls_DenpyouStyleNo.
            ''' </summary>
            Public StrCls_DenpyouPrinterInfoFolder As String()
        End Class
    End Class
End Namespace
