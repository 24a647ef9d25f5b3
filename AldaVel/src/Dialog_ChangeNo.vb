Option Explicit On

''' <summary>
''' Changes the number of the record shown on the calling form. The new number is entered
''' in Dialog_InputCode, which rejects a number that any record (also stopped or deleted) holds;
''' the record is then read, given the new number and written back under the same ID.
''' </summary>
Public Class Dialog_ChangeNo

    ' **********************************************************************************
    '   概　要  ：№の変更
    '   備　考  ：新しい№はDialog_InputCodeで入力し、同一№の有無もそこで判定する
    ' **********************************************************************************

    ''' <summary>変更するデータの種類</summary>
    Public Enum NSD_ChangeDataStyle
        ''' <summary>１テーブルのデータ</summary>
        Style_OneTableData
    End Enum

    '呼び出し元のフォーム
    Public Property MyParentForm As Form
    'タイトル名称
    Public Property TitleName As String
    '読込データID（テーブル毎）
    Public Property RecodeNoS As Long()
    '読込データID
    Public Property RecodeNo As Long
    'テーブルNo
    Public Property TableNo As NSDSystemTable.TableNo
    'ファイルNo（テーブル毎）
    Public Property FileNoS As NSDDataFile.NSD_FILE_NO()
    'ファイル情報
    Public Property FileInfo As NSDDataFile.NSD_DataFileInfo
    '変更するデータの種類
    Public Property ChangeDataStyle As NSD_ChangeDataStyle = NSD_ChangeDataStyle.Style_OneTableData

    '========================================================================================
    '   [  機能 ]   フォームロード処理
    '   [注意点]   現在の№を表示する
    '========================================================================================
    Private Sub Dialog_ChangeNo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The empty Catch swallows any error during load, so the dialog still opens with whatever
        ' labels and text were set before the error.
        Try
            If String.IsNullOrEmpty(Me.TitleName) = False Then Me.Text = Me.TitleName
            ' Both labels use the file's display name for its number field, so the wording follows
            ' whichever data file FileInfo describes.
            Me.Lbl_NowNo.Text = "現在の" & Me.FileInfo.CountSpecifyFieldDispName & "："
            Me.Lbl_Info.Text = "「変更」を押して、新しい" & Me.FileInfo.CountSpecifyFieldDispName & "を入力してください。"

            Dim ObjData As Object = Nothing
            ' The change count is not needed for display, so Nothing is passed in its place and
            ' whatever is returned there is discarded.
            If Me.ReadData(ObjData, Nothing) = True Then
                ' The current number is read by reflection. The record's type must have a field
                ' named FileInfo.CountSpecifyFieldName; if it does not, GetField returns Nothing
                ' and the resulting exception is swallowed, leaving the box empty.
                Me.Txt_NowNo.Text = CStr(ObjData.GetType().GetField(Me.FileInfo.CountSpecifyFieldName).GetValue(ObjData))
            End If

            'ウィンドウ表示位置
            Using ClsPosition As New NSDClass.NSD_WindowsStartPosition
                Call ClsPosition.SetPosition(Me, NSDClass.NSD_WindowsStartPosition.NSD_FORM_START_POSITION.POSITION_CENTER)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   変更ボタンクリック処理
    '   [注意点]   新しい№を入力して、データに書き込む
    '========================================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' The input dialog gets the same TableNo and FileInfo, so it works on the same file
            ' whose record will be rewritten here.
            Using FrmInput As New Dialog_InputCode
                With FrmInput
                    .TitleName = Me.FileInfo.CountSpecifyFieldDispName
                    .TableNo = CInt(Me.TableNo)
                    .FileInfo = Me.FileInfo
                    ' Any result other than OK, such as Cancel or closing the input dialog, leaves
                    ' the record unchanged and this dialog open.
                    If .ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                    ' The entered code is passed on as a string. ChangeRecodeNo stores it directly
                    ' into the number field, so that field must accept a String.
                    If Me.ChangeRecodeNo(.CodeNo) = True Then
                        NSDMsgBox(.TitleName & "を変更しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, Nothing)
                        ' An OK result tells the caller that the number changed, so the caller
                        ' knows to read the record again.
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    Else
                        ' On failure this dialog stays open, so the user can press 変更 again.
                        ' Exceptions from the input dialog or the write are caught by this handler
                        ' and end the click without a message.
                        NSDMsgBox(.TitleName & "の変更に失敗しました。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                    End If
                End With
            End Using
        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================
    '   [  機能 ]   キャンセルボタンクリック処理
    '   [注意点]
    '========================================================================================
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        'フォームを閉じる：キャンセル
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '========================================================================================
    '   [  機能 ]   変更するデータを読み込む
    '   [戻値]     True:読込成功
    '   [注意点]
    '========================================================================================
    Private Function ReadData(ByRef ObjRef_Data As Object, ByRef IntRef_ChangeCount As Integer) As Boolean
        Dim LngChangeNo() As Long = Nothing
        ' LngChangeNo is passed as Nothing and never read afterwards. Only the result, the record
        ' and the change count matter to the callers.
        Return ClsPub_DataFile.Read_DataFile(ObjRef_Data, IntRef_ChangeCount, Me.GetFileNo(), Me.RecodeNo, LngChangeNo)
    End Function

    '========================================================================================
    '   [  機能 ]   変更するデータのファイルNo
    '   [注意点]
    '========================================================================================
    Private Function GetFileNo() As NSDDataFile.NSD_FILE_NO
        ' Uses the first per-table file number when FileNoS has one, and otherwise
        ' FileInfo.FileNo. ReadData and ChangeRecodeNo both call this method, so the read and the
        ' write always target the same file.
        If Me.FileNoS IsNot Nothing AndAlso Me.FileNoS.Length > 0 Then Return Me.FileNoS(0)
        Return Me.FileInfo.FileNo
    End Function

    '========================================================================================
    '   [  機能 ]   データの№を変更して書き込む
    '   [戻値]     True:書込成功
    '   [注意点]   同じIDのまま書き込むので、呼び出し元はそのIDで読み直せる
    '========================================================================================
    Private Function ChangeRecodeNo(ByVal StrVal_NewNo As String) As Boolean
        ' Starts as False, so each early exit reports failure.
        ChangeRecodeNo = False
        Dim ObjData As Object = Nothing
        Dim IntChangeCount As Integer = 0
        ' The record is read again just before writing rather than reusing the copy read at load.
        ' This yields the current data and its change count. A failed read or a Nothing record
        ' stops the change.
        If Me.ReadData(ObjData, IntChangeCount) = False OrElse ObjData Is Nothing Then Exit Function

        '№を書き換える
        ObjData.GetType().GetField(Me.FileInfo.CountSpecifyFieldName).SetValue(ObjData, StrVal_NewNo)

        '書き込む
        Dim ObjDatas() As Object = {ObjData}
        ' The four arrays each hold one element and line up by index, which is enough for a
        ' single-table record (Style_OneTableData). The change count from the read above is passed
        ' back unchanged with the record.
        Dim IntChangeCounts() As Integer = {IntChangeCount}
        Dim IntFileNos() As NSDDataFile.NSD_FILE_NO = {Me.GetFileNo()}
        Dim LngReadDataIDs() As Long = {Me.RecodeNo}
        ' Write_DataFile's result becomes the return value. Its last argument is Nothing.
        ChangeRecodeNo = ClsPub_DataFile.Write_DataFile(ObjDatas, IntChangeCounts, IntFileNos, LngReadDataIDs, Nothing)
    End Function
End Class
