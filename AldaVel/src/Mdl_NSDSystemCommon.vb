' Holds system-wide settings for the tool and yes/no checks that turn features on or off by table
' number.
Option Strict On
Option Explicit On

Module Mdl_NSDSystemCommon
    Friend CstClsStr_SystemName As String = "スケジュール自動メール送信ツール"

    Friend BlnCls_SystemServerDataFolderMyData As Boolean = True    '「サーバーデータのパラメータ取得」をマイデータ配下からの場合True
    Friend BlnCls_DataFolder_SelectDirect As Boolean = True         'クライアントデータフォルダー　-　親フォルダの取得
    '                                                               '　　　True：自動　or　コマンドライン　-　対象フォルダを直接指定可能する場合True
    '                                                               '　　　　　　　　　=> 選択された対象は親フォルダと仮定し、配下に「DeviceData」フォルダーを作成

#Region "有効なテーブルタイトルかの判定"
    ''' <summary>
    ''' The result is set to True inside Try. The four listed table numbers have empty Case bodies
    ''' and keep True; any other number reaches Case Else and returns False.
    ''' </summary>
    Public Function IsSystemUsedTable(ByVal IntVal_TableNo As NSDSystemTable.TableNo) As Boolean
        IsSystemUsedTable = False
        Try
            IsSystemUsedTable = True
            '移入対象となるテーブルとなるかを設定する
            Select Case IntVal_TableNo
                Case NSDSystemTable.TableNo.Tbl_ServerKanri
                Case NSDSystemTable.TableNo.Tbl_ClientKanri
                Case NSDSystemTable.TableNo.Tbl_ZipCode
                Case NSDSystemTable.TableNo.Tbl_MessageInfo

                Case Else
                    IsSystemUsedTable = False
            End Select
        Catch ex As Exception

        End Try
    End Function
#End Region
#Region "帳票機能が有効かどうか"
    ''' <summary>
    ''' Always returns False, so any caller that checks it treats this feature as switched off.
    ''' </summary>
    Public Function IsSystemUsedSaikenInfo() As Boolean
        IsSystemUsedSaikenInfo = False
    End Function

#End Region
End Module
