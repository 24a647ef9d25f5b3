' Asks for a code for one table and refuses it if blank or if the data file already holds the same
' code. Before showing, the caller sets TitleName, TableNo and FileInfo, and may set CodeNo. Load
' uses the title for the caption and label, puts CodeNo in the text box, applies the table's IME
' mode and input string, then sizes and centres the window. Leaving the box left-pads the code
' with zeros to the table's configured length. OK trims the text, checks for blanks, searches
' FileInfo with GetSearchOneData, and only if nothing is found stores the code in CodeNo and
' returns OK.
Option Strict On
Option Explicit On 

Public Class Dialog_InputCode
    ' **********************************************************************************
    '   概　要  ：コード入力処理
    '   機能説明：
    '   備　考  ：Dialog_ChangeNoから使用する
    '               コードINDEX(旧№)を入力し、同一のものが存在するかどうか判定する
    ' **********************************************************************************

    '========================================================
    '   ローカル変数/オブジェクト宣言
    '========================================================
    'ファイル情報クラス
    Private Cls_FileInfo As NSDDataFile.NSD_DataFileInfo = Nothing

    'タイトル名称（コード名）
    Private StrCls_Title As String = Nothing

    'テーブルNo
    Private IntCls_TableNo As Integer = -1

    'コード項目返還用変数（№）
    Private StrCls_CodeNo As String = Nothing

    'NSDコントロール
    Private Cls_NewText As NSDTextBox = Nothing

    '================================================================================
    '   [機能]  OKボタンクリック処理
    '   [戻値]
    '   [機能説明]
    '================================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OK_Button_Click_Sub shows a failure during the checks itself and leaves the dialog open.
        Try
            ' The checks run in a fixed order: blank test on the trimmed text, trim, duplicate
            ' search, then store and close.
            Call Me.OK_Button_Click_Sub()
        Catch ex As Exception
        End Try
    End Sub

    '================================================================================
    '   [機能]  OKボタンクリック処理
    '   [戻値]
    '   [機能説明]
    '================================================================================
    Private Sub OK_Button_Click_Sub()
        Try
            ' The length check in Txt_Code_LostFocus has already padded the text by the time OK is
            ' clicked through the keyboard path, so the value checked here is normally the padded
            ' code.
            Dim StrCode As String = Nothing

            'コントロールから値を取得
            StrCode = Me.Txt_Code.Text

            '入力チェック
            If NSDIsNullOrEmpty(StrCode.Trim()) = True Then
                ' The trimmed text is checked, so a code of spaces alone is refused too. The
                ' message names the field with the label text that Load set from TitleName.
                Call NSDMsgBox("「" & Me.Lbl_Code.Text & "」が入力されていません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                ' Exiting without setting DialogResult keeps the dialog open, so the user can
                ' correct the entry. CodeNo keeps its earlier value.
                Exit Sub
            End If
            '両端の空白を削除
            StrCode = StrCode.Trim()

            '使用区分設定
            Dim EnmDATA_USE_KIND(2) As NSDDataFile.NSD_DATA_USE_KIND

            '有効データ項目設定
            EnmDATA_USE_KIND(0) = NSDDataFile.NSD_DATA_USE_KIND.USE_OK
            ' The array declared with upper bound 2 has three slots, 0 to 2, and all are filled.
            ' They are the use kinds handed to the duplicate search.
            EnmDATA_USE_KIND(1) = NSDDataFile.NSD_DATA_USE_KIND.USE_STOP
            EnmDATA_USE_KIND(2) = NSDDataFile.NSD_DATA_USE_KIND.USE_DELETE

            '同一データ存在チェック
            Dim ClsOneData() As NSDDataFile.NSD_DATA_SearchKeyInfo = Nothing
            ' The search key is the trimmed code, with FileInfo from the caller and the literal
            ' arguments as shown. A True return is treated as "a record with this code exists".
            If ClsPub_DataFile.GetSearchOneData(Me.Cls_FileInfo, Nothing, StrCode, 1, EnmDATA_USE_KIND, ClsOneData) = True Then
                Call NSDMsgBox("既に同一内容の" & Me.Lbl_Code.Text & "が存在します。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                ' As with a blank entry, the dialog stays open and CodeNo is unchanged.
                Exit Sub
            End If

            'プロパティー(CodeNo)にセット
            Me.StrCls_CodeNo = StrCode

            'OKボタンを押された事を設定
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' CodeNo receives the trimmed code only on this path. After Cancel or a failed check,
            ' it still holds what the caller set.
            Me.Close()
        Catch ex As Exception
            ' エラー
            Call NSDMsgBox("「" & Me.Lbl_Code.Text & "」の確認に失敗しました。" & vbCrLf & ex.Message, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        End Try
    End Sub

    '================================================================================
    '   [機能]  キャンセルボタンクリック処理
    '   [戻値]
    '   [機能説明]
    '================================================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try
            ' Errors from the sub are dropped here, but the sub only closes the form or shows
            ' messages, so little can escape to this point.
            Call Me.Cancel_Button_Click_Sub()
        Catch ex As Exception
        End Try
    End Sub

    '================================================================================
    '   [機能]  キャンセルボタンクリック後処理
    '   [戻値]
    '   [機能説明]
    '================================================================================
    Private Sub Cancel_Button_Click_Sub()
        'フォームを閉じる：キャンセル
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' CodeNo is left alone, so a caller that checks DialogResult will not mistake the
        ' prefilled value for a confirmed one.
        Me.Close()
    End Sub

    '================================================================================
    '   [機能]  タイトル名称プロパティー（コード名）
    '               
    '   [機能説明]
    '================================================================================
    Public Property TitleName() As String
        Get
            ' The title becomes the caption as title plus "の入力" and the label text. The label text
            ' is also reused in every error message, so it must be set before the dialog is shown.
            Return Me.StrCls_Title
        End Get
        Set(ByVal value As String)
            Me.StrCls_Title = value
        End Set
    End Property

    '================================================================================
    '   [機能]  テーブルNoプロパティー
    '               
    '   [機能説明]
    '================================================================================
    Public Property TableNo() As Integer
        Get
            ' Defaults to -1. Load casts it to NSDSystemTable.TableNo to look up field settings,
            ' and LostFocus uses it as the index into the master digit-count settings, so the
            ' caller must set it first.
            Return Me.IntCls_TableNo
        End Get
        Set(ByVal value As Integer)
            Me.IntCls_TableNo = value
        End Set
    End Property

    '================================================================================
    '   [機能]  ファイル情報プロパティー
    '               
    '   [機能説明]
    '================================================================================
    Public Property FileInfo() As NSDDataFile.NSD_DataFileInfo
        Get
            ' Passed unchanged to GetSearchOneData as the file to search for duplicates.
            Return Me.Cls_FileInfo
        End Get
        Set(ByVal value As NSDDataFile.NSD_DataFileInfo)
            Me.Cls_FileInfo = value
        End Set
    End Property

    '================================================================================
    '   [機能]  №コードプロパティー
    '               
    '   [機能説明]
    '================================================================================
    Public Property CodeNo() As String
        Get
            ' Works both ways: Load shows the incoming value in the text box, and a successful OK
            ' replaces it with the accepted, trimmed code.
            Return Me.StrCls_CodeNo
        End Get
        Set(ByVal value As String)
            Me.StrCls_CodeNo = value
        End Set
    End Property

    '================================================================================
    '   [機能]  画面ロード時に呼出し
    '   [戻値]
    '   [機能説明]
    '================================================================================
    Private Sub Dialog_InputCode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setup order is caption, label, initial text, helper binding, field attributes, window
        ' state, then position. An exception stops the remaining steps silently, for example
        ' leaving the window unscaled. The state step also writes the shared SngPub_DispSizeRate.
        Try

            'タイトル名
            Me.Text = Me.StrCls_Title & "の入力"

            'ラベル設定
            Me.Lbl_Code.Text = Me.StrCls_Title

            'コードNO
            Me.Txt_Code.Text = Me.CodeNo

            'Newコントロール宣言
            Me.Cls_NewText = New NSDTextBox

            'コントロール設定
            'テキストボックス設定
            Me.Cls_NewText.SetTextBox = Me.Txt_Code
            'テキストボックス属性を設定
            With Me.Txt_Code
                ' The text colour comes from the system colour settings, not the designer.
                .ForeColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TextForColor
                ' When ClsPub_SystemTableWrite is Nothing, the table-specific IME mode and input
                ' string are skipped and the box keeps its designer defaults.
                If ClsPub_SystemTableWrite IsNot Nothing Then
                    Dim ClsTableFieldItem As NSDSystemTableWrite.NSD_PG_TableFieldInfo = Nothing
                    ' The field settings used on the next two lines come back through
                    ' ClsTableFieldItem from this lookup.
                    ClsPub_SystemTableWrite.GetTableFieldName(CType(Me.IntCls_TableNo, NSDSystemTable.TableNo), Nothing, ClsTableFieldItem, -1)
                    .ImeMode = ClsTableFieldItem.Txt_IMEMode
                    ' This comes after SetTextBox, so the helper already has Txt_Code attached
                    ' when it receives the input string.
                    Me.Cls_NewText.InputString = ClsTableFieldItem.Txt_InputString

                End If
            End With


            'ウィンドウ初期化
            Using ClsState As New NSDClass.NSD_ControlStateInfo
                'ウィンドウ状態設定情報取得
                Call ClsState.GetInitState(Me)
                'ウィンドウの状態を再設定
                Call ClsState.SetStateStyle(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize)
                '設定サイズのレート取得
                SngPub_DispSizeRate = ClsState.GetStateRate(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize)
            End Using

            'ウィンドウ表示位置
            Using ClsPosition As New NSDClass.NSD_WindowsStartPosition
                ' The position helper is disposed as soon as centring is done, because of the
                ' Using block.
                Call ClsPosition.SetPosition(Me, NSDClass.NSD_WindowsStartPosition.NSD_FORM_START_POSITION.POSITION_CENTER)
            End Using

            '****************************************
            '処理終了
            '****************************************
        Catch ex As Exception
        End Try
    End Sub

    '================================================================================
    '   [機能]  フォームクローズ処理
    '   [戻値]
    '   [機能説明]
    '================================================================================
    Private Sub Dialog_InputCode_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            'テキストボックス処理クラス解放
            If Me.Cls_NewText IsNot Nothing Then
                ' Releases the text box helper created in Load.
                Me.Cls_NewText.Dispose()
                ' Clearing the field lets the IsNot Nothing check skip a repeated Dispose.
                Me.Cls_NewText = Nothing
            End If

            '****************************************
            '処理終了
            '****************************************
        Catch ex As Exception
        End Try
    End Sub

    '================================================================================
    '   [機能]  コード項目テキストボックスGotFocus
    '   [戻値]
    '   [機能説明]
    '================================================================================
    Private Sub Txt_Code_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Code.GotFocus
        Try
            With CType(sender, TextBox)
                ' The focus colour comes from system settings. LostFocus restores White
                ' unconditionally rather than the colour the box had before.
                .BackColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_InputTextBackColor
            End With

            ' エラー
        Catch ex As Exception
        End Try
    End Sub

    '================================================================================
    '   [機能]  エンターキーでコントロールを移動
    '   [戻値]
    '           
    '   [機能説明]
    '           
    '================================================================================
    Private Sub Txt_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt_Code.KeyDown
        Try
            With e
                Select Case .KeyCode
                    ' Keys.Enter and Keys.Return share the same value, so listing both matches a
                    ' single key.
                    Case Keys.Enter, Keys.Return, Keys.Down
                        ' Focus moves to OK without clicking it. Leaving the box raises LostFocus,
                        ' so the code is padded before the user presses OK.
                        Me.OK_Button.Select()
                End Select
            End With
            ' エラー
        Catch ex As Exception

        End Try
    End Sub

    '========================================================================================
    '   [機能]  コード項目枠の後処理
    '
    '   [戻値]
    '               
    '   [機能説明]
    '               
    '========================================================================================
    Private Sub Txt_Code_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Code.LostFocus
        ' The background is reset first, then the length rule runs. A failure in either part is
        ' swallowed.
        Try
            'テキストボックス設定
            With CType(sender, TextBox)
                'テキストボックスの背景色を元の色に設定
                .BackColor = System.Drawing.Color.White
            End With

            ' Padding applies only to non-empty text when the table's flag is set and its digit
            ' count exceeds the text length. For example, with count 5, "42" becomes "00042",
            ' while "123456" and empty text stay as they are. Spaces are not trimmed before
            ' padding, so " 4" becomes "000 4".
            Dim StrFieldCodeString As String = Me.Txt_Code.Text

            'コードの長さが設定.マスタI/Oテーブル情報(マスタコードINDEX桁数)より小さい場合
            If Not String.IsNullOrEmpty(StrFieldCodeString) AndAlso _
                ClsPub_PgInfo.Cls_SystemInfo.Bln_MasterTable_MasterCountNo(Me.IntCls_TableNo) AndAlso _
                ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(Me.IntCls_TableNo) > StrFieldCodeString.Length Then
                'コードの長さが設定.マスタI/Oテーブル情報より小さい場合
                StrFieldCodeString = StrFieldCodeString.PadLeft(ClsPub_PgInfo.Cls_SystemInfo.Int_MasterTable_MasterCountNo(Me.IntCls_TableNo), "0"c)
            End If
            'テキストボックスに戻す
            Me.Txt_Code.Text = StrFieldCodeString

            ' エラー
        Catch ex As Exception

        End Try
    End Sub

End Class
