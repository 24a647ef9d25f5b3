''' <summary>プログラム共通データ・共通処理</summary>
Public Module Mdl_Common
    ''' <summary>プログラム情報（.In2・システム情報・クライアント情報）：入れ子の情報クラスも作成済み</summary>
    Public ClsPub_PgInfo As New Global.ClsSystemMain.NSDPgInfo
    ''' <summary>データファイル処理クラス：Cls_Main_Init.InitDataFileInfoで作成</summary>
    Public ClsPub_DataFile As Global.NSDDataFile = Nothing
    ''' <summary>システムテーブル定義：起動処理で作成</summary>
    Public ClsPub_Table As NSDSystemTable = Nothing
    ''' <summary>書込画面定義</summary>
    Public ClsPub_SystemTableWrite As NSDSystemTableWrite = Nothing
    ''' <summary>伝票スタイル情報（このプログラムでは未使用・終了時に解放のみ）</summary>
    Public ClsPub_DenpyouStyleInfo As Global.ClsSystemMain.NSDDenpyouStyleInfo = Nothing
    ''' <summary>プログラム共通イメージ（未設定の場合は書込ボタンにイメージなし）</summary>
    Public ClsPub_PgImage As NSDPgImage = Nothing

    ''' <summary>プログラム情報ファイル名（フォルダー付き）：SetDefaultPgInfoで設定</summary>
    Public StrPub_ProgramIniFileName As String = Nothing
    ''' <summary>システム情報ファイル名（フォルダーなし・データフォルダー配下）：SetDefaultPgInfoで設定</summary>
    Public StrPub_SystemIniFileName As String = Nothing

    ''' <summary>画面サイズの倍率</summary>
    Public SngPub_DispSizeRate As Single = 1.0F

    ''' <summary>設定ファイル書込の試行回数</summary>
    Public IntPub_FileReadWriteRetryCount As Integer = 3
    ''' <summary>設定ファイル書込の再試行までの待ち時間(ms)</summary>
    Public IntPub_FileReadWriteRetryTime As Integer = 100

    ''' <summary>共通項目名：NSDTbl_MessageInfoのフィールド名</summary>
    Public StrPub_Field_Name_No As String = "Str_No"
    ''' <summary>
    ''' Like StrPub_Field_Name_No, these are plain strings. They must match the field names exactly,
    ''' since a renamed field is not caught at compile time.
    ''' </summary>
    Public StrPub_Field_Name_Memo As String = "Str_Memo"
    Public StrPub_Field_Name_UseKind As String = "Int_UseKind"
    Public StrPub_Field_Name_DataInputLastDay As String = "Date_DataInputLastDay"

    ''' <summary>プログラムの標準フォント（画面デザイン時のフォント）</summary>
    Private Const CstStrMdl_StdFontName As String = "MS UI Gothic"
    ''' <summary>
    ''' This 9 pt size is index 0 of GetTextFontSize's table and also the size Init_PGControl sets
    ''' on forms.
    ''' </summary>
    Private Const CstSngMdl_StdFontSize As Single = 9.0F

    ''' <summary>入力文字のフォントサイズ取得</summary>
    ''' <param name="IntVal_DispSize">画面サイズ（-1：現在の設定値）</param>
    ''' <param name="IntVal_TextSize">入力文字サイズ（-1：現在の設定値）。SIZE_NORMALは標準(9pt)、SIZE_01～05は10,11,12,14,16pt</param>
    ''' <returns>画面サイズの倍率を掛けたポイント数（0.5pt単位）</returns>
    Public Function GetTextFontSize(ByVal IntVal_DispSize As Global.NSDClass.NSD_ControlStateInfo.NSD_CONTROL_STATE_STYLE, ByVal IntVal_TextSize As Global.NSDCtrl.NSDTextBox.NSD_TEXT_INPUT_TEXT_SIZE) As Single
        ' The standard 9 pt is returned when anything below throws.
        GetTextFontSize = CstSngMdl_StdFontSize
        Try
            With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize
                If IntVal_DispSize < 0 Then IntVal_DispSize = .Int_DispSize
                If IntVal_TextSize < 0 Then IntVal_TextSize = .Int_InputTextSize
            End With
            Dim SngSizes() As Single = {CstSngMdl_StdFontSize, 10.0F, 11.0F, 12.0F, 14.0F, 16.0F}
            ' The text size is clamped to the table's range before indexing. For example, a value
            ' of 7 uses index 5 (16 pt), and a stored negative value uses index 0 (9 pt).
            Dim SngBase As Single = SngSizes(Math.Max(0, Math.Min(SngSizes.Length - 1, CInt(IntVal_TextSize))))
            Dim SngRate As Single
            Using ClsState As New Global.NSDClass.NSD_ControlStateInfo
                ' The multiplier for the screen size comes from NSD_ControlStateInfo, which is
                ' disposed right after use.
                SngRate = ClsState.GetStateRate(IntVal_DispSize)
            End Using
            ' The result is rounded to the nearest half point by doubling, rounding and halving.
            ' For example, 11 pt × 1.25 = 13.75; doubled that is 27.5, which rounds away from zero
            ' to 28, giving 14 pt.
            GetTextFontSize = CSng(Math.Round(SngBase * SngRate * 2, MidpointRounding.AwayFromZero) / 2)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>プログラム起動時のフォーム設定：自動スケールの基準フォントをプログラムの標準フォントにします</summary>
    Public Sub Init_PGControl(ByVal Frm As System.Windows.Forms.Form)
        Try
            If Frm Is Nothing Then Exit Sub
            ' The font is replaced only when its name or point size differs, so a form already in
            ' the standard font keeps its Font object.
            If Frm.Font.Name <> CstStrMdl_StdFontName OrElse Frm.Font.SizeInPoints <> CstSngMdl_StdFontSize Then
                ' Forms are given the design font, 9 pt Regular measured in points, so automatic
                ' scaling is based on the same font the screens were laid out with.
                Frm.Font = New Font(CstStrMdl_StdFontName, CstSngMdl_StdFontSize, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>メニューの下に見出し色の線を描画します（フォームのPaintから呼出し）</summary>
    Public Sub PaintMenuUnderLine(ByVal Menu As System.Windows.Forms.MenuStrip, ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            If Menu Is Nothing OrElse e Is Nothing OrElse Menu.Visible = False Then Exit Sub
            Dim ClsColor As Color = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
            ' When the converted title colour is Color.Empty, SystemColors.Highlight is used
            ' instead, so the line is still drawn.
            If ClsColor.IsEmpty Then ClsColor = SystemColors.Highlight
            Using ClsPen As New Pen(ClsColor, 2)
                ' The 2-pixel line runs along the menu's bottom edge, using the menu's position in
                ' the form's client coordinates.
                e.Graphics.DrawLine(ClsPen, Menu.Left, Menu.Bottom, Menu.Right, Menu.Bottom)
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Module
