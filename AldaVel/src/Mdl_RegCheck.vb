' 製品登録チェック：常に「未登録」（試用版）と判定し、BlnPub_SampleProgramはFalseのままです。
' 登録キーの方式はこのソースにはありません。試用版ではスケジュールは3件まで登録できます。
''' <summary>起動時のコマンドライン・デバッグ確認・製品登録チェック</summary>
Public Module Mdl_RegCheck
    ''' <summary>起動時のコマンドライン（要素0は実行ファイル名）</summary>
    Public StrPub_PgCommandLineValue As String() = Nothing
    ''' <summary>コマンドラインの要素数</summary>
    Public IntPub_PgCommandLineValueCount As Integer
    ''' <summary>ログインボーダーに戻ってきたかの判断値</summary>
    Public IntPub_PgLoaderCheckValue_Minus1 As Integer
    ''' <summary>ログインボーダーからコマンドライン指定する値</summary>
    Public IntPub_PgLoaderSetNoValue_01 As Integer
    ''' <summary>
    ''' Like IntPub_PgLoaderSetNoValue_01, these slots are only declared here; nothing in this
    ''' module assigns or reads them.
    ''' </summary>
    Public IntPub_PgLoaderSetNoValue_02 As Integer
    Public IntPub_PgLoaderSetNoValue_03 As Integer
    Public IntPub_PgLoaderSetNoValue_04 As Integer
    ''' <summary>製品登録済みの場合True。常にFalse（試用版）</summary>
    Public BlnPub_SampleProgram As Boolean = False

    ''' <summary>デバッガーが接続されている場合True（呼出し元はプログラムを終了します）</summary>
    Public Function Fnc_IsRunDebug() As Boolean
        ' True only while a managed debugger is attached to this process.
        Return System.Diagnostics.Debugger.IsAttached
    End Function

    ''' <summary>製品登録チェック：常に未登録（試用版）と判定します</summary>
    ''' <remarks>引数は登録チェックの呼出し形式のまま受け取り、判定には使用しません</remarks>
    Public Sub Fnc_RegInputShow(ByVal DtmVal_Now As Date, ByVal IntVal_UpdateDate As Integer, ByVal IntVal_UpdateDateDummy As Integer, ByVal BlnVal_A As Boolean, ByVal BlnVal_B As Boolean, ByRef AlRef_LogOnUserList As System.Collections.ArrayList)
        ' Every argument is ignored, including the ByRef list. The only effect is to set the flag
        ' back to False, even if it was True before.
        BlnPub_SampleProgram = False
    End Sub
End Module
