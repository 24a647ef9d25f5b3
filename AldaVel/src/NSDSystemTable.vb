' Defines the table metadata for two record kinds, schedule messages and postal codes, along with
' the record, mail account and mail address classes that are serialised to XML. Creating an
' NSDSystemTable runs the nested constructors through its field initializers. Each constructor
' turns a series of positional Object arrays into search, output and write item lists, and an
' element's position decides which field it fills. Init_WriteTableInfo then gathers the write
' lists into ClsPub_WriteTableItemListInfo by table number. The Get methods hand out the shared
' list instances, not copies, and Read_OutInfo and Write_OutInfo move output item arrays to and
' from XML files.
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Dispose only drops references to some public lists and to TableName, so members that read those
''' fields cannot be used after it.
''' </summary>
Public Class NSDSystemTable
    Implements IDisposable

    ''' <summary>
    ''' PGパラメータファイルデータフォルダ名称
    ''' </summary>
    Public CstClsStr_OutInfo_FolderName As String = "OutInfo"

    ''' <summary>
    ''' OutInfoファイル名称
    ''' </summary>
    ''' <remarks></remarks>
    Public CstClsStr_OutInfo_FileName As String = "O_LayoutInfo_"

    ''' <summary>
    ''' パターンリストファイル名称
    ''' </summary>
    ''' <remarks></remarks>
    Public CstClsStr_OutPatternList_FileName As String = "O_PatternList"

    ''' <summary>
    ''' 使用しているテーブルのDataFileNo一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public IntPub_TableFileNo() As NSDDataFile.NSD_FILE_NO = Nothing

    ''' <summary>
    ''' 出力情報クラス一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public ClsPub_OutInfoClassList As ArrayList = Nothing

    ''' <summary>
    ''' テーブル内アイテムリストクラス(書き込み用Items)
    ''' </summary>
    ''' <remarks></remarks>
    Public ClsPub_WriteTableItemListInfo() As NSDSystemTable.NSDWrite_ItemNames = Nothing

    ''' <summary>
    ''' 使用しているテーブル内アイテムの数 データファイルの情報をセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public IntPub_UsedHeaderCount As Integer = 0

    ''' <summary>
    ''' データの使用種類 名称 使用中
    ''' </summary>
    ''' <remarks></remarks>
    Private StrPrv_USED_DISP_NAME_OK As String = "使用中"

    ''' <summary>
    ''' データの使用種類 名称 停止中
    ''' </summary>
    ''' <remarks></remarks>
    Private StrPrv_USED_DISP_NAME_STOP As String = "停止中"

    ''' <summary>
    ''' データの使用種類 名称 削除
    ''' </summary>
    ''' <remarks></remarks>
    Private StrPrv_USED_DISP_NAME_DELETE As String = "削除"

    ''' <summary>
    ''' スケジュール№の最大桁数
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CstIntPub_MessageInfo_No_MaxLength As Integer = 8

    ''' <summary>
    ''' 郵便番号の最大桁数
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CstIntPub_ZipCode_No_MaxLength As Integer = 8

    ''' <summary>
    ''' The body does nothing; the work is done by the instance field initializers, which run before
    ''' it. They create TableName and the search, output and write info objects for both tables, and
    ''' each of those builds its item list in its own constructor. ClsPub_WriteTableItemListInfo
    ''' stays Nothing until Init_WriteTableInfo runs.
    ''' </summary>
    Public Sub New()
        Try
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' テーブル名称一覧
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDTableNameInfo
        ''' <summary>
        ''' 管理台帳
        ''' </summary>
        ''' <remarks></remarks>
        Public Tbl_Kanri As String = "管理台帳"

        ''' <summary>
        ''' --------------のテーブル
        ''' </summary>
        ''' <remarks></remarks>
        Public Tbl_MessageInfo As String = "スケジュール台帳"

        ''' <summary>
        ''' 郵便台帳
        ''' </summary>
        ''' <remarks></remarks>
        Public Tbl_ZipCode As String = "郵便番号台帳"

        ''' <summary>
        ''' テーブル没らから名称を戻す
        ''' </summary>
        ''' <param name="IntVal_TableNo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTableName(ByVal IntVal_TableNo As NSDSystemTable.TableNo) As String
            ' Maps a table number to its display name with a plain Select. A number with no case,
            ' such as Tbl_Unknown, leaves StrTableName as Nothing, and Nothing is what is
            ' returned.
            Dim StrTableName As String = Nothing
            Try
                Select Case IntVal_TableNo
                    ' Tbl_ServerKanri and Tbl_ClientKanri both resolve to the same Tbl_Kanri text,
                    ' so the name alone cannot tell those two tables apart.
                    Case NSDSystemTable.TableNo.Tbl_ServerKanri
                        StrTableName = Me.Tbl_Kanri
                    Case NSDSystemTable.TableNo.Tbl_ClientKanri
                        StrTableName = Me.Tbl_Kanri

                    ' Select Case compares values, and TableNo.MaxIndex has the same value, 3, as
                    ' Tbl_MessageInfo. Passing MaxIndex therefore also returns the schedule table
                    ' name.
                    Case NSDSystemTable.TableNo.Tbl_MessageInfo
                        StrTableName = Me.Tbl_MessageInfo
                    Case NSDSystemTable.TableNo.Tbl_ZipCode
                        StrTableName = Me.Tbl_ZipCode
                End Select

            Catch ex As Exception
            End Try
            Return StrTableName
        End Function
    End Class

    ''' <summary>
    ''' テーブルの名称を取得する為のインスタンス
    ''' </summary>
    ''' <remarks></remarks>
    Public TableName As New NSDTableNameInfo


    ''' <summary>
    ''' テーブル--------の検索関連の情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDSearch_MessageInfo
        ''' <summary>
        ''' The constructor below matches its loop counter against these members, so a member's
        ''' value is the Item index its row takes. For example, スケジュール№ lands at Item(0) and 期日種類 at
        ''' Item(3).
        ''' </summary>
        Public Enum NSD_SearchIndexNo
            Index_No
            Index_Subject
            Index_SenderAddress
            Index_DeadlineStyle
            Index_D_Month
            Index_Next_SenderYMD
            Index_Before_SenderYMD
            Index_UseKind
            Index_DataInputLastDay
            Index_ListColor
        End Enum

        ''' <summary>
        ''' Starts as Nothing and grows by one slot per loop pass. If the constructor throws, it
        ''' keeps whatever rows were added before the failure.
        ''' </summary>
        Public Item() As NSDSearch_ItemName = Nothing

        ''' <summary>
        ''' IntCount counts up from 0, and each count builds a six-element Object array. The first
        ''' count with no Case ends the loop, so the number of Case branches sets the length of
        ''' Item, and the counts must stay contiguous from 0. Any exception is swallowed by the
        ''' empty Catch.
        ''' </summary>
        Public Sub New()
            '配列宣言処理
            Try
                Dim IntCount As Integer = 0
                ' Style_All is 7, the sum of Style_HelpList 1, Style_DenpyouPrintList 2 and
                ' Style_OutList 4, so every row here is marked for all three lists.
                Dim ListStyle As NSDSearch_ItemName.NSDDispListStyle = NSDSearch_ItemName.NSDDispListStyle.Style_All
                While True
                    ' The explicit Nothing is needed. Visual Basic keeps a variable declared
                    ' inside a loop from one pass to the next unless its Dim has an initializer.
                    ' Without this reset, the deadline-style display table would be carried into
                    ' every later row by the If that attaches it.
                    Dim Arr_Obj As Object() = Nothing
                    Dim InfoDispData As NSDSearch_ItemName_DispDataInfo = Nothing

                    Select Case IntCount
                        ' Through the NSDSearch_ItemName constructor, the array positions fill
                        ' DispName, InsideName, DispWidth, MainDispName, SubDispName and
                        ' DispListStyle. Positions 6 onward are omitted, so SearchKeyDataStyle
                        ' falls back to 0 and InsideSearchStyle is built from the single field
                        ' name as 1.
                        Case NSD_SearchIndexNo.Index_No
                            '１：Index_No

                            Arr_Obj = New Object() {"スケジュール№", Mdl_Common.StrPub_Field_Name_No, 100, "", "", ListStyle}
                        Case NSD_SearchIndexNo.Index_Subject
                            '２：Index_Subject
                            Arr_Obj = New Object() {"件名", "Str_Subject", 100, "", "", ListStyle}
                        Case NSD_SearchIndexNo.Index_SenderAddress
                            '３：Index_SenderAddress
                            Arr_Obj = New Object() {"送信先", "Str_SenderAddress", 100, "", "", ListStyle}
                        Case NSD_SearchIndexNo.Index_DeadlineStyle
                            '４：Index_DeadlineStyle
                            Arr_Obj = New Object() {"期日種類", "Int_DeadlineStyle", 100, "", "", ListStyle}

                            ' Only the deadline-style row gets a display table, which turns the
                            ' stored number into a readable name. The table is attached to the
                            ' item after the row is created.
                            InfoDispData = New NSDSearch_ItemName_DispDataInfo
                            With InfoDispData
                                .DataCount = 3
                                ' ReDim Preserve on an array that is still Nothing simply creates
                                ' it. The three arrays therefore come out with DataCount elements,
                                ' indexes 0 to 2, and stay parallel.
                                ReDim Preserve .DataValue(.DataCount - 1)
                                ReDim Preserve .DispValue(.DataCount - 1)
                                ReDim Preserve .DispValueName(.DataCount - 1)

                                ' For each index, both the stored value and the shown value are
                                ' the index itself as text. For Index 1 that gives DataValue 1,
                                ' DispValue 1 and DispValueName 毎年x月x日. This relies on
                                ' NSD_Deadline_Style numbering its members 0, 1 and 2 in the same
                                ' order as the loop.
                                For Index As Integer = 0 To .DataCount - 1
                                    .DataValue(Index) = CStr(Index)
                                    .DispValue(Index) = Index.ToString
                                    Dim DispValueName As String = Nothing
                                    ' An Integer compared with enum members matches by value. An
                                    ' index with no matching member would leave DispValueName as
                                    ' Nothing in that slot.
                                    Select Case Index
                                        Case NSDTbl_MessageInfo.NSD_Deadline_Style.Style_SelectDay
                                            DispValueName = "指定日"
                                        Case NSDTbl_MessageInfo.NSD_Deadline_Style.Style_MonthDay
                                            DispValueName = "毎年x月x日"
                                        Case NSDTbl_MessageInfo.NSD_Deadline_Style.Style_Day
                                            DispValueName = "毎月x日"

                                    End Select
                                    .DispValueName(Index) = DispValueName

                                Next

                            End With
                        Case NSD_SearchIndexNo.Index_D_Month
                            '５：Index_D_Month
                            Arr_Obj = New Object() {"期日月", "Str_D_Month", 100, "", "", ListStyle}
                        Case NSD_SearchIndexNo.Index_Next_SenderYMD
                            '６：Index_Next_SenderYMD
                            Arr_Obj = New Object() {"次回送信年月日", "Str_Next_SenderYMD", 100, "", "", ListStyle}
                        Case NSD_SearchIndexNo.Index_Before_SenderYMD
                            '７：Index_Before_SenderYMD
                            Arr_Obj = New Object() {"前回送信年月日", "Str_Before_SenderYMD", 100, "", "", ListStyle}
                        ' Cases 7 and 8 are written as plain numbers rather than enum members. The
                        ' loop reaches count 9, finds no Case and leaves, so Item ends with nine
                        ' entries, indexes 0 to 8.
                        Case 7
                            '８：Index_DataInputLastDay
                            Arr_Obj = New Object() {"更新日", Mdl_Common.StrPub_Field_Name_DataInputLastDay, 100, "", "", ListStyle}
                        Case 8
                            '９：Index_ListColor
                            Arr_Obj = New Object() {"色", "Str_ListColor", 100, "", "", ListStyle}
                        Case Else
                            Exit While
                    End Select
                    ' Preserve keeps the rows built on earlier passes; a plain ReDim would clear
                    ' them and leave only the last row.
                    ReDim Preserve Me.Item(IntCount)
                    Me.Item(IntCount) = New NSDSearch_ItemName(Arr_Obj)
                    ' Only a row that built a display table gets one. DispDataInfo stays Nothing
                    ' on every other search item, so readers must check it before use.
                    If InfoDispData IsNot Nothing Then
                        Me.Item(IntCount).DispDataInfo = InfoDispData
                    End If
                    IntCount += 1
                End While
            Catch ex As Exception
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' テーブル中身 １。管理--------台帳 テーブル の検索ｱｲﾃﾑ情報
    ''' </summary>
    ''' <remarks></remarks>
    Public SearchMessageInfoName As New NSDSearch_MessageInfo


    ''' <summary>
    ''' テーブルの出力情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDOut_MessageInfoInfo
        ''' <summary>
        ''' Holds one NSDOut_ItemName per output column, in column order. GetOutInfoName returns the
        ''' object that owns this array and writes ConnectedTableNo and StyleNo into its items.
        ''' </summary>
        Public Items() As NSDOut_ItemName

        ''' <summary>
        ''' Each count builds a ten-element array. The NSDOut_ItemName constructor reads it as
        ''' OutName, InsideName, OutWidth, ColNo, DispName, RunNo, IntCls_ToStringNo, Format,
        ''' ExcelFormat and DefaultOnOff. The loop ends at the first count with no Case, so cases
        ''' must stay numbered from 0 without gaps, and the empty Catch keeps any rows made before
        ''' an exception.
        ''' </summary>
        Public Sub New()
            Try
                Dim IntCount As Integer = 0
                ' ColNo advances in step with IntCount and overwrites the -1 passed at position 3,
                ' so each item's ColNo equals its index in Items. For example, 件名 at count 2 gets
                ' ColNo 2.
                Dim ColNo As Integer = 0

                ' One helper serves every row that needs a value map, and each call on it returns
                ' a new map object.
                Dim InfoItemInfo As New NSDOut_ItemNameInfo
                While True
                    Dim Arr_Obj As Object() = Nothing
                    Dim InfoValueInfo As NSDOut_ItemName_ValueInfo = Nothing
                    ' Declared with an initializer inside the loop, so it resets to NotSet on
                    ' every pass. No Case assigns it, and it is copied into each item, so every
                    ' column in this list has NotSet alignment.
                    Dim Alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet
                    Select Case IntCount
                        Case 0

                            ' Text columns pass an empty Format, which the constructor turns into
                            ' Nothing, and ExcelFormat @. The final True is DefaultOnOff.
                            Arr_Obj = New Object() {"種類", "Int_MessageKind", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}

                        Case 1
                            Arr_Obj = New Object() {"スケジュール№", Mdl_Common.StrPub_Field_Name_No, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 2
                            Arr_Obj = New Object() {"件名", "Str_Subject", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 3
                            Arr_Obj = New Object() {"本文", "Str_Text", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 4
                            Arr_Obj = New Object() {"期日種類", "Int_DeadlineStyle", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 5
                            ' Date columns are the ones that carry formats: the .NET pattern
                            ' yyyy/MM/dd goes in Format and the separate pattern yyyy/m/d goes in
                            ' ExcelFormat.
                            Arr_Obj = New Object() {"期日-指定日", "Date_Day01", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "yyyy/MM/dd", "yyyy/m/d", True}
                        Case 6
                            Arr_Obj = New Object() {"期日-月", "Int_Day02_Month", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 7
                            Arr_Obj = New Object() {"期日-日", "Int_Day02_Day", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 8
                            Arr_Obj = New Object() {"期日年", "Str_D_Year", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 9
                            Arr_Obj = New Object() {"期日月", "Str_D_Month", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 10
                            Arr_Obj = New Object() {"期日の日", "Str_D_Day", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 11
                            Arr_Obj = New Object() {"送信有無①", "Bln_SenderDay01", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 12
                            Arr_Obj = New Object() {"送信日①", "Int_SenderDay01", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 13
                            Arr_Obj = New Object() {"送信有無②", "Bln_SenderDay02", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 14
                            Arr_Obj = New Object() {"送信日②", "Int_SenderDay02", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 15
                            Arr_Obj = New Object() {"送信有無③", "Bln_SenderDay03", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 16
                            Arr_Obj = New Object() {"送信日③", "Int_SenderDay03", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 17
                            Arr_Obj = New Object() {"送信有無④", "Bln_SenderDay04", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 18
                            Arr_Obj = New Object() {"送信日④", "Int_SenderDay04", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 19
                            Arr_Obj = New Object() {"次回送信年月日", "Str_Next_SenderYMD", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 20
                            Arr_Obj = New Object() {"次回送信月", "Str_Next_SenderMonth", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 21
                            Arr_Obj = New Object() {"次回送信日", "Str_Next_SenderDay", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 22
                            Arr_Obj = New Object() {"送信先", "Str_SenderAddress", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 23
                            Arr_Obj = New Object() {"送信先名", "Str_SenderName", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 24
                            Arr_Obj = New Object() {"前回送信年月日", "Str_Before_SenderYMD", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 25
                            Arr_Obj = New Object() {"メモ", Mdl_Common.StrPub_Field_Name_Memo, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 26
                            Arr_Obj = New Object() {"使用種類", Mdl_Common.StrPub_Field_Name_UseKind, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                            ' The usage column also gets a value map that turns NSD_DATA_USE_KIND
                            ' numbers into 使用中, 停止中 and 削除. The map is a new object per call, so
                            ' it is not shared with the postal list's map.
                            InfoValueInfo = InfoItemInfo.GetItemNameValueInfo_UseInfo
                        Case 27
                            ' Counts 27 and 28 both read the last-input date field. 更新日 shows the
                            ' date only and starts on. 更新日時 adds the time and passes False as
                            ' DefaultOnOff, so it starts switched off.
                            Arr_Obj = New Object() {"更新日", Mdl_Common.StrPub_Field_Name_DataInputLastDay, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "yyyy/MM/dd", "yyyy/m/d", True}
                        Case 28
                            Arr_Obj = New Object() {"更新日時", Mdl_Common.StrPub_Field_Name_DataInputLastDay, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "yyyy/MM/dd HH:mm:ss", "yyyy/m/d h:mm:ss", False}

                        ' Count 29 has no Case, so Items holds 29 columns, ColNo 0 to 28.
                        Case Else
                            Exit While
                    End Select
                    ReDim Preserve Me.Items(IntCount)
                    Me.Items(IntCount) = New NSDOut_ItemName(Arr_Obj)
                    ' Every row passes an empty DispName, so this always copies OutName. For
                    ' example, count 2 ends with DispName 件名.
                    If String.IsNullOrEmpty(Me.Items(IntCount).DispName) = True Then
                        Me.Items(IntCount).DispName = Me.Items(IntCount).OutName
                    End If
                    Me.Items(IntCount).ColNo = ColNo
                    If InfoValueInfo IsNot Nothing Then
                        Me.Items(IntCount).ValueInfo = InfoValueInfo
                    End If
                    Me.Items(IntCount).Alignment = Alignment

                    ColNo += 1
                    IntCount += 1
                End While

                InfoItemInfo = Nothing

            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' テーブルの出力情報
    ''' </summary>
    ''' <remarks></remarks>
    Public OutMessageInfoInfoName As New NSDOut_MessageInfoInfo

    ''' <summary>
    ''' テーブルの書き込み項目情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDWrite_MessageInfoInfo
        ''' <summary>
        ''' Holds one write item per input field of a schedule record, in the order the cases below
        ''' create them.
        ''' </summary>
        Public Items() As NSDWrite_ItemName

        ''' <summary>
        ''' Each count builds a seven-element array that NSDWrite_ItemName reads as DispWidth,
        ''' IndexNo, DataStyle, OtherCellChangeStyle, ChangeOtherCellNotInputString,
        ''' ChangeOtherCellNo and SourceOtherCellNo. Every row passes width 100, DataStyle 0,
        ''' STYLE_NotChange, False, and -1 for both link lists. IndexNo comes from
        ''' NSD_MessageInfo_TextIndex, while the array slot comes from the case number.
        ''' </summary>
        Public Sub New()
            Try
                Dim IntCount As Integer = 0

                While True
                    Dim Arr_Obj As Object() = Nothing

                    Select Case IntCount
                        Case 0
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_MessageKind, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}

                        Case 1
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_No, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 2
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Subject, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 3
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Text, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 4
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_DeadlineStyle, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 5
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Day01, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 6
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Day02_Month, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 7
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Day02_Day, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 8
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_D_Year, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 9
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_D_Month, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 10
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_D_Day, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 11
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay01, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 12
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderDay01, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 13
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay02, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 14
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderDay02, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 15
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay03, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 16
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderDay03, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 17
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Chk_SenderDay04, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 18
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderDay04, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 19
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Next_SenderYMD, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 20
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Next_SenderMonth, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 21
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Next_SenderDay, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 22
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderAddress, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 23
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_SenderName, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 24
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Before_SenderYMD, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 25
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_Memo, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 26
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_UseKind, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 27
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_MessageInfo_TextIndex.Txt_DataInputLastDay, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}

                        ' Count 28 has no Case, so Items ends with 28 entries.
                        Case Else
                            Exit While
                    End Select
                    ReDim Preserve Me.Items(IntCount)
                    ' Init_WriteTableInfo later takes this very array for table number
                    ' Tbl_MessageInfo and passes each item's IndexNo to GetTableFieldName.
                    Me.Items(IntCount) = New NSDWrite_ItemName(Arr_Obj)

                    IntCount += 1
                End While

            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' テーブルの書き込み項目情報
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteMessageInfoInfoName As New NSDWrite_MessageInfoInfo


    ''' <summary>
    ''' テーブル　郵便台帳 付番ｼｽﾃﾑ テーブル の検索ｱｲﾃﾑ情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDSearch_ZipCode
        ''' <summary>
        ''' As in the schedule search list, each member's value is the Item index of the row the
        ''' constructor builds for it.
        ''' </summary>
        Public Enum NSD_SearchIndexNo
            Index_ZipCode
            Index_Address1
            Index_Bikou
            Index_Ken
            Index_City
            Index_Town
            Index_KoukyouCode
            Index_Memo
            Index_UseKind
            Index_DataInputLastDay
        End Enum

        Public Item() As NSDSearch_ItemName = Nothing

        ''' <summary>
        ''' Uses the same count-until-no-Case loop as the schedule search list. Here every Case is
        ''' an enum member, so all ten members map to a row and Item ends with ten entries.
        ''' </summary>
        Public Sub New()
            '配列宣言処理
            Try
                Dim IntCount As Integer = 0
                Dim ListStyle As NSDSearch_ItemName.NSDDispListStyle = NSDSearch_ItemName.NSDDispListStyle.Style_All
                ' Style_Unknown is 0, with no bits set, so rows built with it are marked for none
                ' of the three lists. The last four rows use it.
                Dim NonListStyle As NSDSearch_ItemName.NSDDispListStyle = NSDSearch_ItemName.NSDDispListStyle.Style_Unknown
                While True
                    Dim Arr_Obj As Object() = Nothing
                    ' Its initializer resets it to Style_Normal on each pass, so only the postal
                    ' code row, which sets Style_ZipCode, differs.
                    Dim ZipCodeDispStyle As NSDOutDispStyle = NSDOutDispStyle.Style_Normal
                    Select Case IntCount
                        Case NSD_SearchIndexNo.Index_ZipCode
                            '１：Index_ZipCode
                            Arr_Obj = New Object() {"郵便番号", "Str_ZipCode", 70, "", "", ListStyle}
                            ZipCodeDispStyle = NSDOutDispStyle.Style_ZipCode

                        ' The inside name for the address row joins three fields with +. The
                        ' NSDSearch_ItemName constructor splits it and builds InsideSearchStyle
                        ' 1+1+1, one 1 for each non-blank part.
                        Case NSD_SearchIndexNo.Index_Address1
                            '２：Index_Address1
                            Arr_Obj = New Object() {"住所", "Str_Ken+Str_City+Str_Town", 380, "", "", ListStyle}
                        Case NSD_SearchIndexNo.Index_Bikou
                            '３：Index_Bikou
                            Arr_Obj = New Object() {"備考", "Str_Bikou", 120, "", "", ListStyle}

                        Case NSD_SearchIndexNo.Index_Ken
                            Arr_Obj = New Object() {"都道府県", "Str_Ken", 70, "", "", ListStyle}

                        Case NSD_SearchIndexNo.Index_City
                            Arr_Obj = New Object() {"市町村", "Str_City", 80, "", "", ListStyle}

                        Case NSD_SearchIndexNo.Index_Town
                            Arr_Obj = New Object() {"町域", "Str_Town", 100, "", "", ListStyle}

                        Case NSD_SearchIndexNo.Index_KoukyouCode
                            Arr_Obj = New Object() {"全国地方公共団体コード", "Str_KoukyouCode", 100, "", "", NonListStyle}

                        Case NSD_SearchIndexNo.Index_Memo
                            Arr_Obj = New Object() {"メモ", Mdl_Common.StrPub_Field_Name_Memo, 100, "", "", NonListStyle}
                        Case NSD_SearchIndexNo.Index_UseKind
                            Arr_Obj = New Object() {"使用種類", Mdl_Common.StrPub_Field_Name_UseKind, 100, "", "", NonListStyle}
                        Case NSD_SearchIndexNo.Index_DataInputLastDay
                            Arr_Obj = New Object() {"更新日", Mdl_Common.StrPub_Field_Name_DataInputLastDay, 100, "", "", NonListStyle}
                        Case Else
                            Exit While
                    End Select

                    ReDim Preserve Me.Item(IntCount)
                    Me.Item(IntCount) = New NSDSearch_ItemName(Arr_Obj)

                    ' DispDataStyle is not among the six array positions, so it is set here after
                    ' construction, for every row.
                    With Me.Item(IntCount)
                        .DispDataStyle = ZipCodeDispStyle
                    End With
                    IntCount += 1
                End While
            Catch ex As Exception

            End Try
        End Sub

    End Class

    ''' <summary>
    ''' テーブル郵便台帳 付番ｼｽﾃﾑ情報テーブル の検索ｱｲﾃﾑ情報
    ''' </summary>
    ''' <remarks></remarks>
    Public SearchZipCodeInfoName As New NSDSearch_ZipCode

    ''' <summary>
    ''' テーブル 郵便台帳付番ｼｽﾃﾑテーブルの情報出力
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDOut_ZipCodeInfo
        ''' <summary>
        ''' Output column list for postal code records, built the same way as the schedule output
        ''' list.
        ''' </summary>
        Public Items() As NSDOut_ItemName

        ''' <summary>
        ''' Uses the same ten-position rows and count-until-no-Case loop as NSDOut_MessageInfoInfo.
        ''' Unlike that class, it never assigns Alignment, so its items keep the NSDOut_ItemName
        ''' default NotSet. Count 13 has no Case, so Items ends with 13 columns, ColNo 0 to 12.
        ''' </summary>
        Public Sub New()
            Try
                Dim IntCount As Integer = 0
                Dim ColNo As Integer = 0

                Dim InfoItemInfo As New NSDOut_ItemNameInfo
                While True
                    Dim Arr_Obj As Object() = Nothing
                    Dim InfoValueInfo As NSDOut_ItemName_ValueInfo = Nothing
                    Select Case IntCount
                        Case 0
                            '１：Index_ZipCode

                            Arr_Obj = New Object() {"郵便番号", "Str_ZipCode", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}

                        Case 1
                            Arr_Obj = New Object() {"全国地方公共団体コード", "Str_KoukyouCode", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}

                        Case 2
                            Arr_Obj = New Object() {"都道府県名", "Str_Ken", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}

                        Case 3
                            Arr_Obj = New Object() {"市町村名", "Str_City", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}

                        Case 4
                            Arr_Obj = New Object() {"町域名", "Str_Town", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}

                        Case 5
                            Arr_Obj = New Object() {"都道府県名(カナ)", "Str_K_Ken", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 6
                            Arr_Obj = New Object() {"市町村名(カナ)", "Str_K_City", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 7
                            Arr_Obj = New Object() {"町域名(カナ)", "Str_K_Town", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}

                        Case 8
                            Arr_Obj = New Object() {"備考", "Str_Bikou", -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 9
                            Arr_Obj = New Object() {"メモ", Mdl_Common.StrPub_Field_Name_Memo, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                        Case 10
                            Arr_Obj = New Object() {"使用種類", Mdl_Common.StrPub_Field_Name_UseKind, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "", "@", True}
                            ' The usage column gets its own three-entry map from the helper; the
                            ' map is a new object, not the one held by the schedule list.
                            InfoValueInfo = InfoItemInfo.GetItemNameValueInfo_UseInfo
                        Case 11
                            Arr_Obj = New Object() {"更新日", Mdl_Common.StrPub_Field_Name_DataInputLastDay, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "yyyy/MM/dd", "yyyy/m/d", True}
                        Case 12
                            ' As in the schedule list, the date-and-time variant of the last-input
                            ' date is the only column that starts switched off.
                            Arr_Obj = New Object() {"更新日時", Mdl_Common.StrPub_Field_Name_DataInputLastDay, -1, -1, "", NSD_OutItemRunStyle.Run_Normal, 0, "yyyy/MM/dd HH:mm:ss", "yyyy/m/d h:mm:ss", False}
                        Case Else
                            Exit While
                    End Select
                    ReDim Preserve Me.Items(IntCount)
                    Me.Items(IntCount) = New NSDOut_ItemName(Arr_Obj)
                    If String.IsNullOrEmpty(Me.Items(IntCount).DispName) = True Then
                        Me.Items(IntCount).DispName = Me.Items(IntCount).OutName
                    End If
                    Me.Items(IntCount).ColNo = ColNo
                    If InfoValueInfo IsNot Nothing Then
                        Me.Items(IntCount).ValueInfo = InfoValueInfo
                    End If

                    ColNo += 1
                    IntCount += 1
                End While
                InfoItemInfo = Nothing
            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' テーブル 郵便台帳付番ｼｽﾃﾑテーブルの情報出力
    ''' </summary>
    ''' <remarks></remarks>
    Public OutZipCodeInfoName As New NSDOut_ZipCodeInfo


    ''' <summary>
    ''' テーブルの書き込み項目情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDWrite_ZipCodeInfo
        Public Items() As NSDWrite_ItemName

        ''' <summary>
        ''' Builds twelve rows, counts 0 to 11, each like the schedule write rows and with no linked
        ''' fields. The IndexNo values come from NSD_ZipCode_TextIndex.
        ''' </summary>
        Public Sub New()
            Try
                Dim IntCount As Integer = 0

                While True
                    Dim Arr_Obj As Object() = Nothing

                    Select Case IntCount
                        Case 0
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_ZipCode, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 1
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_KoukyouCode, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 2
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_Ken, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 3
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_City, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 4
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_Town, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}

                        Case 5
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_K_Ken, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 6
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_K_City, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 7
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_K_Town, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}

                        Case 8
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_Bikou, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 9
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_Memo, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 10
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_UseKind, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case 11
                            Arr_Obj = New Object() {100, NSDSystemTableWrite.NSD_ZipCode_TextIndex.Txt_DataInputLastDay, 0, NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange, False, -1, -1}
                        Case Else
                            Exit While
                    End Select
                    ReDim Preserve Me.Items(IntCount)
                    Me.Items(IntCount) = New NSDWrite_ItemName(Arr_Obj)
                    IntCount += 1
                End While
            Catch ex As Exception
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' テーブルの書き込み項目情報
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteZipCodeInfoName As New NSDWrite_ZipCodeInfo


    ''' <summary>
    ''' テーブルに登録できるスケールの最大値
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TableMaxCount
        ''' <summary>
        ''' PBインフォテーブル
        ''' </summary>
        ''' <remarks></remarks>
        Tbl_PBInfo = 0

        ''' <summary>
        ''' 担当者テーブル
        ''' </summary>
        ''' <remarks></remarks>
        Tbl_Tantousya = 0

    End Enum

    ''' <summary>
    ''' テーブルの種類
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TableNo

        ''' <summary>
        ''' テーブル未定義
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlEnum("-1")> Tbl_Unknown = -1

        ''' <summary>
        ''' サーバー／クライアント　管理台帳テーブル
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlEnum("0")> Tbl_ServerKanri = 0

        ''' <summary>
        ''' サーバー／クライアント　管理台帳テーブル
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlEnum("1")> Tbl_ClientKanri = 1
        ''' <summary>
        ''' 郵便台帳テーブル
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlEnum("2")> Tbl_ZipCode = 2

        ''' <summary>
        ''' スケジュール台帳
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlEnum("3")> Tbl_MessageInfo = 3

        ''' <summary>
        ''' MaxIndex has no XmlEnum attribute and has the same value, 3, as Tbl_MessageInfo.
        ''' Init_WriteTableInfo sizes its per-table array with it, so table numbers above MaxIndex
        ''' get no slot there. The XmlEnum attributes on the other members make the serializer write
        ''' their numbers, such as 2 for Tbl_ZipCode, instead of member names.
        ''' </summary>
        MaxIndex = 3

    End Enum

    ''' <summary>
    ''' 検索時の表示スタイル
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum NSDOutDispStyle
        Style_Normal = 0
        ''' <summary>
        ''' Only the postal code search row uses Style_ZipCode; every other search item keeps
        ''' Style_Normal.
        ''' </summary>
        Style_ZipCode = 1
    End Enum

    ''' <summary>
    ''' 出力項目の処理スタイル
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum NSD_OutItemRunStyle
        Run_Normal = 0
        Run_DummyItem = 1
        Run_CountNo = 2
        ''' <summary>
        ''' MaxIndex shares the value 2 with Run_CountNo, while Run_Fix, 10001, lies beyond it. The
        ''' non-numeric branch of the NSDOut_ItemName constructor accepts only the three values 0 to
        ''' 2 and turns anything else into Run_Normal.
        ''' </summary>
        MaxIndex = 2
        Run_Fix = 10001
    End Enum

    ''' <summary>
    ''' 出力項目の値変換スタイル
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum NSD_OutItemValueStyle
        ''' <summary>
        ''' Value_ChangeInsideNoToDispValue is used by the four fixed-map helpers in
        ''' NSDOut_ItemNameInfo. Value_GetLinkData is set by GetItemNameValueInfo_LinkData.
        ''' </summary>
        Value_ChangeInsideNoToDispValue = 0
        Value_GetLinkData = 1
        Value_NoCount = 2
    End Enum

    ''' <summary>
    ''' データの使用状態を変更する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetUsedDispName(ByVal BlnVal_SetAndGet As Boolean, ByVal IntVal_Kind As NSDDataFile.NSD_DATA_USE_KIND, ByRef StrRef_DispName As String)
        ' Reads or replaces one of the three usage display names. With BlnVal_SetAndGet False, the
        ' name for IntVal_Kind is copied into StrRef_DispName; otherwise StrRef_DispName is stored
        ' as the new name. A kind with no Case changes nothing and leaves StrRef_DispName as the
        ' caller passed it.
        Const BlnSet As Boolean = True
        Try
            '取得設定スタイルごとに分岐
            If BlnVal_SetAndGet = False Then
                '使用状態の名称を取得
                Select Case IntVal_Kind
                    Case NSDDataFile.NSD_DATA_USE_KIND.USE_OK
                        StrRef_DispName = Mdl_LowLevelFunction.CloneStringValue(Me.StrPrv_USED_DISP_NAME_OK)
                    Case NSDDataFile.NSD_DATA_USE_KIND.USE_STOP
                        StrRef_DispName = Mdl_LowLevelFunction.CloneStringValue(Me.StrPrv_USED_DISP_NAME_STOP)
                    Case NSDDataFile.NSD_DATA_USE_KIND.USE_DELETE
                        StrRef_DispName = Mdl_LowLevelFunction.CloneStringValue(Me.StrPrv_USED_DISP_NAME_DELETE)
                End Select
            ElseIf BlnVal_SetAndGet = BlnSet Then
                '使用状態の名称を設定
                Select Case IntVal_Kind
                    Case NSDDataFile.NSD_DATA_USE_KIND.USE_OK
                        ' Only these private fields change. GetItemNameValueInfo_UseInfo builds
                        ' its map from its own literals, so output value maps keep the original
                        ' three names.
                        Me.StrPrv_USED_DISP_NAME_OK = Mdl_LowLevelFunction.CloneStringValue(StrRef_DispName)
                    Case NSDDataFile.NSD_DATA_USE_KIND.USE_STOP
                        Me.StrPrv_USED_DISP_NAME_STOP = Mdl_LowLevelFunction.CloneStringValue(StrRef_DispName)
                    Case NSDDataFile.NSD_DATA_USE_KIND.USE_DELETE
                        Me.StrPrv_USED_DISP_NAME_DELETE = Mdl_LowLevelFunction.CloneStringValue(StrRef_DispName)
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' ﾊﾟﾀｰﾝﾌｧｲﾙ名を取得する処理
    ''' </summary>
    ''' <param name="IntVal_FileNo"></param>
    ''' <param name="IntVal_DataStyleNo">
    ''' IntVal_FileNoのTypeNo
    ''' </param>
    ''' <param name="BlnVal_GetFileNameOrFolderName">
    ''' True ファイル名側を取得
    ''' False フォルダ名側を取得
    ''' </param>
    ''' <returns>取得されるファイルパス</returns>
    ''' <remarks></remarks>
    Public Function GetPatternFileName(ByVal IntVal_FileNo As Integer, _
                                      ByVal IntVal_DataStyleNo As Integer, _
                            Optional StrVal_FileName As String = Nothing, _
                            Optional ByVal BlnVal_GetFileNameOrFolderName As Boolean = True) As String
        ' Builds, from the global client data folder, either the folder that holds one data file's
        ' patterns or the full path of a pattern file inside it. Nothing is checked on disk.
        Dim StrPatternPath As String = Nothing
        Try
            ' Adds a separator only when the folder lacks one, so a folder D and a folder D\ both
            ' become D\ before OutInfo is appended.
            Dim PgFolder As String = ClsPub_PgInfo.Str_SystemClientDataFolder
            If PgFolder.EndsWith(IO.Path.DirectorySeparatorChar) = False Then
                PgFolder &= IO.Path.DirectorySeparatorChar
            End If
            ' The folder name is read from the global ClsPub_Table rather than from Me, so only
            ' that instance's value affects the path.
            PgFolder &= ClsPub_Table.CstClsStr_OutInfo_FolderName

            ' IntVal_FileNo is cast to NSD_FILE_NO to index ClsPub_DataFile, and that entry's Name
            ' becomes the next folder level.
            Dim StrDataStyleFolder As String = PgFolder & IO.Path.DirectorySeparatorChar & ClsPub_DataFile(CType(IntVal_FileNo, NSDDataFile.NSD_FILE_NO)).Name


            Dim StrSetFileName As String = StrVal_FileName
            ' A Nothing or empty StrVal_FileName falls back to O_PatternList, the value of
            ' CstClsStr_OutPatternList_FileName.
            If String.IsNullOrEmpty(StrSetFileName) = True Then
                StrSetFileName = Me.CstClsStr_OutPatternList_FileName
            End If

            'データスタイルパスを取得

            Dim StrStylePath As String = StrDataStyleFolder
            ' When the entry's FileType has Length 1, no Type subfolder is added and
            ' IntVal_DataStyleNo is ignored; otherwise the style number picks the subfolder. With
            ' separator \, folder D, data file name F, a FileType of Length 2, style 1 and no file
            ' name, the result is D\OutInfo\F\Type1\O_PatternList.
            If ClsPub_DataFile(CType(IntVal_FileNo, NSDDataFile.NSD_FILE_NO)).FileType.Length = 1 Then
                If BlnVal_GetFileNameOrFolderName = True Then
                    StrStylePath &= IO.Path.DirectorySeparatorChar & StrSetFileName
                End If
            Else

                StrStylePath &= IO.Path.DirectorySeparatorChar & "Type" & IntVal_DataStyleNo.ToString
                ' With BlnVal_GetFileNameOrFolderName False the file name is left off, so the same
                ' example gives D\OutInfo\F\Type1.
                If BlnVal_GetFileNameOrFolderName = True Then
                    StrStylePath &= IO.Path.DirectorySeparatorChar & StrSetFileName
                End If
            End If

            StrPatternPath = StrStylePath
        Catch ex As Exception
        End Try
        ' StrPatternPath is assigned only after the whole path is built, so any
        ' exception returns Nothing rather than a partial path.
        Return StrPatternPath
    End Function

    ''' <summary>
    ''' 制御項目のテーブルからカラム名を取得してカラム位置を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Init_WriteTableInfo() As Boolean
        ' Fills ClsPub_WriteTableItemListInfo so that each slot's index is a table number and the
        ' slot holds that table's write items.
        Const BlnError As Boolean = False
        Try
            '配列の初期化
            ReDim ClsPub_WriteTableItemListInfo(TableNo.MaxIndex)

            ' The ReDim to TableNo.MaxIndex gives 4 slots, 0 to 3, and discards any earlier
            ' contents. Slots 0 and 1, the management tables, have no Case and stay Nothing; slot
            ' 2 takes the postal list and slot 3 the schedule list.
            For IntCount_TableNo As Integer = 0 To Me.ClsPub_WriteTableItemListInfo.Length - 1
                Dim InfoWriteItemName As NSDWrite_ItemNames = Nothing

                '該当のテーブル番号であれば書き込み項目リストを取得
                Select Case IntCount_TableNo
                    Case TableNo.Tbl_MessageInfo
                        InfoWriteItemName = New NSDWrite_ItemNames
                        ' The Items array is the one owned by WriteMessageInfoInfoName, not a
                        ' copy, so any change made to its items below is visible through both.
                        InfoWriteItemName.Items = Me.WriteMessageInfoInfoName.Items
                    Case TableNo.Tbl_ZipCode
                        InfoWriteItemName = New NSDWrite_ItemNames
                        InfoWriteItemName.Items = Me.WriteZipCodeInfoName.Items

                End Select


                '項目情報を設定する
                If InfoWriteItemName IsNot Nothing Then

                    'アイテムの番号を取得
                    ClsPub_SystemTableWrite.UsedHeaderCount = IntPub_UsedHeaderCount

                    ' The header count given to ClsPub_SystemTableWrite just above comes from
                    ' IntPub_UsedHeaderCount, so that field needs its value before this method
                    ' runs. Each item's table number, IndexNo, FieldInfo and DataStyle are then
                    ' passed to GetTableFieldName.
                    For IntCount_Item As Integer = 0 To InfoWriteItemName.Items.Length - 1
                        ClsPub_SystemTableWrite.GetTableFieldName(CType(IntCount_TableNo, TableNo), InfoWriteItemName.Items(IntCount_Item).IndexNo, InfoWriteItemName.Items(IntCount_Item).FieldInfo, InfoWriteItemName.Items(IntCount_Item).DataStyle)
                    Next

                    ' The slot is filled only after every item has been passed. An exception
                    ' inside the item loop leaves this slot Nothing and, through the outer Catch,
                    ' skips all later table numbers.
                    Me.ClsPub_WriteTableItemListInfo(IntCount_TableNo) = InfoWriteItemName
                End If

            Next

        Catch ex As Exception
        End Try
        ' BlnError is False, and it is returned on every path, including after a caught exception.
        Return BlnError
    End Function


    ''' <summary>
    ''' ﾃｰﾌﾞﾙ新規データインスタンスを取得
    ''' </summary>
    ''' <param name="IntVal_TableNo"></param>
    ''' <param name="IntVal_DataStyle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNewTableData(ByVal IntVal_TableNo As NSDSystemTable.TableNo, ByVal IntVal_DataStyle As Integer) As Object
        ' Returns a new, empty record for Tbl_MessageInfo only; every other table number,
        ' Tbl_ZipCode included, yields Nothing.
        Dim ClsNewData As Object = Nothing
        Try
            '無正常時はNothingを継続しかえすこと
            Select Case IntVal_TableNo

                Case TableNo.Tbl_MessageInfo
                    ClsNewData = New NSDTbl_MessageInfo


            End Select
        Catch ex As Exception
        End Try
        Return ClsNewData
    End Function
    ''' <summary>
    ''' ﾃｰﾌﾞﾙﾃﾞｰﾀ項目名情報を取得
    ''' </summary>
    ''' <param name="IntVal_TableNo"></param>
    ''' <param name="IntVal_DataStyle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSearchInfoNameItem(ByVal IntVal_TableNo As NSDSystemTable.TableNo, ByVal IntVal_DataStyle As Integer) As NSDSystemTable.NSDSearch_ItemName()

        Dim InfoSearchItemName() As NSDSystemTable.NSDSearch_ItemName = Nothing
        Try
            '無正常時はNothingを継続しかえすこと
            Select Case IntVal_TableNo

                Case NSDSystemTable.TableNo.Tbl_MessageInfo
                    ' Returns the live Item array of SearchMessageInfoName, not a copy, so a
                    ' caller that edits an element changes it for every later caller. Other table
                    ' numbers yield Nothing.
                    InfoSearchItemName = Me.SearchMessageInfoName.Item

            End Select
        Catch ex As Exception
        End Try
        Return InfoSearchItemName

    End Function
    ''' <summary>
    ''' ﾃｰﾌﾞﾙﾃﾞｰﾀ項目名情報を取得
    ''' </summary>
    ''' <param name="IntVal_TableNo"></param>
    ''' <param name="IntVal_DataStyle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOutInfoName(ByVal IntVal_TableNo As NSDSystemTable.TableNo, ByVal IntVal_DataStyle As Integer) As Object
        Dim ClsOutInfo As Object = Nothing
        ' IntType never changes from 0, so every item's StyleNo is set to 0.
        Dim IntType As Integer = 0
        Try
            '無正常時はNothingを継続しかえすこと
            Select Case IntVal_TableNo

                Case NSDSystemTable.TableNo.Tbl_MessageInfo
                    ClsOutInfo = Me.OutMessageInfoInfoName

            End Select
            If ClsOutInfo IsNot Nothing Then
                ' ClsOutInfo is typed Object, so Items is reached by late binding. Any object
                ' returned from the Select must expose an Items array of NSDOut_ItemName.
                If ClsOutInfo.Items IsNot Nothing Then
                    For IntCount As Integer = 0 To ClsOutInfo.Items.Length - 1
                        Dim InfoOutItem As NSDSystemTable.NSDOut_ItemName = ClsOutInfo.Items(IntCount)
                        ' These writes go into the shared OutMessageInfoInfoName instance on every
                        ' call, so its items keep the last table number and style written.
                        InfoOutItem.ConnectedTableNo = IntVal_TableNo
                        InfoOutItem.StyleNo = IntType
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        ' Returns the same object on each call for a given table, or Nothing for a table number
        ' with no Case.
        Return ClsOutInfo
    End Function

    ''' <summary>
    ''' 出力情報のテスト処理
    ''' </summary>
    ''' <param name="StrVal_InfoFileName"></param>
    ''' <return>
    ''' 実行成功したらTrueを返す
    ''' </return>
    ''' <remarks></remarks>
    Public Function Read_OutInfo(ByVal StrVal_InfoFileName As String, ByRef ClsRef_Info As Object) As Boolean
        ' The Using block disposes the XML helper even though Return leaves from inside it. The
        ' helper's own result is returned, and only an exception falls through to False. The type
        ' passed is NSDOut_ItemName(), the same type Write_OutInfo writes.
        Const BlnError As Boolean = False
        Try
            Using ClsXmlControl As New NSDFile.NSDXmlFile
                Return ClsXmlControl.ReadXmlFile(StrVal_InfoFileName, GetType(NSDOut_ItemName()), ClsRef_Info)
            End Using
        Catch ex As Exception
        End Try
        Return BlnError
    End Function

    ''' <summary>
    ''' 出力情報のテスト出力処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Write_OutInfo(ByVal StrVal_InfoFileName As String, ByVal ClsVal_Info As Object)
        Try
            Using ClsXmlControl As New NSDFile.NSDXmlFile
                ' ClsVal_Info is late bound and must expose Items. Only that array is written,
                ' typed NSDOut_ItemName(), so reading the file back gives a bare item array rather
                ' than the owning object. Exceptions end in the empty Catch, so the caller gets no
                ' sign of failure.
                Call ClsXmlControl.WriteXmlFile(StrVal_InfoFileName, GetType(NSDOut_ItemName()), ClsVal_Info.Items)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 検索項目情報クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDSearch_ItemName
        ''' <summary>
        ''' 表示名
        ''' </summary>
        ''' <remarks></remarks>
        Public DispName As String = Nothing

        ''' <summary>
        ''' テーブル中に記録されている名称 ＋区切りで複数指定
        ''' </summary>
        ''' <remarks></remarks>
        Public InsideName As String = Nothing

        ''' <summary>
        ''' 表示幅
        ''' </summary>
        ''' <remarks></remarks>
        Public DispWidth As Integer = 0

        ''' <summary>
        ''' Filled from array position 3; every search row here passes an empty string, as it does
        ''' for SubDispName at position 4.
        ''' </summary>
        Public MainDispName As String = Nothing

        Public SubDispName As String = Nothing

        ''' <summary>
        ''' 表示するリストの種類
        ''' </summary>
        ''' <remarks></remarks>
        Public DispListStyle As NSDDispListStyle = NSDDispListStyle.Style_All

        ''' <summary>
        ''' A short array leaves it Nothing, and the array constructor then replaces it with 0 at
        ''' the end.
        ''' </summary>
        Public SearchKeyDataStyle As String = Nothing

        ''' <summary>
        ''' ヘルプリストのテーブル番号
        ''' </summary>
        ''' <remarks></remarks>
        Public HelpListTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_Unknown

        Public HelpValueField As String = Nothing

        ''' <summary>
        ''' Built from InsideName as one 1 for each non-blank + part, unless array position 9
        ''' overrides it.
        ''' </summary>
        Public InsideSearchStyle As String = Nothing

        ''' <summary>
        ''' 検索時の表示スタイル
        ''' </summary>
        ''' <remarks></remarks>
        Public DispDataStyle As NSDOutDispStyle = NSDOutDispStyle.Style_Normal

        Public SettingLength As String = Nothing

        Public HelpReturnValueField As String = Nothing

        ''' <summary>
        ''' 値の表示変換情報
        ''' </summary>
        ''' <remarks></remarks>
        Public DispDataInfo As NSDSearch_ItemName_DispDataInfo = Nothing

        ''' <summary>
        ''' Values 1, 2 and 4 are single bits, and Style_All, 7, is all three together;
        ''' Style_Unknown, 0, means none.
        ''' </summary>
        Public Enum NSDDispListStyle
            Style_Unknown = 0
            Style_HelpList = 1
            Style_DenpyouPrintList = 2
            Style_OutList = 4
            Style_All = 7
        End Enum

        Public Sub New()
            Try
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Each array position fills one field, from 0 for DispName to 12 for HelpReturnValueField.
        ''' Positions past the array's end keep their defaults, and positions beyond 12 are ignored.
        ''' Any exception skips the remaining positions and also the default for SearchKeyDataStyle
        ''' below, which sits in the same Try.
        ''' </summary>
        Public Sub New(ByVal Obj_Data As Object())
            Try
                For IntCount As Integer = 0 To Obj_Data.Length - 1
                    Select Case IntCount
                        Case 0
                            Me.DispName = CStr(Obj_Data(IntCount))
                        Case 1
                            Me.InsideName = CStr(Obj_Data(IntCount))
                            ' InsideName may list several fields joined by +, and each non-blank
                            ' part adds a 1 to InsideSearchStyle, so Str_Ken+Str_City+Str_Town
                            ' gives 1+1+1. A Nothing at position 1 makes Split throw, and the
                            ' Catch then skips every later position.
                            Dim StrInsideNames() As String = Me.InsideName.Split("+"c)
                            For IntCount_Name As Integer = 0 To StrInsideNames.Length - 1
                                ' Parts that are empty or only spaces add nothing, so A++B gives
                                ' 1+1 rather than 1+1+1.
                                If String.IsNullOrEmpty(StrInsideNames(IntCount_Name)) = False AndAlso String.IsNullOrEmpty(StrInsideNames(IntCount_Name).Trim) = False Then
                                    If String.IsNullOrEmpty(Me.InsideSearchStyle) = False Then
                                        Me.InsideSearchStyle &= "+"
                                    End If
                                    Me.InsideSearchStyle &= "1"
                                End If
                            Next
                        Case 2
                            ' CInt throws on a non-numeric width, and the Catch then leaves
                            ' positions 3 onward unset.
                            Me.DispWidth = CInt(Obj_Data(IntCount))
                        Case 3
                            Me.MainDispName = CStr(Obj_Data(IntCount))
                        Case 4
                            Me.SubDispName = CStr(Obj_Data(IntCount))
                        Case 5
                            Me.DispListStyle = CType(Mdl_LowLevelFunction.ConvertInt32(Obj_Data(IntCount)), NSDDispListStyle)
                        Case 6
                            Me.SearchKeyDataStyle = CStr(Obj_Data(IntCount))
                        Case 7
                            ' Only numeric values are taken; anything else keeps Tbl_Unknown.
                            If Obj_Data(IntCount) IsNot Nothing AndAlso IsNumeric(Obj_Data(IntCount)) = True Then
                                Me.HelpListTableNo = CType(Obj_Data(IntCount), NSDSystemTable.TableNo)
                            End If
                        Case 8
                            Me.HelpValueField = CStr(Obj_Data(IntCount))
                        Case 9
                            ' Runs after position 1 has built InsideSearchStyle, so a value here
                            ' replaces that result entirely.
                            Me.InsideSearchStyle = CStr(Obj_Data(IntCount))
                        Case 10
                            Me.DispDataStyle = CType(Mdl_LowLevelFunction.ConvertInt32(Obj_Data(IntCount)), NSDOutDispStyle)
                        Case 11
                            Me.SettingLength = CStr(Obj_Data(IntCount))
                        Case 12
                            Me.HelpReturnValueField = CStr(Obj_Data(IntCount))
                    End Select
                Next
                ' After a normal construction SearchKeyDataStyle is never Nothing; the six-element
                ' rows in this class all end up with 0.
                If Me.SearchKeyDataStyle Is Nothing Then
                    Me.SearchKeyDataStyle = "0"
                End If
            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' 検索項目の値表示情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDSearch_ItemName_DispDataInfo
        ''' <summary>
        ''' 値の数
        ''' </summary>
        ''' <remarks></remarks>
        Public DataCount As Integer = 0

        ''' <summary>
        ''' 設定側値
        ''' </summary>
        ''' <remarks></remarks>
        Public DataValue() As String = Nothing

        ''' <summary>
        ''' 表示側値
        ''' </summary>
        ''' <remarks></remarks>
        Public DispValue() As String = Nothing

        ''' <summary>
        ''' 表示名称
        ''' </summary>
        ''' <remarks></remarks>
        Public DispValueName() As String = Nothing
    End Class

    ''' <summary>
    ''' テーブル出力情報クラス
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlRoot(ElementName:="Item")> _
    Public Class NSDOut_ItemName
        ''' <summary>
        ''' ユーザが識別に使用する名称
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N000", Order:=0)> _
        Public OutName As String = Nothing

        ''' <summary>
        '''直接的に使用する日本語名称 テーブル中に記録されている名称
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N001", Order:=1)> _
        Public InsideName As String = Nothing

        ''' <summary>
        ''' 出力時の幅
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N002", Order:=2)> _
        Public OutWidth As Integer = -1

        ''' <summary>
        ''' 出力順位
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N003", Order:=3)> _
        Public ColNo As Integer = -1

        ''' <summary>
        ''' 表示名
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N004", Order:=4)> _
        Public DispName As String = Nothing

        ''' <summary>
        ''' 出力時取得情報(○○の数え　総数等)
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N005", Order:=5)> _
        Public RunNo As NSD_OutItemRunStyle = NSD_OutItemRunStyle.Run_Normal

        ''' <summary>
        ''' 変換時形式
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N006", Order:=6)> _
        Public Format As String = Nothing


        ''' <summary>
        ''' Defaults to @, and the array constructor puts @ back whenever an empty value is
        ''' supplied, so that path never leaves it empty.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="N007", Order:=7)> _
        Public ExcelFormat As String = "@"

        ''' <summary>
        ''' 値　変換向け情報
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N008", Order:=8)> _
        Public ValueInfo As NSDOut_ItemName_ValueInfo = Nothing

        ''' <summary>
        ''' 初期状態時の出力ON/OFF状態
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N009", Order:=9)> _
        Public DefaultOnOff As Boolean = True

        ''' <summary>
        ''' 関連付けるテーブル番号
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N010", Order:=10)> _
        Public ConnectedTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_Unknown


        ''' <summary>
        ''' Set only from array position 11, which none of the ten-element rows in this class
        ''' reaches.
        ''' </summary>
        <Xml.Serialization.XmlElement(ElementName:="N011", Order:=11)> _
        Public Alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet

        ''' <summary>
        ''' 関連付けられたテーブルのスタイル番号
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N012", Order:=12)> _
        Public StyleNo As Integer = 0

        ''' <summary>
        ''' 他のテーブルとのリンク先テーブルT番号
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N013", Order:=13)> _
        Public OtherLinkTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_Unknown

        ''' <summary>
        ''' 改行が存在する場合に取り除くか 画面表示時
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N014", Order:=14)> _
        Public CutCrlf_OutDisp As Boolean = True

        ''' <summary>
        ''' 改行が存在する場合に取り除くか エクセル表示時
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N015", Order:=15)> _
        Public CutCrlf_ExcelDisp As Boolean = True

        ''' <summary>
        ''' Not serialized, so an item read from XML has 0 here and its ToString returns OutName.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()> _
        Public IntCls_ToStringNo As Integer = 0

        ''' <summary>
        ''' XmlSerializer builds items through this parameterless constructor, so an item read from
        ''' XML gets only the field initializers plus the stored elements.
        ''' </summary>
        Public Sub New()
            Try
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Positions 0 to 13 fill OutName, InsideName, OutWidth, ColNo, DispName, RunNo,
        ''' IntCls_ToStringNo, Format, ExcelFormat, DefaultOnOff, ConnectedTableNo, Alignment,
        ''' StyleNo and OtherLinkTableNo, and missing trailing positions keep their defaults.
        ''' Positions 11 to 13 each have their own Try, so a bad value there keeps the default and
        ''' the later positions still run.
        ''' </summary>
        Public Sub New(ByVal Obj_Data As Object())
            Try
                For IntCount As Integer = 0 To Obj_Data.Length - 1
                    Select Case IntCount
                        Case 0
                            Me.OutName = CStr(Obj_Data(IntCount))
                        Case 1
                            Me.InsideName = CStr(Obj_Data(IntCount))
                        Case 2
                            ' CInt on a non-numeric value throws here. Positions 0 to 10 share the
                            ' outer Try, so every later position is then skipped.
                            Me.OutWidth = CInt(Obj_Data(IntCount))
                        Case 3
                            Me.ColNo = CInt(Obj_Data(IntCount))
                        Case 4
                            Me.DispName = CStr(Obj_Data(IntCount))
                        Case 5
                            ' A non-numeric value is compared with the three run styles, and
                            ' anything else becomes Run_Normal. A numeric value is cast with no
                            ' range check, so 10001 becomes Run_Fix.
                            If IsNumeric(Obj_Data(IntCount)) = False Then
                                Select Case Obj_Data(IntCount)
                                    Case NSD_OutItemRunStyle.Run_Normal, NSD_OutItemRunStyle.Run_DummyItem, NSD_OutItemRunStyle.Run_CountNo
                                        Me.RunNo = CType(Obj_Data(IntCount), NSD_OutItemRunStyle)
                                    Case Else
                                        Me.RunNo = NSD_OutItemRunStyle.Run_Normal
                                End Select
                            Else
                                Me.RunNo = CType(Obj_Data(IntCount), NSD_OutItemRunStyle)
                            End If
                        Case 6
                            If IsNumeric(Obj_Data(IntCount)) = False Then
                                ' A non-numeric value falls back to 0, which ToString treats as
                                ' OutName.
                                Me.IntCls_ToStringNo = 0
                            Else
                                Me.IntCls_ToStringNo = CInt(Obj_Data(IntCount))
                            End If
                        Case 7
                            Me.Format = CStr(Obj_Data(IntCount))
                            ' An empty format is stored as Nothing, so a single check for Nothing
                            ' tells that no format was given.
                            If String.IsNullOrEmpty(Me.Format) = True Then
                                Me.Format = Nothing
                            End If
                        Case 8

                            Me.ExcelFormat = CStr(Obj_Data(IntCount))
                            If String.IsNullOrEmpty(Me.ExcelFormat) = True Then
                                Me.ExcelFormat = "@"
                            End If
                        Case 9
                            Me.DefaultOnOff = IsBool(Obj_Data(IntCount))
                        Case 10
                            ' A non-numeric value keeps Tbl_Unknown; for the schedule list,
                            ' GetOutInfoName overwrites this field in any case.
                            If IsNumeric(Obj_Data(IntCount)) = True Then
                                Me.ConnectedTableNo = CType(CInt(Obj_Data(IntCount)), NSDSystemTable.TableNo)
                            End If

                        Case 11
                            If IsNumeric(Obj_Data(IntCount)) = True Then
                                Try
                                    Me.Alignment = CType(CInt(Obj_Data(IntCount)), DataGridViewContentAlignment)
                                Catch ex As Exception
                                End Try
                            End If
                        Case 12
                            If IsNumeric(Obj_Data(IntCount)) = True Then
                                Try
                                    Me.StyleNo = CInt(Obj_Data(IntCount))
                                Catch ex As Exception
                                End Try
                            End If
                        Case 13
                            If IsNumeric(Obj_Data(IntCount)) = True Then
                                Try
                                    Me.OtherLinkTableNo = CType(CInt(Obj_Data(IntCount)), NSDSystemTable.TableNo)
                                Catch ex As Exception
                                End Try
                            End If
                    End Select

                Next

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' IntCls_ToStringNo picks the text: 0 gives OutName, 1 InsideName, 2 DispName, and any
        ''' other value OutName. Every output row in this class passes 0, so these items show their
        ''' OutName.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case IntCls_ToStringNo
                Case 0
                    Return Me.OutName
                Case 1
                    Return Me.InsideName
                Case 2
                    Return Me.DispName

                Case Else
                    Return Me.OutName
            End Select
        End Function
    End Class


    ''' <summary>
    ''' テーブル出力情報クラス
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlRoot(ElementName:="ItemVI")> _
    Public Class NSDOut_ItemName_ValueInfo

        ''' <summary>
        ''' 値変換時の変換形式
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="V000", Order:=0)> _
        Public ValueStyle As NSD_OutItemValueStyle = NSD_OutItemValueStyle.Value_ChangeInsideNoToDispValue


        ''' <summary>
        ''' 値の数
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="V001", Order:=1)> _
        Public ValueCount As Integer = 0

        ''' <summary>
        ''' 数をカウントする値項目
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="V002", Order:=2)> _
        Public ValueEntry() As NSDOut_ItemName_ValueEntry = Nothing

        ''' <summary>
        ''' ArrayListで管理を行う場合この値が設定されていれば同グルーピング
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="V003", Order:=3)> _
        Public Int_GroupNo As Integer = -1


    End Class
    ''' <summary>
    ''' 出力項目情報
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlRoot(ElementName:="IVE")> _
    Public Class NSDOut_ItemName_ValueEntry
        ''' <summary>
        ''' XmlSerializer uses this parameterless constructor when reading entries back, so such
        ''' entries start with the field initializers below.
        ''' </summary>
        Public Sub New()
            Try
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Positions fill InsideValue, DispValue, LinkTableNo, LinkFieldName, StartCountNo and
        ''' NoAddCounter. Shorter arrays leave the rest at their initializers, which run before this
        ''' body even though the fields are declared further down.
        ''' </summary>
        Public Sub New(ByVal Obj_Data As Object())
            Try
                For IntCount As Integer = 0 To Obj_Data.Length - 1
                    Select Case IntCount
                        Case 0
                            Me.InsideValue = Obj_Data(IntCount)
                        Case 1
                            Me.DispValue = Obj_Data(IntCount)
                        Case 2
                            ' A String counts only when it is numeric; a non-numeric string leaves
                            ' 0. Any other type is converted with CType, and a value that cannot
                            ' convert throws and ends the loop through the Catch.
                            If TypeOf Obj_Data(IntCount) Is String Then
                                If IsNumeric(Obj_Data(IntCount)) = True Then
                                    Me.LinkTableNo = Convert.ToInt32(Obj_Data(IntCount))
                                End If
                            Else
                                Me.LinkTableNo = CType(Obj_Data(IntCount), Integer)
                            End If
                            ' Non-zero link table numbers are stored negated, so 3 becomes -3 and
                            ' 0 stays 0.
                            If Me.LinkTableNo <> 0 Then
                                Me.LinkTableNo *= -1
                            End If

                        Case 3
                            Me.LinkFieldName = CStr(Obj_Data(IntCount))
                        Case 4
                            ' A non-numeric value keeps the initial counter of 1.
                            If IsNumeric(Obj_Data(IntCount)) = True Then
                                Me.StartCountNo = Convert.ToInt32(Obj_Data(IntCount))
                            End If
                        Case 5
                            If IsNumeric(Obj_Data(IntCount)) = True Then
                                Me.NoAddCounter = Convert.ToInt32(Obj_Data(IntCount))
                            End If

                    End Select
                Next

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' 設定側値
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="VE00", Order:=0)> _
        Public InsideValue As Object = Nothing
        ''' <summary>
        ''' 表示側値
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="VE01", Order:=1)> _
        Public DispValue As Object = Nothing

        ''' <summary>
        ''' リンク先を参照する場合のテーブル番号
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="VE02", Order:=2)> _
        Public LinkTableNo As Integer = 0

        ''' <summary>
        ''' リンク先を参照する場合のフィールド名称
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="VE03", Order:=3)> _
        Public LinkFieldName As String = Nothing


        ''' <summary>
        ''' グループ処理を行う場合の開始番号 初期値は１
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="VE04", Order:=4)> _
        Public StartCountNo As Integer = 1


        ''' <summary>
        ''' ＋1処理する際のカウンター増加数
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="VE05", Order:=5)> _
        Public NoAddCounter As Integer = 1

    End Class

    ''' <summary>
    ''' テーブル表示に対しての情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDOut_ItemNameInfo
        Public Sub New()

        End Sub

        ''' <summary>
        ''' 使用中・停止中情報
        ''' </summary>
        ''' <remarks></remarks>
        Public Function GetItemNameValueInfo_UseInfo() As NSDOut_ItemName_ValueInfo
            ' Builds three entries keyed by USE_OK, USE_STOP and USE_DELETE, with the texts 使用中,
            ' 停止中 and 削除. Each entry comes from a two-element array, so LinkTableNo stays 0 and
            ' both counters stay 1. ValueCount and the length of the entry array are kept equal.
            Dim InfoValueInfo As New NSDOut_ItemName_ValueInfo
            Try
                With InfoValueInfo
                    .ValueStyle = NSD_OutItemValueStyle.Value_ChangeInsideNoToDispValue
                    .ValueCount = 3
                    ReDim .ValueEntry(.ValueCount - 1)
                    .ValueEntry(0) = New NSDOut_ItemName_ValueEntry(New Object() {NSDDataFile.NSD_DATA_USE_KIND.USE_OK, "使用中"})
                    .ValueEntry(1) = New NSDOut_ItemName_ValueEntry(New Object() {NSDDataFile.NSD_DATA_USE_KIND.USE_STOP, "停止中"})
                    .ValueEntry(2) = New NSDOut_ItemName_ValueEntry(New Object() {NSDDataFile.NSD_DATA_USE_KIND.USE_DELETE, "削除"})
                End With
            Catch ex As Exception
            End Try
            Return InfoValueInfo
        End Function

        ''' <summary>
        ''' bool値情報
        ''' </summary>
        ''' <remarks></remarks>
        Public Function GetItemNameValueInfo_BooleanInfo() As NSDOut_ItemName_ValueInfo
            ' Keys are the Boolean values True and False, listed True first.
            ' GetItemNameValueInfo_OnOffInfo, by contrast, uses the integers 0 and 1, listed 0
            ' first.
            Dim InfoValueInfo As New NSDOut_ItemName_ValueInfo
            Try
                With InfoValueInfo
                    .ValueStyle = NSD_OutItemValueStyle.Value_ChangeInsideNoToDispValue
                    .ValueCount = 2
                    ReDim .ValueEntry(.ValueCount - 1)
                    .ValueEntry(0) = New NSDOut_ItemName_ValueEntry(New Object() {True, "○"})
                    .ValueEntry(1) = New NSDOut_ItemName_ValueEntry(New Object() {False, "Ｘ"})
                End With
            Catch ex As Exception
            End Try
            Return InfoValueInfo
        End Function

        ''' <summary>
        ''' On/Off設定
        ''' </summary>
        ''' <remarks></remarks>
        Public Function GetItemNameValueInfo_OnOffInfo() As NSDOut_ItemName_ValueInfo
            Dim InfoValueInfo As New NSDOut_ItemName_ValueInfo
            Try
                With InfoValueInfo
                    .ValueStyle = NSD_OutItemValueStyle.Value_ChangeInsideNoToDispValue
                    .ValueCount = 2
                    ReDim .ValueEntry(.ValueCount - 1)
                    .ValueEntry(0) = New NSDOut_ItemName_ValueEntry(New Object() {0, "Ｘ"})
                    ' The integer keys 0 and 1 map to Ｘ and ○, so a stored 1 is shown as ○.
                    .ValueEntry(1) = New NSDOut_ItemName_ValueEntry(New Object() {1, "○"})
                End With
            Catch ex As Exception
            End Try
            Return InfoValueInfo
        End Function
        ''' <summary>
        ''' 0:指定なし 1:-あり　2:-なし　対応情報
        ''' </summary>
        ''' <remarks></remarks>
        Public Function GetItemNameValueInfo_NothingOnOffInfo(ByVal StrVal_FirstString As String) As NSDOut_ItemName_ValueInfo
            ' StrVal_FirstString is put in front of the second and third texts. Passing - gives
            ' -あり and -なし, and passing Nothing gives あり and なし, because & treats Nothing as an
            ' empty string. Entry 0 is always 指定なし.
            Dim InfoValueInfo As New NSDOut_ItemName_ValueInfo
            Try
                With InfoValueInfo
                    .ValueStyle = NSD_OutItemValueStyle.Value_ChangeInsideNoToDispValue
                    .ValueCount = 3
                    ReDim .ValueEntry(.ValueCount - 1)
                    .ValueEntry(0) = New NSDOut_ItemName_ValueEntry(New Object() {0, "指定なし"})
                    .ValueEntry(1) = New NSDOut_ItemName_ValueEntry(New Object() {1, StrVal_FirstString & "あり"})
                    .ValueEntry(2) = New NSDOut_ItemName_ValueEntry(New Object() {2, StrVal_FirstString & "なし"})
                End With
            Catch ex As Exception
            End Try
            Return InfoValueInfo
        End Function

        ''' <summary>
        ''' リンク先のデータを取得してくる 関連付いているテーブル情報を取得
        ''' </summary>
        ''' <param name="IntVal_TableNo"></param>
        ''' <param name="StrVal_FieldName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetItemNameValueInfo_LinkData(ByVal IntVal_TableNo As NSDSystemTable.TableNo, ByVal StrVal_FieldName As String) As NSDOut_ItemName_ValueInfo
            ' Builds a single entry with no InsideValue or DispValue, holding only the link table
            ' number and the field name.
            Dim InfoValueInfo As New NSDOut_ItemName_ValueInfo
            Try
                With InfoValueInfo
                    .ValueStyle = NSD_OutItemValueStyle.Value_GetLinkData
                    .ValueCount = 1
                    ReDim .ValueEntry(.ValueCount - 1)
                    .ValueEntry(0) = New NSDOut_ItemName_ValueEntry
                    ' Assigned directly rather than through the array constructor, so the number
                    ' is stored without negation; Tbl_ZipCode is stored as 2.
                    .ValueEntry(0).LinkTableNo = CInt(IntVal_TableNo)
                    .ValueEntry(0).LinkFieldName = StrVal_FieldName
                End With
            Catch ex As Exception
            End Try
            Return InfoValueInfo
        End Function

    End Class


    ''' <summary>
    ''' テーブル表示情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDOut_ItemNames
        Public Items() As NSDOut_ItemName = Nothing
    End Class
    ''' <summary>
    ''' テーブル入力項目総括
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDWrite_ItemNames
        ''' <summary>
        ''' Holder that Init_WriteTableInfo puts into each filled slot of
        ''' ClsPub_WriteTableItemListInfo.
        ''' </summary>
        Public Items() As NSDWrite_ItemName = Nothing
    End Class
    ''' <summary>
    ''' 書き込み項目情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDWrite_ItemName

        ''' <summary>
        ''' 項目のインデックスNo
        ''' </summary>
        ''' <remarks></remarks>
        Public IndexNo As Integer = -1

        ''' <summary>
        ''' データの種類
        ''' </summary>
        ''' <remarks></remarks>
        Public DataStyle As Integer = 0

        ''' <summary>
        ''' 項目の固定表示幅
        ''' </summary>
        ''' <remarks></remarks>
        Public DispWidth As Integer = 0

        ''' <summary>
        ''' 項目後ろ
        ''' </summary>
        ''' <remarks></remarks>
        Public FieldInfo As NSDSystemTableWrite.NSD_PG_TableFieldInfo = Nothing

        ''' <summary>
        ''' 他のTextBoxとを関連付ける際の数字項目 内容に応じて表示方法を変更する
        ''' TextBoxの入力状況に併せて他のTextBoxに対しての項目を変更する為必要
        ''' </summary>
        ''' <remarks></remarks>
        Public OtherCellChangeStyle As NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE = NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE.STYLE_NotChange

        ''' <summary>
        ''' 他のテキストボックスを完全同期させる場合に利用を行う
        ''' 完全同期を行っている項目が一つでも存在する場合に他は変更を行わない
        ''' </summary>
        ''' <remarks></remarks>
        Public ChangeOtherCellNotInputString As Boolean = False

        ''' <summary>
        ''' 自身が変更されたことにより関連して変更を行うテキストボックスの配列番号
        ''' </summary>
        ''' <remarks></remarks>
        Public ChangeOtherCellNo() As Integer = Nothing


        ''' <summary>
        ''' 変更したときに値が代入される元のテキストボックス
        ''' </summary>
        ''' <remarks></remarks>
        Public SourceOtherCellNo() As Integer = Nothing


        Public Sub New()
            Try
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Reads seven positions: DispWidth, IndexNo, DataStyle, OtherCellChangeStyle,
        ''' ChangeOtherCellNotInputString, ChangeOtherCellNo and SourceOtherCellNo.
        ''' </summary>
        Public Sub New(ByVal Obj_Data As Object())
            Try
                For IntCount As Integer = 0 To Obj_Data.Length - 1
                    Select Case IntCount
                        Case 0
                            ' A non-numeric value at positions 0 to 3 is skipped, and that field
                            ' keeps its default rather than causing a failure.
                            If IsNumeric(Obj_Data(IntCount)) = False Then
                                Continue For
                            End If
                            Me.DispWidth = CInt(Obj_Data(IntCount))
                        Case 1
                            If IsNumeric(Obj_Data(IntCount)) = False Then
                                Continue For
                            End If
                            Me.IndexNo = CInt(Obj_Data(IntCount))
                        Case 2
                            If IsNumeric(Obj_Data(IntCount)) = False Then
                                Continue For
                            End If
                            Me.DataStyle = CInt(Obj_Data(IntCount))
                        Case 3
                            If IsNumeric(Obj_Data(IntCount)) = False Then
                                Continue For
                            End If

                            Me.OtherCellChangeStyle = CType(CInt(Obj_Data(IntCount)), NSDTextBox.NSD_TEXT_CHANGE_OTHER_TEXT_STYLE)
                        Case 4
                            Me.ChangeOtherCellNotInputString = IsBool(Obj_Data(IntCount))
                        ' Positions 5 and 6 share one parser. It turns a number, or a string of
                        ' numbers joined by +, into an Integer array, dropping blank, non-numeric
                        ' and -1 parts. If no part survives, the target array stays Nothing.
                        Case 5, 6

                            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                            '処理スタイル
                            Dim ClsOtherControlNo As Integer() = Nothing
                            If Obj_Data(IntCount) IsNot Nothing Then
                                Dim ClsStr_OtherTextBoxNo() As String = Nothing
                                If TypeOf (Obj_Data(IntCount)) Is String Then
                                    ' A string such as 3+5 splits into two parts and gives the
                                    ' array {3, 5}.
                                    ClsStr_OtherTextBoxNo = Obj_Data(IntCount).Split("+")

                                Else
                                    ' A non-string value is treated as one part through ToString.
                                    ' The Integer -1 that every write row in this class passes
                                    ' therefore becomes the text -1 and is skipped below.
                                    ReDim ClsStr_OtherTextBoxNo(0)
                                    ClsStr_OtherTextBoxNo(0) = Obj_Data(IntCount).ToString
                                End If
                                For IntCount_No As Integer = 0 To ClsStr_OtherTextBoxNo.Length - 1
                                    If NSDIsNullOrEmpty(ClsStr_OtherTextBoxNo(IntCount_No)) = False AndAlso IsNumeric(ClsStr_OtherTextBoxNo(IntCount_No)) = True Then
                                        If ClsStr_OtherTextBoxNo(IntCount_No) = "-1" Then
                                            Continue For
                                        End If
                                        If ClsOtherControlNo Is Nothing Then
                                            ReDim ClsOtherControlNo(0)
                                        Else
                                            ' The array grows by one element for each part kept,
                                            ' and the new number goes into the last slot.
                                            ReDim Preserve ClsOtherControlNo(ClsOtherControlNo.Length)
                                        End If
                                        ClsOtherControlNo(ClsOtherControlNo.Length - 1) = Convert.ToInt32(ClsStr_OtherTextBoxNo(IntCount_No))
                                    End If
                                Next
                            End If

                            Select Case IntCount

                                Case 5
                                    ChangeOtherCellNo = ClsOtherControlNo
                                Case 6
                                    SourceOtherCellNo = ClsOtherControlNo

                            End Select
                            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    End Select

                Next

            Catch ex As Exception
            End Try
        End Sub
    End Class


    ''' <summary>
    ''' MessageInfoのメッセージの種類
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum NSD_MESSAGE_KIND
        KIND_UNKNOWN = 0
        KIND_COMMON = 1

        ''' <summary>
        ''' MaxIndex shares the value 1 with KIND_COMMON, which is the default for Int_MessageKind.
        ''' </summary>
        MaxIndex = 1
    End Enum
    ''' <summary>
    ''' スケジュール台帳
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlRoot(ElementName:="GT003")> _
    Public Class NSDTbl_MessageInfo
        Implements ICloneable

        ''' <summary>
        ''' These values, 0 to 2, are what Int_DeadlineStyle holds and what the deadline-style
        ''' search column compares against by index, so reordering the members changes the
        ''' meaning of stored records. Of the two list colours, only Str_ListColor is written to XML.
        ''' Color_ListColor is XmlIgnore and starts as White after a read, whatever the string
        ''' says. Order values jump to 900, 901 and 1001, leaving room for new fields before the
        ''' memo.
        ''' </summary>
        Public Enum NSD_Deadline_Style
            Style_SelectDay
            Style_MonthDay
            Style_Day
        End Enum

        ''' <summary>
        ''' メッセージの種類
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="GTKIND", Order:=0)> _
       Public Int_MessageKind As Integer = NSD_MESSAGE_KIND.KIND_COMMON

        ''' <summary>
        ''' スケジュールId
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N001", Order:=1)> _
       Public Str_No As String = Nothing
        ''' <summary>
        ''' 件名
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N002", Order:=2)> _
        Public Str_Subject As String = Nothing
        ''' <summary>
        ''' 本文
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N003", Order:=3)> _
        Public Str_Text As String = Nothing

        ''' <summary>
        ''' 期日の種類
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N004", Order:=4)> _
        Public Int_DeadlineStyle As Integer = 0

        ''' <summary>
        ''' 指定日
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N005", Order:=5)> _
        Public Date_Day01 As Date

        ''' <summary>
        ''' 指定月
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N006", Order:=6)> _
        Public Int_Day02_Month As Integer = 1

        ''' <summary>
        ''' 指定日ｂ
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N007", Order:=7)> _
        Public Int_Day02_Day As Integer = 1

        ''' <summary>
        ''' 期日-年
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N008", Order:=8)> _
        Public Str_D_Year As String = "9999"

        ''' <summary>
        ''' 期日-月
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N009", Order:=9)> _
        Public Str_D_Month As String = "99"

        ''' <summary>
        ''' 期日-日
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N010", Order:=10)> _
        Public Str_D_Day As String = "99"

        ''' <summary>
        ''' 送信日①の有無
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N011", Order:=11)> _
        Public Bln_SenderDay01 As Boolean = False

        ''' <summary>
        ''' 送信日①
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N012", Order:=12)> _
        Public Int_SenderDay01 As Integer = 1

        ''' <summary>
        ''' 送信日②の有無
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N013", Order:=13)> _
        Public Bln_SenderDay02 As Boolean = False

        ''' <summary>
        ''' 送信日②
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N014", Order:=14)> _
        Public Int_SenderDay02 As Integer = 1

        ''' <summary>
        ''' 送信日③の有無
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N015", Order:=15)> _
        Public Bln_SenderDay03 As Boolean = False

        ''' <summary>
        ''' 送信日③
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N016", Order:=16)> _
        Public Int_SenderDay03 As Integer = 1

        ''' <summary>
        ''' 送信日④の有無
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N017", Order:=17)> _
        Public Bln_SenderDay04 As Boolean = False

        ''' <summary>
        ''' 送信日④
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N018", Order:=18)> _
        Public Int_SenderDay04 As Integer = 1

        ''' <summary>
        ''' 次回送信年月日
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N019", Order:=19)> _
        Public Str_Next_SenderYMD As String = Nothing


        ''' <summary>
        ''' 次回送信月
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N020", Order:=20)> _
        Public Str_Next_SenderMonth As String = "99"

        ''' <summary>
        ''' 次回送信日
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N021", Order:=21)> _
        Public Str_Next_SenderDay As String = "99"

        ''' <summary>
        ''' 送信先
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N022", Order:=22)> _
        Public Str_SenderAddress As String = Nothing

        ''' <summary>
        ''' 送信先の名前
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N023", Order:=23)> _
        Public Str_SenderName As String = Nothing

        ''' <summary>
        ''' 前回送信年月日
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N024", Order:=24)> _
        Public Str_Before_SenderYMD As String = "9999/99/99"

        ''' <summary>
        ''' リストビューの色
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N025", Order:=25)> _
        Public Str_ListColor As String = "White"

        ''' <summary>
        ''' リストカラー
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlIgnore()> _
        Public Color_ListColor As Color = Color.White

        ''' <summary>
        ''' スケジュールの備考メモ
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N901", Order:=900)> _
        Public Str_Memo As String = Nothing

        ''' <summary>
        ''' データの使用状態
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N902", Order:=901)> _
        Public Int_UseKind As Integer = 0

        ''' <summary>
        ''' データ入力を行った最終日
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="INPUTDATE", Order:=1001)> _
        Public Date_DataInputLastDay As Date

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy. Every field of this class is a value type or a
        ''' String, so the copy shares nothing that can be changed in place.
        ''' </summary>
        Public Function Clone() As NSDSystemTable.NSDTbl_MessageInfo
            Return MemberwiseClone()
        End Function
        ''' <summary>
        ''' ICloneable.Clone is implemented privately and forwards to the typed Clone, so both
        ''' routes return the same kind of copy.
        ''' </summary>
        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function
    End Class

    ''' <summary>
    ''' テーブル　郵便台帳付番ｼｽﾃﾑ
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NSDTbl_ZipCode
        Implements ICloneable

        ''' <summary>
        ''' 郵便番号
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA001", Order:=1)> _
        Public Str_ZipCode As String = Nothing

        ''' <summary>
        ''' 全国地方公共団体コード
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA002", Order:=2)> _
        Public Str_KoukyouCode As String = Nothing

        ''' <summary>
        ''' 都道府県名
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA003", Order:=3)> _
        Public Str_Ken As String = Nothing

        ''' <summary>
        ''' 市町村名
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA004", Order:=4)> _
        Public Str_City As String = Nothing

        ''' <summary>
        ''' 町域名
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA005", Order:=5)> _
        Public Str_Town As String = Nothing

        ''' <summary>
        ''' 都道府県名(カナ)
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA006", Order:=6)> _
        Public Str_K_Ken As String = Nothing

        ''' <summary>
        ''' 市町村名(カナ)
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA007", Order:=7)> _
        Public Str_K_City As String = Nothing

        ''' <summary>
        ''' 町域名(カナ)
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA008", Order:=8)> _
        Public Str_K_Town As String = Nothing

        ''' <summary>
        ''' 備考
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="SA009", Order:=9)> _
        Public Str_Bikou As String = Nothing

        ''' <summary>
        ''' メモ
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="NY091", Order:=91)> _
        Public Str_Memo As String = Nothing

        ''' <summary>
        ''' データの使用状態
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="N999", Order:=999)> _
        Public Int_UseKind As Integer = 0

        ''' <summary>
        ''' データ入力を行った最終日
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="INPUTDATE", Order:=1000)> _
        Public Date_DataInputLastDay As Date

        ''' <summary>
        ''' Makes the same shallow copy as the schedule record; the fields here are Strings, an
        ''' Integer and a Date.
        ''' </summary>
        Public Function Clone() As NSDSystemTable.NSDTbl_ZipCode
            Return MemberwiseClone()
        End Function
        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function
    End Class


    ''' <summary>
    ''' サーバースタンドアロン　アカウント設定
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlRoot(ElementName:="A001")> _
    Public Class NSDSTbl_Account
        Implements ICloneable

        ''' <summary>
        ''' Forwards ICloneable.Clone to the typed Clone declared at the end of the class.
        ''' </summary>
        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function

        ''' <summary>
        ''' ユーザー名  初期選択をこれにする
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("UN")> _
        Public UserName As String = Nothing

        ''' <summary>
        ''' メールボックス
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("MA")> _
        Public EMailAddress As String = Nothing

        ''' <summary>
        ''' メールサーバー
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("SN")> _
        Public MailServer As String = Nothing

        ''' <summary>
        ''' ポート番号
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("PN")> _
        Public PortNo As String = 587

        ''' <summary>
        ''' タイムアウト時間
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("TO")> _
        Public TimeOut As String = Nothing

        ''' <summary>
        ''' アカウント名
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("AC")> _
        Public AccountName As String = Nothing
        ''' <summary>
        ''' パスワード
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("PS")> _
        Public PassWord As String = Nothing

        ''' <summary>
        ''' メール送信方法
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("SST")> _
        Public SendStyle As String = Nothing

        ''' <summary>
        ''' SMTP認証を利用するかどうか
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("ATS")> _
        Public SmtpClientAttestationType As String = Nothing

        ''' <summary>
        ''' SMTPサーバーへ接続時にSSLを使用するかどうか
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("SSS")> _
        Public SmtpClientSSL As String = Nothing

        <Xml.Serialization.XmlElement("SSTS")> _
        Public SmtpClientSTARTTLS As String = Nothing

        ''' <summary>
        ''' TcpClient の認証方法を選択する項目
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement("ATT")> _
        Public TcpClientAttestationType As String = Nothing

        <Xml.Serialization.XmlElement("TSS")> _
        Public TcpClientSSL As String = Nothing
        <Xml.Serialization.XmlElement("TSTS")> _
        Public TcpClientSTARTTLS As String = Nothing
        <Xml.Serialization.XmlElement("TRTO")> _
        Public TcpClientReceiveTimeout As String = Nothing
        <Xml.Serialization.XmlElement("TRBS")> _
        Public TcpClientReceiveBufferSize As String = Nothing
        <Xml.Serialization.XmlElement("TSTO")> _
        Public TcpClientSendTimeout As String = Nothing
        <Xml.Serialization.XmlElement("TSBS")> _
        Public TcpClientSendBufferSize As String = Nothing

        ''' <summary>
        ''' Makes a shallow copy; every field of the account is a String, so the copy does not share
        ''' anything that can change in place.
        ''' </summary>
        Public Function Clone() As NSDSystemTable.NSDSTbl_Account
            Return MemberwiseClone()
        End Function
    End Class
    ''' <summary>
    ''' メールアドレス
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlRoot(ElementName:="S001")> _
    Public Class NSDSTbl_MailAddress
        Implements ICloneable

        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function

        ''' <summary>
        ''' 名前
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="M001", Order:=1)> _
        Public Str_Name As String = Nothing

        ''' <summary>
        ''' メールアドレス
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="M002", Order:=2)> _
        Public Str_EAddress As String = Nothing

        ''' <summary>
        ''' Makes a shallow copy of a name and address pair, both Strings.
        ''' </summary>
        Public Function Clone() As NSDSystemTable.NSDSTbl_MailAddress
            Return MemberwiseClone()
        End Function

    End Class

    ''' <summary>
    ''' メールアドレスリスト
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlRoot(ElementName:="S002")> _
    Public Class NSDSTbl_MailAddressList
        ''' <summary>
        ''' アドレス一覧
        ''' </summary>
        ''' <remarks></remarks>
        <Xml.Serialization.XmlElement(ElementName:="L001", Order:=1)> _
        Public List() As NSDSTbl_MailAddress = Nothing

    End Class

#Region " IDisposable サポート "

    ''' <summary>
    ''' Drops references to the table-number list, the output class list (after clearing it), the
    ''' write item lists and TableName. The search, output and write info objects stay assigned.
    ''' After this call, GetTableName cannot be reached through TableName, which is now Nothing.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Try
            Me.IntPub_TableFileNo = Nothing
            ' Clear empties the ArrayList before the reference is dropped, so any other holder of
            ' the same list also sees it empty.
            If ClsPub_OutInfoClassList IsNot Nothing Then
                ClsPub_OutInfoClassList.Clear()
                ClsPub_OutInfoClassList = Nothing

            End If
            If Me.ClsPub_WriteTableItemListInfo IsNot Nothing Then
                Me.ClsPub_WriteTableItemListInfo = Nothing
            End If

            If Me.TableName IsNot Nothing Then
                Me.TableName = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
