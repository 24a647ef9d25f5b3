''' <summary>
''' Holds system-wide settings for this tool and answers which system tables it uses.
''' IsSystemUsedTable returns True only for the server management, client management, zip code and
''' message info tables, and IsSystemUsedSaikenInfo always returns False.
''' </summary>
Module Mdl_CYRIBEXSystemCommon

    ''' <summary>
    ''' Display name of the tool. Main passes it to both SetSystemLProgramName and
    ''' System_Initialize, so a change here changes the name both of them receive.
    ''' </summary>
    Friend CstClsStr_SystemName As String = "スケジュール自動メール送信ツール"

    '------------------------------------------------------------------------------------------
    '   処理概要:   システムフォルダ直下(お知らせ情報等)ファイルを読み込みをMyData下に作成し行う？
    '   引数値:     Bln_SystemServerDataFolderMyData
    '               True    :システムフォルダ直下ファイルはデータフォルダ/ServerDataの下の
    '                        MyData下を使用
    '               False:共通フォルダ直下を使用
    '               
    '   戻り値:     
    '   備考:       RELATION情報の一部のファイルは"ServerData"に
    '               関するファイルを関連付けしているため
    '               あらかじめ"global"(全顧客テキスト以外のデータ用フォルダデフォルト値)と
    '               して作成されているため、"ServerData"を通しての読み込みにより
    '               管理が可能。
    '               従って、検索の際はgloBalの欄は検索のIGNOREにし、
    '               テキストのRELATIONには"ServerData"、"global"両方の結果を返すよう
    '               した方が管理が楽と考えられる。
    '               登録の際に"global"を設定することも出来るが、その場合は目的となる
    '               テキストからは参照できないため、"ServerData"の元で管理することを
    '               推奨する。
    '               なお、顧客固有のデータ(後々増える可能性のあるデータ)は"ClientData"以下の
    '               ClientDataにあたる部分に増やすべきである。
    '------------------------------------------------------------------------------------------
    Friend BlnCls_SystemServerDataFolderMyData As Boolean = True

    '------------------------------------------------------------------------------------------
    '   処理概要:   共通データフォルダ設定の際にダイアログを開く
    '   引数値:     
    '   戻り値:     
    '   備考:       Trueの場合指定フォルダのみ
    '               Falseの場合一つ上層まで自動設定
    '------------------------------------------------------------------------------------------
    Friend BlnCls_DataFolder_SelectDirect As Boolean = True

    '------------------------------------------------------------------------------------------
    '   処理概要:   共通システムテーブルに指定の番号が存在するかをチェック
    '               SystemTable用の定数STバージョン
    '   引数値：     IntVal_TableNo      チェックしたいテーブルNo
    '   戻り値:     True 存在 False  存在しない
    '------------------------------------------------------------------------------------------
    Function IsSystemUsedTable(ByVal IntVal_TableNo As CYRIBEXSystemTable.TableNo) As Boolean
        ' Default result, replaced by the Try body right away.
        IsSystemUsedTable = False
        Try
            ' The result is assumed True first. The listed Case branches are empty, so a match
            ' keeps this value and only Case Else resets it.
            IsSystemUsedTable = True
            Select Case IntVal_TableNo
                Case CYRIBEXSystemTable.TableNo.Tbl_ServerKanri
                Case CYRIBEXSystemTable.TableNo.Tbl_ClientKanri
                    ''更新スクリプト用
                Case CYRIBEXSystemTable.TableNo.Tbl_ZipCode
                ' Tbl_MessageInfo, the table Mdl_Main searches and writes back, is also reported
                ' as used.
                Case CYRIBEXSystemTable.TableNo.Tbl_MessageInfo
                Case Else
                    ' Any table number not listed above returns False, including a value outside
                    ' the enum.
                    IsSystemUsedTable = False
            End Select

        Catch ex As Exception
        Finally
        End Try
    End Function


    '------------------------------------------------------------------------------------------
    '   処理概要:   
    '   引数値:     
    '   戻り値：    True    :再訪問楽Dataについて使用するシステムの場合
    '               
    '------------------------------------------------------------------------------------------
    Function IsSystemUsedSaikenInfo() As Boolean
        ' Always returns False, because there is no condition to evaluate.
        IsSystemUsedSaikenInfo = False

    End Function

End Module
