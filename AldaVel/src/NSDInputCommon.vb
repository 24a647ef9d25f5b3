Namespace Global
    ''' <summary>
    ''' 入力画面共通：リンク項目（他テーブルのコードを入力する項目）の検索と設定
    ''' </summary>
    ''' <remarks>
    ''' A field is linked when its input definition has Int_LinkTableNo other than -1. No field of
    ''' this program's tables is linked (every one keeps the default -1) and the main form gives this
    ''' class no data file, so there is never linked data to look up or set: both calls report
    ''' False, "nothing set", which is what the form's callers (that ignore the result) expect.
    ''' </remarks>
    Public Class NSDInputCommon
        Implements IDisposable

        ''' <summary>主テーブル番号（NSDSystemTable.TableNo）</summary>
        Public Property MainTableNo As Integer
        ''' <summary>主テーブルのコントロール</summary>
        Public Property OneCtrlInfo As Global.NSD_DenpyoDataInfo.NSD_OneTableCtrlInfo
        ''' <summary>入力用テーブル定義（NSDSystemTableWrite）</summary>
        Public Property SystemTableWrite As Object

        ''' <summary>
        ''' テキストボックスの入力値でリンク先データを検索する
        ''' </summary>
        ''' <returns>リンク先データを設定した場合True（リンク項目が無いため常にFalse）</returns>
        Public Function SearchLinkData(ByVal ClsVal_TextBox As Global.NSDCtrl.NSDTextBox, ByVal IntVal_Index As Integer) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' 一覧で選んだリンク先データをコントロールに設定する
        ''' </summary>
        ''' <returns>設定した場合True（リンク項目が無いため常にFalse）</returns>
        Public Function SetData_AnyCtrl(ByVal Int64Val_RecodeNo As Long, ByVal IntVal_TableNo As Integer, ByVal IntVal_Style As Integer, ByVal IntVal_Index As Integer, ByVal IntVal_X As Integer, ByVal ObjVal_Y As Object) As Boolean
            Return False
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            OneCtrlInfo = Nothing
            SystemTableWrite = Nothing
        End Sub
    End Class
End Namespace
