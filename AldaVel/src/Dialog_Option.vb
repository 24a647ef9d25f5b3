' An options dialog for the send-log setting, kept in the shared ClsPub_PgInfo. Load copies the
' log flag and file name into the check box and text box, and enables the log text box and both
' buttons only while the box is checked. OK re-reads the program ini, overwrites only the two log
' fields with the screen values, writes the ini back and closes with OK, while Cancel closes
' without writing anything. The Reference button picks a log name through a save dialog, and the
' Open Log button launches the named file if it exists. Every handler wraps its work in a Try with
' an empty Catch.
Option Explicit On

Public Class Dialog_Option

    ''' <summary>
    ''' The parent is held as Object so Move can call Refresh late-bound; Nothing means no repaint.
    ''' </summary>
    Private Cls_ParentForm As Object = Nothing

    ''' <summary>
    ''' Initialize
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' 「ＯＫ」ボタン。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try

            Call OK_Button_Click_Sub()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reading the ini first means every other setting in the shared info matches the file, so the
    ''' write changes only the two log fields.
    ''' </summary>
    Private Sub OK_Button_Click_Sub()
        Try

            'プログラム情報Readのみ
            Call Mdl_SystemMain.ReadProgramIni(Mdl_Common.StrPub_ProgramIniFileName, Mdl_Common.StrPub_SystemIniFileName, Mdl_Common.ClsPub_PgInfo)

            'セット
            Call SetControl(False)

            'プログラムWrite - プログラム内容書き込み
            Call Mdl_SystemMain.WriteProgramIni(Mdl_Common.ClsPub_PgInfo, Mdl_Common.StrPub_ProgramIniFileName, Mdl_Common.StrPub_SystemIniFileName, False)

            '結果
            DialogResult = Windows.Forms.DialogResult.OK
            ' Close is reached only if both the read and the write return without throwing;
            ' otherwise the Catch leaves the dialog open.
            Close()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 「キャンセル」ボタン。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try

            Call Cancel_Button_Click_Sub()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cancel_Button_Click_Sub()

        ' No ini access happens here, and Load only read from the shared info, so cancelling
        ' leaves the settings as they were.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

    ''' <summary>
    ''' 呼び出し元のフォームハンドル
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyParentForm() As Object
        Get
            Return Cls_ParentForm
        End Get
        Set(value As Object)
            Cls_ParentForm = value
        End Set
    End Property

    ''' <summary>
    ''' フォームオープン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Dialog_Option_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setting Chk_Log.Checked raises CheckedChanged only when the value changes. When the
        ' stored flag equals the box's current state, no event fires, so SetControl calls the
        ' enabling routine explicitly.
        Try

            '初期値　（Chk_Log_CheckedChanged も呼ぶ
            Call SetControl(True)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' フォームのクローズ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Dialog_Option_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            If Not Cls_ParentForm Is Nothing Then
                ' Clearing the reference makes any later Move skip the parent repaint.
                Cls_ParentForm = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' フォームの移動
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Dialog_Option_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            ' If the object has no Refresh member, the late-bound call fails into the empty Catch.
            If Not Cls_ParentForm Is Nothing Then       '親フォームを再描画する
                Cls_ParentForm.Refresh()
            End If

        Catch ex As Exception
        End Try
    End Sub


#Region "送信ログ"

    ''' <summary>
    ''' 「参照...」
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Btn_Reference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Reference.Click

        Try

            ' Using disposes the save dialog once the chosen name has been copied out.
            Using SFD As New SaveFileDialog

                With SFD
                    Dim str_filter As String = Nothing

                    ' The filter has two entries, log files and all files, each written as a label
                    ' and a pattern joined by a pipe.
                    str_filter = "送信ログファイル (*.LOG)|*.LOG"
                    str_filter += "|"
                    str_filter += "すべてのファイル (*.*)|*.*"

                    .Filter = str_filter
                    ' The dialog is seeded with the current text, so it opens on that name.
                    .FileName = Txt_Log.Text

                    ' If the user cancels, the text box keeps its old value.
                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Txt_Log.Text = .FileName
                    End If
                End With


            End Using

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' コントロールの値セット
    ''' </summary>
    ''' <param name="BlnVal_Set">true:データセット / false:画面情報セット</param>
    ''' <remarks></remarks>
    Private Sub SetControl(ByVal BlnVal_Set As Boolean)

        ' For a Boolean, the ElseIf against True acts as a plain Else, so every call takes exactly
        ' one branch.
        Const BlnConst_Set As Boolean = True

        Try


            ' False copies the screen into the shared info, and True copies the shared info onto
            ' the screen.
            If BlnVal_Set = False Then
                '---------------------------------------------------------------------
                ' 画面情報セット
                '---------------------------------------------------------------------
                'データ退避
                Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Bln_LogFileName = Chk_Log.Checked
                Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName = Txt_Log.Text

            ElseIf BlnVal_Set = BlnConst_Set Then
                '---------------------------------------------------------------------
                ' データセット
                '---------------------------------------------------------------------
                Chk_Log.Checked = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Bln_LogFileName
                Txt_Log.Text = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Str_LogFileName

                'コントロール制御 - ログの有無でコントロールの使用可能を変えるため
                Call Chk_Log_CheckedChanged()

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' 通信ログの使用チェックボックスイベント。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Chk_Log_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Log.CheckedChanged
        Try

            Call Chk_Log_CheckedChanged()

        Catch ex As Exception
        End Try
    End Sub
    Private Sub Chk_Log_CheckedChanged()
        Try

            ' The text box and both buttons follow the check box, so a log path can be edited,
            ' browsed or opened only while logging is on.
            Dim BlnLogEnabled As Boolean = Chk_Log.Checked

            Txt_Log.Enabled = BlnLogEnabled
            Btn_Open_Log.Enabled = BlnLogEnabled
            Btn_Reference.Enabled = BlnLogEnabled

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' 起動確認
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Chk_PgRun_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_PgRun.CheckedChanged
        Try

            ' The instance is created and disposed at once, so any effect comes from the
            ' Cls_Main_Init constructor or its Dispose.
            Using cls As New Cls_Main_Init

            End Using

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' 送信ログを開く
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Btn_Open_Log_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Open_Log.Click
        Try

            'ログファイル
            Dim StrLogFileFullName As String = Me.Txt_Log.Text

            ' An empty or Nothing path does nothing.
            If Not String.IsNullOrEmpty(StrLogFileFullName) Then

                Using Cls_File As New NSDFile

                    If Cls_File.IsFile(StrLogFileFullName) Then
                        ' This line is reached only when IsFile reports the path as an existing
                        ' file; the path is handed to Process.Start.
                        Process.Start(StrLogFileFullName)
                    End If

                End Using

            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
