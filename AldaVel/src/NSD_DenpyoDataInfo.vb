Namespace Global
    ''' <summary>
    ''' 伝票（入力画面）データ情報：テーブルごとの入力コントロールの集まり
    ''' </summary>
    Public Class NSD_DenpyoDataInfo

        ''' <summary>
        ''' 複数テーブルの入力コントロール情報（配列はすべてテーブル位置で対応する）
        ''' </summary>
        Public Class NSD_AnyTableOneCtrlInfo
            Implements IDisposable

            ''' <summary>テーブルごとのコントロール情報</summary>
            Public Cls_OneTableInfo As NSD_OneTableCtrlInfo()
            ''' <summary>テーブルを使用するか</summary>
            Public Bln_Used As Boolean()
            ''' <summary>テーブル番号（NSDSystemTable.TableNo）</summary>
            Public Int_TableNo As Integer()
            ''' <summary>表示中データのレコード番号（0は新規）</summary>
            Public Int64_DataRecodeNo As Long()
            ''' <summary>リンク項目のテキストインデックス</summary>
            Public Cls_LinkItemTextIndexNo As System.Collections.ArrayList()

            Public Sub Dispose() Implements IDisposable.Dispose
                ' An exception from one table's Dispose skips the remaining tables and leaves the
                ' arrays still assigned.
                Try
                    If Cls_OneTableInfo IsNot Nothing Then
                        For Each ClsInfo As NSD_OneTableCtrlInfo In Cls_OneTableInfo
                            ' Nothing entries are skipped, so unused table positions may stay
                            ' empty.
                            If ClsInfo IsNot Nothing Then ClsInfo.Dispose()
                        Next
                    End If
                    ' After disposal every array is Nothing, and code that reads them must check
                    ' for that first.
                    Cls_OneTableInfo = Nothing
                    Bln_Used = Nothing
                    Int_TableNo = Nothing
                    Int64_DataRecodeNo = Nothing
                    Cls_LinkItemTextIndexNo = Nothing
                Catch ex As Exception
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' 一テーブルの入力コントロール情報
        ''' </summary>
        ''' <remarks>
        ''' Cls_TextBox and Cls_CheckBox are indexed by the control index of the table's input
        ''' definition; Cls_CtrlList by the field index (one entry per field, Nothing for none).
        ''' </remarks>
        Public Class NSD_OneTableCtrlInfo
            Implements IDisposable

            ''' <summary>テキストボックス</summary>
            Public Cls_TextBox As Global.NSDCtrl.NSDTextBox()
            ''' <summary>チェックボックス</summary>
            Public Cls_CheckBox As Global.NSDCtrl.NSDCheckBox()
            ''' <summary>項目順のコントロール</summary>
            Public Cls_CtrlList As System.Collections.ArrayList
            ''' <summary>テキストボックス一覧</summary>
            Public Cls_TextBoxList As System.Collections.ArrayList
            ''' <summary>項目移動情報</summary>
            Public Cls_CtrlMoveInfo As Global.NSDControlMove.NSD_C_MoveInfo

            ''' <summary>ラッパーを解放する（フォームのコントロール自体はフォームが解放する）</summary>
            Public Sub Dispose() Implements IDisposable.Dispose
                ' An exception here stops the remaining wrappers from being disposed.
                Try
                    If Cls_TextBox IsNot Nothing Then
                        For Each ClsText As Global.NSDCtrl.NSDTextBox In Cls_TextBox
                            ' Each wrapper's own Dispose runs, and Nothing slots are skipped.
                            If ClsText IsNot Nothing Then ClsText.Dispose()
                        Next
                    End If
                    If Cls_CheckBox IsNot Nothing Then
                        For Each ClsCheck As Global.NSDCtrl.NSDCheckBox In Cls_CheckBox
                            If ClsCheck IsNot Nothing Then ClsCheck.Dispose()
                        Next
                    End If
                    If Cls_CtrlMoveInfo IsNot Nothing Then Cls_CtrlMoveInfo.Dispose()
                    Cls_TextBox = Nothing
                    Cls_CheckBox = Nothing
                    ' The list contents are not disposed here, only the references are dropped.
                    Cls_CtrlList = Nothing
                    Cls_TextBoxList = Nothing
                    Cls_CtrlMoveInfo = Nothing
                Catch ex As Exception
                End Try
            End Sub
        End Class

        ''' <summary>項目のコントロール種類</summary>
        Public Enum NSD_D_DDI_ITEM_CTRL_STYLE
            ''' <summary>
            ''' Style_Nothing is 0, so an unassigned value of this enum means the item has no
            ''' control.
            ''' </summary>
            Style_Nothing
            Style_TextBox
            Style_CheckBox
        End Enum
    End Class
End Namespace
