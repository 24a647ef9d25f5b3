''' <summary>
''' Keeps the input-screen field layouts of the system data tables. For each used table and layout
''' number it reads a saved XML layout, or builds one from per-table defaults and saves it.
''' Init_InputInfo drives the work: it walks the used tables, picks each table's layout count from
''' its style, sizes arrays with GetTableFieldMaxCount and fills defaults through GetTableFieldName,
''' the per-table field functions and SetExplanation. Results live in Cls_TableInputInfo and are
''' reached by table and layout number through the TableInputInfo and TableCtrlIndex indexers. A
''' full build must come first, because only it creates that array.
''' </summary>
Public Class NSDSystemTableWrite
    Implements IDisposable

    Public Const StrCstPub_LinkFieldNo_CrLf As String = "[CrLf]"
    Public Const StrCstPub_LinkFieldNo_CrLf_NoNothing As String = "[NoNothing CrLf]"

    '入力用テーブル独自項目情報
    ''' <summary>入力用フィールド設定項目</summary>
    Public Class NSD_PG_TableFieldInfo
        Implements ICloneable

        ''' <summary>
        ''' Int_SkipGroupNo, Bln_Move, Bln_NothingMove and Int_MaxLineCount have no counterpart
        ''' in the saved entry. They are neither copied into the layout nor written to file.
        ''' </summary>
        Public Str_Name As String
        ''' <summary>
        ''' Set by the per-table field functions to the internal field name they return.
        ''' Init_InputInfo compares it with the shared number, use-kind and last-update names to
        ''' force their required and read-only settings in a freshly built layout.
        ''' </summary>
        Public Str_InsideName As String
        ''' <summary>
        ''' Defaults to IME on. Several numeric and date fields switch it to NoControl or Off in the
        ''' per-table functions.
        ''' </summary>
        Public Txt_IMEMode As System.Windows.Forms.ImeMode
        Public Txt_InputString As NSDTextBox.INPUT_STRING
        Public Txt_ReadOnly As Boolean
        ''' <summary>
        ''' Starts as a text box. The per-table functions also reset it to a text box on every call,
        ''' before a check-box case can change it.
        ''' </summary>
        Public Int_ControlKind As NSD_INPUT_CONTROL_KIND
        ''' <summary>
        ''' Stays -1 here and in the saved entry, because no per-table field function in this class
        ''' sets another value.
        ''' </summary>
        Public Int_LinkTableNo As Integer
        Public Str_LinkFieldNo As String
        Public Str_LinkDispFieldNo As String
        Public Int_LinkSelectStyle As NSD_FIELDINFO_LINK_SELECT_STYLE
        ''' <summary>
        ''' Defaults to -1 and is not changed by the per-table field functions, so default layouts
        ''' keep -1.
        ''' </summary>
        Public Int_GroupNo As Integer
        Public Int_SkipGroupNo As Integer
        ''' <summary>
        ''' 0 unless a field sets a limit. Both memo fields set 2048.
        ''' </summary>
        Public Int_MaxInputCount As Integer
        Public Int_InputStyle As NSDTextBox.NSD_TEXT_INPUT_STYLE
        ''' <summary>
        ''' Holds NSD_INPUT_SPECIALLY_STYLE values, whose bits can be combined with Or. The field
        ''' functions assign single values such as Style_CodeNo, Style_Memo or
        ''' Style_SetComboBoxValue.
        ''' </summary>
        Public Int_Specially_InputStyle As NSD_INPUT_SPECIALLY_STYLE
        ''' <summary>
        ''' Stays empty through the field functions, so SetExplanation builds it from Str_Name and
        ''' Str_ComboBoxContents. Text already present is never replaced.
        ''' </summary>
        Public Str_Explanation As String
        ''' <summary>
        ''' Entries have the form value:text:code and are separated by "|". SetExplanation shows
        ''' only the first two parts of each entry.
        ''' </summary>
        Public Str_ComboBoxContents As String
        ''' <summary>
        ''' Style_OFF by default. Init_InputInfo overrides it for the number, use-kind and
        ''' last-update fields of a freshly built layout, whatever the defaults hold.
        ''' </summary>
        Public Int_NecessaryInput As NSD_NecessaryInput_Style
        ''' <summary>
        ''' Kept as a string even for check boxes and numbers, for example "0" for a send check box
        ''' and "1" for a send day.
        ''' </summary>
        Public Str_InitValue As String
        ''' <summary>
        ''' Both flags default to True. Message fields that are held in the data but not shown on
        ''' the input screen set both to False.
        ''' </summary>
        Public Bln_CtrlDataInput As Boolean
        Public Bln_InputPgVisible As Boolean
        Public Int_HeaderMeisaiStyle As NSDControlMove.NSD_CM_HEADER_MEISAI_STYLE
        ''' <summary>
        ''' Set by GetTableFieldName to the field number it was asked for, so in a built layout it
        ''' matches the entry's position in Items.
        ''' </summary>
        Public Int_FieldNo As Integer
        Public Bln_Move As Boolean
        Public Bln_NothingMove As Boolean
        ''' <summary>
        ''' Defaults to 1, the only value this class gives it.
        ''' </summary>
        Public Int_MaxLineCount As Integer


        ''' <summary>
        ''' Every setting shared with NSDTableItemInputInfo_Entry starts at the same default as in
        ''' that class's constructor. Copying a field the per-table functions leave untouched
        ''' therefore changes nothing in a new entry.
        ''' </summary>
        Sub New()
            Str_Name = Nothing
            Str_InsideName = Nothing
            Txt_IMEMode = Windows.Forms.ImeMode.[On]
            Txt_InputString = NSDTextBox.INPUT_STRING.ALL
            Txt_ReadOnly = False
            Int_ControlKind = NSD_INPUT_CONTROL_KIND.Kind_TextBox
            Int_LinkTableNo = -1
            Str_LinkFieldNo = Nothing
            Str_LinkDispFieldNo = Nothing
            Int_LinkSelectStyle = NSD_FIELDINFO_LINK_SELECT_STYLE.STYLE_CHANGE
            Int_GroupNo = -1
            Int_SkipGroupNo = -1
            Int_MaxInputCount = 0
            Int_InputStyle = NSDTextBox.NSD_TEXT_INPUT_STYLE.INPUT_NORMAL
            Int_Specially_InputStyle = NSD_INPUT_SPECIALLY_STYLE.Style_Nomal
            Str_Explanation = Nothing
            Str_ComboBoxContents = Nothing
            Int_NecessaryInput = NSD_NecessaryInput_Style.Style_OFF
            Str_InitValue = Nothing
            Bln_CtrlDataInput = True
            Bln_InputPgVisible = True
            Int_HeaderMeisaiStyle = NSDControlMove.NSD_CM_HEADER_MEISAI_STYLE.Style_Unknown
            Int_FieldNo = -1
            Bln_Move = False
            Bln_NothingMove = False
            Int_MaxLineCount = 1
        End Sub

        ''' <summary>
        ''' Every field is a value type or a string, so the member-wise copy shares nothing that
        ''' can be changed through the original.
        ''' </summary>
        Public Function Clone() As NSD_PG_TableFieldInfo
            ' MemberwiseClone returns Object of the same runtime type as Me, so DirectCast only
            ' restores the static type.
            Return DirectCast(Me.MemberwiseClone(), NSD_PG_TableFieldInfo)
        End Function

        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            ' Lets code that holds the object as ICloneable get the same copy as the typed Clone.
            Return Me.Clone()
        End Function
    End Class

    ''' <summary>入力用テーブルデータ</summary>
    <Xml.Serialization.XmlRootAttribute("NSDTILII")> _
    Public Class NSDTableItemListInputInfoList
        ''' <summary>
        ''' Both arrays are indexed by layout number. List holds the field settings and
        ''' CtrlIndexNo holds the matching control indexes.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("List", Order:=0)> _
        Public List() As NSDTableItemInputInfo

        ''' <summary>
        ''' Init_InputInfo recomputes this index array after every read or rebuild, so it always
        ''' follows the control kinds stored in List.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("CIndex", Order:=0)> _
        Public CtrlIndexNo() As NSDTableItemIndexInfo
    End Class

    ''' <summary>入力用テーブルデータ</summary>
    <Xml.Serialization.XmlRootAttribute("NSDTIII")> _
    Public Class NSDTableItemInputInfo
        ''' <summary>
        ''' A layout built from defaults has one entry per field number, from 0 to the table's
        ''' MaxIndex. A layout read from a file holds whatever entries that file had.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("Items", Order:=0)> _
        Public Items() As NSDTableItemInputInfo_Entry
        ''' <summary>
        ''' Not written to the XML file. It is filled in after reading or building so the layout
        ''' can be saved back to the same path.
        ''' </summary>
        <Xml.Serialization.XmlIgnoreAttribute()>
        Public FileName As String = Nothing
    End Class

    ''' <summary>入力用テーブルデータ</summary>
    <Xml.Serialization.XmlRootAttribute("NSDTIII2")> _
    Public Class NSDTableItemIndexInfo
        ''' <summary>
        ''' For each field, the position of its control among the controls of the same kind. Text
        ''' boxes and check boxes are counted separately.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("Items", Order:=0)> _
        Public Items() As Integer
    End Class

    ''' <summary>入力用項目設定データ</summary>
    <Xml.Serialization.XmlRootAttribute("ENT")> _
    Public Class NSDTableItemInputInfo_Entry

        ''' <summary>
        ''' The element names N00 to N21 form the saved file format. Renaming or renumbering
        ''' them stops existing files from loading those values.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("N00", Order:=0)> _
        Public Str_Name As String

        <Xml.Serialization.XmlElementAttribute("N01", Order:=1)> _
        Public Txt_IMEMode As Windows.Forms.ImeMode

        <Xml.Serialization.XmlElementAttribute("N02", Order:=2)> _
        Public Txt_InputString As NSDTextBox.INPUT_STRING

        <Xml.Serialization.XmlElementAttribute("N03", Order:=3)> _
        Public Txt_ReadOnly As Boolean

        ''' <summary>
        ''' XmlSerializer writes enum values by member name. Renaming a member of this enum, or of
        ''' another enum saved here, stops files that use the old name from loading.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("N04", Order:=4)> _
        Public Int_ControlKind As NSD_INPUT_CONTROL_KIND

        ''' <summary>
        ''' Saved as -1 unless a layout file holds another value.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("N05", Order:=5)> _
        Public Int_LinkTableNo As Integer

        <Xml.Serialization.XmlElementAttribute("N06", Order:=6)> _
        Public Str_LinkFieldNo As String

        <Xml.Serialization.XmlElementAttribute("N07", Order:=7)> _
        Public Str_LinkDispFieldNo As String

        <Xml.Serialization.XmlElementAttribute("N08", Order:=8)> _
        Public Int_LinkSelectStyle As NSD_FIELDINFO_LINK_SELECT_STYLE

        <Xml.Serialization.XmlElementAttribute("N09", Order:=9)> _
        Public Int_GroupNo As Integer

        <Xml.Serialization.XmlElementAttribute("N10", Order:=10)> _
        Public Int_MaxInputCount As Integer

        <Xml.Serialization.XmlElementAttribute("N11", Order:=11)> _
        Public Int_InputStyle As NSDTextBox.NSD_TEXT_INPUT_STYLE

        <Xml.Serialization.XmlElementAttribute("N12", Order:=12)> _
        Public Int_Specially_InputStyle As NSD_INPUT_SPECIALLY_STYLE

        ''' <summary>
        ''' Str_InsideName is element N13, although it comes second in the settings class. Its place
        ''' in the file is fixed by the element number, not by the field order there.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("N13", Order:=13)> _
        Public Str_InsideName As String

        <Xml.Serialization.XmlElementAttribute("N14", Order:=14)> _
        Public Str_Explanation As String

        <Xml.Serialization.XmlElementAttribute("N15", Order:=15)> _
        Public Str_ComboBoxContents As String

        <Xml.Serialization.XmlElementAttribute("N16", Order:=16)> _
        Public Int_NecessaryInput As NSD_NecessaryInput_Style

        <Xml.Serialization.XmlElementAttribute("N17", Order:=17)> _
        Public Str_InitValue As String

        <Xml.Serialization.XmlElementAttribute("N18", Order:=18)> _
        Public Bln_CtrlDataInput As Boolean

        <Xml.Serialization.XmlElementAttribute("N19", Order:=19)> _
        Public Bln_InputPgVisible As Boolean

        <Xml.Serialization.XmlElementAttribute("N20", Order:=20)> _
        Public Int_HeaderMeisaiStyle As NSDControlMove.NSD_CM_HEADER_MEISAI_STYLE

        ''' <summary>
        ''' Holds the field number the entry was built for. Entries read from a file keep the stored
        ''' number.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute("N21", Order:=21)> _
        Public Int_FieldNo As Integer

        ''' <summary>
        ''' The serializer builds each entry with this constructor, so an element missing from a
        ''' file keeps the default set here.
        ''' </summary>
        Sub New()
            Str_Name = Nothing
            Txt_IMEMode = Windows.Forms.ImeMode.[On]
            Txt_InputString = NSDTextBox.INPUT_STRING.ALL
            Txt_ReadOnly = False
            Int_ControlKind = NSD_INPUT_CONTROL_KIND.Kind_TextBox
            Int_LinkTableNo = -1
            Str_LinkFieldNo = Nothing
            Str_LinkDispFieldNo = Nothing
            Int_LinkSelectStyle = NSD_FIELDINFO_LINK_SELECT_STYLE.STYLE_CHANGE
            Int_GroupNo = -1
            Int_MaxInputCount = 0
            Int_InputStyle = NSDTextBox.NSD_TEXT_INPUT_STYLE.INPUT_NORMAL
            Int_Specially_InputStyle = NSD_INPUT_SPECIALLY_STYLE.Style_Nomal
            Str_InsideName = Nothing
            Str_Explanation = Nothing
            Str_ComboBoxContents = Nothing
            Int_NecessaryInput = NSD_NecessaryInput_Style.Style_OFF
            Str_InitValue = Nothing
            Bln_CtrlDataInput = True
            Bln_InputPgVisible = True
            Int_HeaderMeisaiStyle = NSDControlMove.NSD_CM_HEADER_MEISAI_STYLE.Style_Unknown
            ' Uses the same defaults as NSD_PG_TableFieldInfo, so a default-built entry and an
            ' entry read from a file with missing elements agree on the unset values.
            Int_FieldNo = -1
        End Sub
    End Class

    '入力用テーブル定義
    Private Cls_TableInputInfo() As NSDTableItemListInputInfoList = Nothing

    '入力用フィールド移動
    Private Cls_DenpyouMoveInfo() As NSDControlMove.NSD_CM_MoveInfo_List = Nothing
    '入力用フィールド明細移動
    Private Cls_DenpyouMeisaiMoveInfoList(,) As ArrayList = Nothing

    '入力用テーブルデータ設定情報
    Public Property TableCtrlIndex(ByVal IntVal_TableNo As Integer, ByVal IntVal_StyleNo As Integer) As NSDTableItemIndexInfo
        Get
            ' Table -1 and numbers above the array bound return Nothing.
            If Cls_TableInputInfo IsNot Nothing AndAlso _
                Cls_TableInputInfo.Length - 1 >= IntVal_TableNo Then
                ' Needed as a separate check because -1 always passes the bound test: Length - 1
                ' is never below -1.
                If IntVal_TableNo = -1 Then
                    Return Nothing
                End If
                ' The layout number is used as given. It must lie inside the table's CtrlIndexNo
                ' array, and Init_InputInfo must already have filled the table slot.
                Return Cls_TableInputInfo(IntVal_TableNo).CtrlIndexNo(IntVal_StyleNo)
            Else
                Return Nothing
            End If
        End Get
        Set(value As NSDTableItemIndexInfo)
            ' Writes to table -1 or to a table outside the array are ignored.
            If Cls_TableInputInfo IsNot Nothing AndAlso _
                Cls_TableInputInfo.Length - 1 >= IntVal_TableNo AndAlso _
                IntVal_TableNo <> -1 Then
                ' Replaces only the index array of that layout. The field settings in List stay as
                ' they are.
                Cls_TableInputInfo(IntVal_TableNo).CtrlIndexNo(IntVal_StyleNo) = value
            End If
        End Set
    End Property

    '入力用テーブルデータ設定情報
    Default Public Property TableInputInfo(ByVal IntVal_TableNo As Integer, ByVal IntVal_StyleNo As Integer) As NSDTableItemInputInfo
        Get
            ' As the Default property, instance(table, layout) reads and writes through here. For
            ' example, instance(0, 0) is layout 0 of table 0.
            If Cls_TableInputInfo IsNot Nothing AndAlso _
                Cls_TableInputInfo.Length - 1 >= IntVal_TableNo Then
                If IntVal_TableNo = -1 Then
                    Return Nothing
                End If
                ' Returns the layout object itself, a reference into the array. Changes the caller
                ' makes are seen by later readers and by Write_TableInputInfo.
                Return Cls_TableInputInfo(IntVal_TableNo).List(IntVal_StyleNo)
            Else
                ' Out-of-range table numbers return Nothing. Layout numbers are passed
                ' straight to the List array.
                Return Nothing
            End If
        End Get
        Set(value As NSDTableItemInputInfo)
            If Cls_TableInputInfo IsNot Nothing AndAlso _
                Cls_TableInputInfo.Length - 1 >= IntVal_TableNo AndAlso _
                IntVal_TableNo <> -1 Then
                ' The FileName travels with the assigned object, so the single-argument
                ' Write_TableInputInfo saves it wherever that object's own FileName points.
                Cls_TableInputInfo(IntVal_TableNo).List(IntVal_StyleNo) = value
            End If
        End Set
    End Property

    ''' <summary>入力用フィールド移動リスト情報</summary>
    Public Property DenpyouMoveInfo(ByVal IntVal_StyleNo As Integer) As NSDControlMove.NSD_CM_MoveInfo_List
        Get
            ' Layout numbers above the array bound, or a list not yet created, return Nothing.
            If Cls_DenpyouMoveInfo IsNot Nothing AndAlso _
                Cls_DenpyouMoveInfo.Length - 1 >= IntVal_StyleNo Then
                ' Returns the stored list reference, which may itself be Nothing.
                Return Cls_DenpyouMoveInfo(IntVal_StyleNo)
            Else
                Return Nothing
            End If
        End Get
        Set(value As NSDControlMove.NSD_CM_MoveInfo_List)
            If Cls_DenpyouMoveInfo IsNot Nothing AndAlso _
                Cls_DenpyouMoveInfo.Length - 1 >= IntVal_StyleNo Then
                ' Stores the value only when the array exists and has a slot for the layout.
                ' Otherwise the value is dropped without notice.
                Cls_DenpyouMoveInfo(IntVal_StyleNo) = value
            End If
        End Set
    End Property

    ''' <summary>利用ヘッドー数（伝票初期化用）</summary>
    Private IntCls_UsedHeaderCount As Integer = 0
    ''' <summary>利用ヘッドー数（伝票初期化用）</summary>
    Public Property UsedHeaderCount() As Integer
        Get
            Return IntCls_UsedHeaderCount
        End Get
        Set(ByVal value As Integer)
            ' Stored as given, with no range check.
            IntCls_UsedHeaderCount = value
        End Set
    End Property

    '■初期化
    Sub New()
        ' The constructor prepares nothing. Init_InputInfo must run a full build before the
        ' indexers return any layout.
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>指定クラス内にあるオブジェクトのリソース解放</summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        ' All failures are swallowed, so Dispose never throws.
        Try
            '入力用テーブル定義
            If Cls_TableInputInfo IsNot Nothing Then
                ' Each table is emptied from the innermost entries outward. Every reference is set
                ' to Nothing before the array that holds it is dropped.
                For Cnt As Integer = 0 To Cls_TableInputInfo.Length - 1
                    If Cls_TableInputInfo(Cnt) IsNot Nothing Then
                        '情報
                        If Cls_TableInputInfo(Cnt).List IsNot Nothing Then
                            For Cnt2 As Integer = 0 To Cls_TableInputInfo(Cnt).List.Length - 1
                                If Cls_TableInputInfo(Cnt).List(Cnt2).Items IsNot Nothing Then
                                    For Cnt3 As Integer = 0 To Cls_TableInputInfo(Cnt).List(Cnt2).Items.Length - 1
                                        Cls_TableInputInfo(Cnt).List(Cnt2).Items(Cnt3) = Nothing
                                    Next
                                    Cls_TableInputInfo(Cnt).List(Cnt2).Items = Nothing
                                End If
                                Cls_TableInputInfo(Cnt).List(Cnt2) = Nothing
                            Next
                            Cls_TableInputInfo(Cnt).List = Nothing
                        End If
                        Cls_TableInputInfo(Cnt) = Nothing
                    End If
                Next
                ' Once the array is gone, every indexer returns Nothing until Init_InputInfo runs
                ' another full build.
                Cls_TableInputInfo = Nothing
            End If

            '入力用フィールド移動
            If Cls_DenpyouMoveInfo IsNot Nothing Then
                For Cnt As Integer = 0 To Cls_DenpyouMoveInfo.Length - 1
                    If Cls_DenpyouMoveInfo(Cnt) IsNot Nothing Then
                        ' Drops the list array of each move list, then the slot itself.
                        Cls_DenpyouMoveInfo(Cnt).List = Nothing
                        Cls_DenpyouMoveInfo(Cnt) = Nothing
                    End If
                Next
                Cls_DenpyouMoveInfo = Nothing
            End If

            '入力用フィールド明細移動
            If Cls_DenpyouMeisaiMoveInfoList IsNot Nothing Then
                ' Both dimensions of the detail move array are walked. Any cell may be Nothing or
                ' may hold an ArrayList of move lists.
                For CntX As Integer = 0 To Cls_DenpyouMeisaiMoveInfoList.GetLength(0) - 1
                    For CntY As Integer = 0 To Cls_DenpyouMeisaiMoveInfoList.GetLength(1) - 1
                        If Cls_DenpyouMeisaiMoveInfoList(CntX, CntY) IsNot Nothing Then
                            For CntZ As Integer = 0 To Cls_DenpyouMeisaiMoveInfoList(CntX, CntY).Count - 1
                                ' Each ArrayList item must be an NSD_CM_MoveInfo_List for the cast
                                ' to succeed. A failing cast ends the clean-up through the catch.
                                Dim ClsWork_NSD_CM_MoveInfo_List As NSDControlMove.NSD_CM_MoveInfo_List = DirectCast( _
                                    Cls_DenpyouMeisaiMoveInfoList(CntX, CntY).Item(CntZ), _
                                    NSDControlMove.NSD_CM_MoveInfo_List _
                                    )
                                For Cnt2 As Integer = 0 To ClsWork_NSD_CM_MoveInfo_List.List.Length - 1
                                    ClsWork_NSD_CM_MoveInfo_List.List(Cnt2) = Nothing
                                Next
                                ClsWork_NSD_CM_MoveInfo_List.List = Nothing
                                ' Only the local variable is cleared here. The item stays in the
                                ' ArrayList, with its List array now Nothing.
                                ClsWork_NSD_CM_MoveInfo_List = Nothing
                            Next
                        End If
                    Next
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>入力用テーブル定義の設定</summary>
    Public Function Init_InputInfo( _
                    Optional ByVal StrVal_Folder As String = Nothing, _
                    Optional ByVal IntVal_InitTableNo As Integer = -1, _
                    Optional ByVal IntVal_DataStyleNo As Integer = -1 _
                    ) As Boolean
        ' StrVal_Folder replaces the base folder. IntVal_InitTableNo picks one table by its
        ' TableNo, or -1 for all. IntVal_DataStyleNo picks one layout of that table, or -1 for
        ' all. A full build re-creates the table array with ReDim without Preserve, so layouts
        ' from an earlier build are discarded.
        Dim Ret As Boolean = False
        Try
            ' Without a system data folder nothing is built and the function returns False.
            If String.IsNullOrEmpty(Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder) Then
                ' Leaves with Ret still False and the table array unchanged.
                Exit Try
            End If

            '入力用テーブル定義の生成
            If IntVal_InitTableNo = -1 Then
                ' The table array is created only on a full build, with slots 0 to 3. A call
                ' with a table number relies on an earlier full build having created it.
                ReDim Cls_TableInputInfo(NSDSystemTable.TableNo.MaxIndex)
            End If

            '保存先指定
            Dim StrWork_Folder As String = StrVal_Folder
            ' An empty or Nothing folder argument falls back to the system data folder, which the
            ' check above has already found to be non-empty.
            If String.IsNullOrEmpty(StrWork_Folder) Then
                StrWork_Folder = Mdl_Common.ClsPub_PgInfo.Str_SystemDataFolder
            End If
            ' Adds the trailing separator so that InputInfo becomes a subfolder and is not
            ' glued to the folder name.
            If StrWork_Folder.EndsWith(System.IO.Path.DirectorySeparatorChar) = False Then
                StrWork_Folder += System.IO.Path.DirectorySeparatorChar
            End If
            ' For example, a base folder Sys becomes Sys\ and then Sys\InputInfo\ on Windows. The
            ' layout files of every table go into this one subfolder.
            StrWork_Folder = StrWork_Folder & "InputInfo" & System.IO.Path.DirectorySeparatorChar
            Dim StrExtension As String = "."
            ' Joined after the name to give every layout file its .NSD extension.
            Dim StrExtension2 As String = "NSD"

            'テーブルループ
            For CntTable As Integer = 0 To Mdl_Common.ClsPub_DataFile.UseTableName.Count - 1
                'データテーブル番号に対する定義ファイルが読まれているか？
                If IntVal_InitTableNo <> -1 AndAlso DirectCast(Mdl_Common.ClsPub_DataFile.UseTableName(CntTable), NSDDataFile.NSD_DataFileInfoName).TableNo <> IntVal_InitTableNo Then
                    ' Tables whose TableNo differs are skipped. If no table matches, nothing
                    ' changes and the function still returns True.
                    Continue For
                End If
                '読み込まれたファイル情報を取得
                Dim ClsWork_NSD_DataFileInfo As NSDDataFile.NSD_DataFileInfo = Mdl_Common.ClsPub_DataFile(DirectCast( _
                     Mdl_Common.ClsPub_DataFile.UseTableName(CntTable), NSDDataFile.NSD_DataFileInfoName).FileNo)


                '伝票タイプ別処理
                Dim IntWork_DataTableStyle As NSDDataFile.NSD_DATA_TABLE_STYLE = ClsWork_NSD_DataFileInfo.DataTableStyle
                ' Both stay 0 unless they are set below, so by default a table gets exactly one
                ' layout, number 0.
                Dim StyleStartIndex As Integer = 0
                Dim StyleMaxIndex As Integer = 0
                Select Case IntWork_DataTableStyle
                    ' The four master styles need no change and keep their single layout.
                    Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER, _
                         NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_SOURCE, _
                         NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_Sub, _
                         NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_Sub_List
                        '特に処理なし
                    Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_LINK_MASTER
                        ' A link master is set up exactly like a plain master, with one layout
                        ' numbered 0.
                        IntWork_DataTableStyle = NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER

                    Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_DENPYOU, _
                         NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_DENPYOU_MEISAI
                        ' The slip data style sets the layout count. A slip style not listed here
                        ' keeps the slip table style and one layout, number 0.
                        Select Case ClsWork_NSD_DataFileInfo.DataTableDenpyouStyle
                            Case NSDDataFile.NSD_DENPYOU_DATA_STYLE.STYLE_ONE_DATA
                                ' A slip that holds a single data layout is handled as a
                                ' master with layout 0.
                                IntWork_DataTableStyle = NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER
                                ' Leaves the inner Select. Nothing else in this outer Case follows
                                ' it.
                                Exit Select
                            Case NSDDataFile.NSD_DENPYOU_DATA_STYLE.STYLE_ONE_ANY_STYLE_DATA
                                ' One layout per FileClass element. For example, 3 elements
                                ' give layouts 0 to 2, stored as files ending _InputInfo_0.NSD
                                ' to _InputInfo_2.NSD.
                                If IsArray(ClsWork_NSD_DataFileInfo.FileClass) Then
                                    ' An empty FileClass array gives -1, so no layout of this
                                    ' table is processed. No array at all leaves the single layout
                                    ' 0.
                                    StyleMaxIndex = ClsWork_NSD_DataFileInfo.FileClass.Length - 1
                                End If
                                IntWork_DataTableStyle = NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER
                            ' This style keeps its slip table style and is handled by the slip
                            ' branch below. Every layout up to StyleMaxIndex still gets its
                            ' own file.
                            Case NSDDataFile.NSD_DENPYOU_DATA_STYLE.STYLE_HEAD_MEISAI_ANY_STYLE
                                If IsArray(ClsWork_NSD_DataFileInfo.FileClass) Then
                                    ' Here too the FileClass element count decides the layouts.
                                    ' For example, 2 elements give layouts 0 and 1.
                                    StyleMaxIndex = ClsWork_NSD_DataFileInfo.FileClass.Length - 1
                                End If
                        End Select
                End Select
                ' The loop narrows to one layout only when both a table and a layout number
                ' are given. Otherwise every layout from 0 to StyleMaxIndex is processed.
                If IntVal_InitTableNo <> -1 AndAlso IntVal_DataStyleNo <> -1 Then
                    ' For example, table number 1 with layout 2 runs the loop once, with
                    ' CntDataStyle equal to 2. A layout number given without a table number is
                    ' ignored.
                    StyleStartIndex = IntVal_DataStyleNo
                    StyleMaxIndex = IntVal_DataStyleNo
                End If

                '伝票タイプ別処理
                Select Case IntWork_DataTableStyle
                    ' Master-style tables take this branch, including slips turned into masters
                    ' above.
                    Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER, _
                         NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_Sub, _
                         NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_SOURCE, _
                         NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_MASTER_Sub_List
                        'システムデータの入力用フィールド定義ファイル名
                        For CntDataStyle As Integer = StyleStartIndex To StyleMaxIndex
                            ' The name is the folder, then GetFileNameOnly of the data file name,
                            ' then _InputInfo_, the layout number and .NSD. Layout 2 therefore
                            ' ends _InputInfo_2.NSD.
                            Dim StrSysDataInputInfoFileName As String = _
                               StrWork_Folder & Mdl_FileFolder.GetFileNameOnly(ClsWork_NSD_DataFileInfo.FileName) & "_InputInfo_" & CntDataStyle.ToString & StrExtension & StrExtension2
                            ' On a full build, the table holder and both per-layout arrays are
                            ' created once, at the first layout. Later layouts of the same table
                            ' reuse them.
                            If IntVal_InitTableNo = -1 Then
                                If Cls_TableInputInfo(CntTable) Is Nothing Then
                                    Cls_TableInputInfo(CntTable) = New NSDTableItemListInputInfoList
                                End If
                                If Cls_TableInputInfo(CntTable).List Is Nothing Then
                                    ' ReDim to StyleMaxIndex gives StyleMaxIndex + 1 slots, for
                                    ' example 3 slots when FileClass has 3 elements.
                                    ReDim Cls_TableInputInfo(CntTable).List(StyleMaxIndex)
                                End If
                                If Cls_TableInputInfo(CntTable).CtrlIndexNo Is Nothing Then
                                    ReDim Cls_TableInputInfo(CntTable).CtrlIndexNo(StyleMaxIndex)
                                End If
                            Else
                                '###既に生成されている情報は削除する。
                                If Cls_TableInputInfo IsNot Nothing AndAlso _
                                   Cls_TableInputInfo(CntTable) IsNot Nothing AndAlso _
                                   Cls_TableInputInfo(CntTable).List IsNot Nothing Then
                                    '情報
                                    For Cnt2 As Integer = 0 To Cls_TableInputInfo(CntTable).List.Length - 1
                                        ' Only the entry of the layout being rebuilt is
                                        ' cleared. The other layouts of the same table stay as
                                        ' they are.
                                        If CntDataStyle = Cnt2 Then
                                            ' The fields are released first and then the layout
                                            ' slot, so the code below starts from an empty slot.
                                            If Cls_TableInputInfo(CntTable).List(Cnt2).Items IsNot Nothing Then
                                                For Cnt3 As Integer = 0 To Cls_TableInputInfo(CntTable).List(Cnt2).Items.Length - 1
                                                    Cls_TableInputInfo(CntTable).List(Cnt2).Items(Cnt3) = Nothing
                                                Next
                                                Cls_TableInputInfo(CntTable).List(Cnt2).Items = Nothing
                                            End If
                                            Cls_TableInputInfo(CntTable).List(Cnt2) = Nothing
                                        End If
                                    Next
                                End If
                            End If

                            'テーブルのフィールド定義ファイルがあるか
                            Dim FgFind As Boolean = False
                            ' Saved files are read only on a full build. When a table number
                            ' is given, that table's layout is always rebuilt from the
                            ' defaults and written back, so its saved file is overwritten.
                            If IntVal_InitTableNo = -1 AndAlso _
                               Mdl_FileFolder.IsFile(StrSysDataInputInfoFileName) Then
                                '読み込み
                                If Me.Read_TableInputInfo(StrSysDataInputInfoFileName, Cls_TableInputInfo(CntTable).List(CntDataStyle)) Then
                                    ' The slot is handed to the reader to fill. Only a True result
                                    ' keeps what was read; otherwise the defaults below replace
                                    ' the slot.
                                    FgFind = True
                                End If
                            End If
                            ' Reached when no file exists, when the read failed, or when one table
                            ' is being rebuilt.
                            If FgFind = False Then
                                '無ければ初期設定の内容で生成する
                                Cls_TableInputInfo(CntTable).List(CntDataStyle) = New NSDTableItemInputInfo
                                ' GetTableFieldMaxCount returns the highest field index, not a
                                ' count, so the array holds one entry per field. For example,
                                ' the message table's MaxIndex of 27 gives 28 entries,
                                ' Txt_MessageKind through Txt_DataInputLastDay.
                                ReDim Cls_TableInputInfo(CntTable).List(CntDataStyle).Items(GetTableFieldMaxCount(CntTable, CntDataStyle, NSD_MAX_INDEX_STYLE.Style_All))
                                ' Each field starts from a new entry, so any setting the defaults
                                ' do not copy keeps the entry constructor's value.
                                For CntField As Integer = 0 To Cls_TableInputInfo(CntTable).List(CntDataStyle).Items.Length - 1
                                    '初期化
                                    Cls_TableInputInfo(CntTable).List(CntDataStyle).Items(CntField) = New NSDTableItemInputInfo_Entry

                                    '項目設定
                                    Dim ClsWork_NSD_PG_TableFieldInfo As NSD_PG_TableFieldInfo = Nothing
                                    ' CntTable, the position in UseTableName, is passed as the
                                    ' NSDSystemTable.TableNo. The order of the used tables
                                    ' must therefore match the table numbers for the right
                                    ' defaults to be built.
                                    GetTableFieldName(CntTable, CntField, ClsWork_NSD_PG_TableFieldInfo, CntDataStyle)
                                    With Cls_TableInputInfo(CntTable).List(CntDataStyle).Items(CntField)
                                        ' An empty default name leaves Str_Name as Nothing.
                                        If String.IsNullOrEmpty(ClsWork_NSD_PG_TableFieldInfo.Str_Name) = False Then
                                            .Str_Name = ClsWork_NSD_PG_TableFieldInfo.Str_Name
                                        End If
                                        ' The Select blocks below match on this inside name, which
                                        ' is the name the field function returned.
                                        .Str_InsideName = ClsWork_NSD_PG_TableFieldInfo.Str_InsideName
                                        .Txt_IMEMode = ClsWork_NSD_PG_TableFieldInfo.Txt_IMEMode
                                        .Txt_InputString = ClsWork_NSD_PG_TableFieldInfo.Txt_InputString
                                        .Int_ControlKind = ClsWork_NSD_PG_TableFieldInfo.Int_ControlKind
                                        .Int_LinkTableNo = ClsWork_NSD_PG_TableFieldInfo.Int_LinkTableNo
                                        .Str_LinkFieldNo = ClsWork_NSD_PG_TableFieldInfo.Str_LinkFieldNo
                                        .Str_LinkDispFieldNo = ClsWork_NSD_PG_TableFieldInfo.Str_LinkDispFieldNo
                                        .Int_LinkSelectStyle = ClsWork_NSD_PG_TableFieldInfo.Int_LinkSelectStyle
                                        .Int_GroupNo = ClsWork_NSD_PG_TableFieldInfo.Int_GroupNo
                                        .Int_MaxInputCount = ClsWork_NSD_PG_TableFieldInfo.Int_MaxInputCount
                                        .Int_InputStyle = ClsWork_NSD_PG_TableFieldInfo.Int_InputStyle
                                        .Int_Specially_InputStyle = ClsWork_NSD_PG_TableFieldInfo.Int_Specially_InputStyle
                                        .Str_Explanation = ClsWork_NSD_PG_TableFieldInfo.Str_Explanation
                                        .Str_ComboBoxContents = ClsWork_NSD_PG_TableFieldInfo.Str_ComboBoxContents
                                        ' Copied first so the rule below can override it for the
                                        ' number and use-kind fields.
                                        .Int_NecessaryInput = ClsWork_NSD_PG_TableFieldInfo.Int_NecessaryInput

                                        ' The number and use-kind fields are always required
                                        ' in a freshly built layout, whatever the defaults
                                        ' say. Layouts read from a file keep their stored
                                        ' setting.
                                        Select Case .Str_InsideName
                                            ' In the message table, Txt_No and Txt_UseKind take
                                            ' their inside names from these constants, so both
                                            ' become Style_FixON. Txt_Subject keeps the Style_ON
                                            ' it got from its defaults.
                                            Case Mdl_Common.StrPub_Field_Name_No, _
                                                 Mdl_Common.StrPub_Field_Name_UseKind
                                                .Int_NecessaryInput = NSD_NecessaryInput_Style.Style_FixON
                                            Case Else
                                                Exit Select
                                        End Select

                                        .Str_InitValue = ClsWork_NSD_PG_TableFieldInfo.Str_InitValue
                                        .Bln_CtrlDataInput = ClsWork_NSD_PG_TableFieldInfo.Bln_CtrlDataInput
                                        .Bln_InputPgVisible = ClsWork_NSD_PG_TableFieldInfo.Bln_InputPgVisible
                                        .Int_HeaderMeisaiStyle = ClsWork_NSD_PG_TableFieldInfo.Int_HeaderMeisaiStyle
                                        ' Equals CntField, because GetTableFieldName stored the
                                        ' field number it was given.
                                        .Int_FieldNo = ClsWork_NSD_PG_TableFieldInfo.Int_FieldNo

                                        ' The last-update day is always date input, never
                                        ' required, and read-only in a freshly built layout.
                                        ' It is maintained by the program, not typed in.
                                        Select Case .Str_InsideName
                                            Case Mdl_Common.StrPub_Field_Name_DataInputLastDay
                                                .Txt_InputString = NSDTextBox.INPUT_STRING.DateNo
                                                .Int_NecessaryInput = NSD_NecessaryInput_Style.Style_FixOFF
                                                .Txt_ReadOnly = True
                                            Case Else
                                                ' Other fields take the read-only flag from the
                                                ' defaults. The defaults set it only for
                                                ' Txt_Next_SenderMonth and Txt_Next_SenderDay of the
                                                ' message table.
                                                .Txt_ReadOnly = ClsWork_NSD_PG_TableFieldInfo.Txt_ReadOnly
                                        End Select
                                    End With
                                Next

                                '保存
                                Write_TableInputInfo(StrSysDataInputInfoFileName, Cls_TableInputInfo(CntTable).List(CntDataStyle))

                            End If
                            ' FileName is not serialized, so it is set here for both read and
                            ' rebuilt layouts. This lets the single-argument read and write
                            ' overloads find the file again.
                            Cls_TableInputInfo(CntTable).List(CntDataStyle).FileName = StrSysDataInputInfoFileName

                            ' The index table is rebuilt on every run, for read and rebuilt
                            ' layouts alike. The saved layout files never hold control indexes.
                            Cls_TableInputInfo(CntTable).CtrlIndexNo(CntDataStyle) = New NSDTableItemIndexInfo
                            Dim tbIndex As Integer = 0
                            ' Separate running counters, each starting at 0 for every layout.
                            Dim cbxIndex As Integer = 0
                            ' Each field gets its position among controls of its own kind,
                            ' counted separately for text boxes and check boxes. In the
                            ' default message layout, fields 0 to 8 get text indexes 0 to 8,
                            ' Chk_SenderDay01 (field 9) gets check index 0, and
                            ' Txt_SenderDay01 (field 10) gets text index 9. This ends at 24
                            ' text and 4 check indexes, which matches TextBoxCount and
                            ' CheckBoxCount.
                            ReDim Cls_TableInputInfo(CntTable).CtrlIndexNo(CntDataStyle).Items(GetTableFieldMaxCount(CntTable, CntDataStyle, NSD_MAX_INDEX_STYLE.Style_All))
                            For CntField As Integer = 0 To Cls_TableInputInfo(CntTable).List(CntDataStyle).Items.Length - 1
                                ' The index follows the control kind stored in the list, which
                                ' may come from a saved file. Kind_NumericUpDown entries get
                                ' no index and keep the array default of 0.
                                Select Case Cls_TableInputInfo(CntTable).List(CntDataStyle).Items(CntField).Int_ControlKind
                                    ' Takes the next text-box number, then moves that counter on.
                                    Case NSD_INPUT_CONTROL_KIND.Kind_TextBox
                                        '###テキストボックス
                                        Cls_TableInputInfo(CntTable).CtrlIndexNo(CntDataStyle).Items(CntField) = tbIndex
                                        tbIndex += 1
                                    ' Check boxes draw from their own counter, so the first check
                                    ' box gets 0 even after many text boxes.
                                    Case NSD_INPUT_CONTROL_KIND.Kind_CheckBox
                                        '###チェックボックス
                                        Cls_TableInputInfo(CntTable).CtrlIndexNo(CntDataStyle).Items(CntField) = cbxIndex
                                        cbxIndex += 1
                                End Select
                            Next
                        Next

                    ' Slip tables go through the same steps as the master branch: per-layout
                    ' slots, clearing on a single-table call, reading or building the defaults,
                    ' setting FileName, and numbering the controls.
                    Case NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_DENPYOU, _
                         NSDDataFile.NSD_DATA_TABLE_STYLE.STYLE_DENPYOU_MEISAI
                        'システムデータの入力用フィールド定義ファイル名
                        For CntDataStyle As Integer = StyleStartIndex To StyleMaxIndex
                            ' Named as in the master branch, so each slip layout gets its own
                            ' file.
                            Dim StrSysDataInputInfoFileName As String = _
                               StrWork_Folder & Mdl_FileFolder.GetFileNameOnly(ClsWork_NSD_DataFileInfo.FileName) & "_InputInfo_" & CntDataStyle.ToString & StrExtension & StrExtension2
                            ' The holder and arrays are sized once from StyleMaxIndex. For the
                            ' head-detail style, that value comes from the FileClass count.
                            If IntVal_InitTableNo = -1 Then
                                If Cls_TableInputInfo(CntTable) Is Nothing Then
                                    Cls_TableInputInfo(CntTable) = New NSDTableItemListInputInfoList
                                End If
                                If Cls_TableInputInfo(CntTable).List Is Nothing Then
                                    ReDim Cls_TableInputInfo(CntTable).List(StyleMaxIndex)
                                End If
                                If Cls_TableInputInfo(CntTable).CtrlIndexNo Is Nothing Then
                                    ReDim Cls_TableInputInfo(CntTable).CtrlIndexNo(StyleMaxIndex)
                                End If
                            Else
                                '###既に生成されている情報は削除する。
                                If Cls_TableInputInfo IsNot Nothing AndAlso _
                                   Cls_TableInputInfo(CntTable) IsNot Nothing AndAlso _
                                   Cls_TableInputInfo(CntTable).List IsNot Nothing Then
                                    '情報
                                    For Cnt2 As Integer = 0 To Cls_TableInputInfo(CntTable).List.Length - 1
                                        ' Clears just the slot being rebuilt. A single-layout call
                                        ' on a slip table leaves the other layouts readable
                                        ' through the indexers.
                                        If CntDataStyle = Cnt2 Then
                                            If Cls_TableInputInfo(CntTable).List(Cnt2).Items IsNot Nothing Then
                                                For Cnt3 As Integer = 0 To Cls_TableInputInfo(CntTable).List(Cnt2).Items.Length - 1
                                                    Cls_TableInputInfo(CntTable).List(Cnt2).Items(Cnt3) = Nothing
                                                Next
                                                Cls_TableInputInfo(CntTable).List(Cnt2).Items = Nothing
                                            End If
                                            Cls_TableInputInfo(CntTable).List(Cnt2) = Nothing
                                        End If
                                    Next
                                End If
                            End If

                            'テーブルのフィールド定義ファイルがあるか
                            Dim FgFind As Boolean = False
                            ' As in the master branch, saved files are read only on a full build.
                            If IntVal_InitTableNo = -1 AndAlso Mdl_FileFolder.IsFile(StrSysDataInputInfoFileName) Then
                                '読み込み
                                If Me.Read_TableInputInfo(StrSysDataInputInfoFileName, Cls_TableInputInfo(CntTable).List(CntDataStyle)) Then
                                    FgFind = True
                                End If
                            End If
                            If FgFind = False Then
                                '無ければ初期設定の内容で生成する
                                Cls_TableInputInfo(CntTable).List(CntDataStyle) = New NSDTableItemInputInfo
                                ' Sized by the highest field index, so Items has MaxIndex + 1
                                ' entries.
                                ReDim Cls_TableInputInfo(CntTable).List(CntDataStyle).Items(GetTableFieldMaxCount(CntTable, CntDataStyle, NSD_MAX_INDEX_STYLE.Style_All))
                                For CntField As Integer = 0 To Cls_TableInputInfo(CntTable).List(CntDataStyle).Items.Length - 1
                                    '初期化
                                    Cls_TableInputInfo(CntTable).List(CntDataStyle).Items(CntField) = New NSDTableItemInputInfo_Entry

                                    '項目設定
                                    Dim ClsWork_NSD_PG_TableFieldInfo As NSD_PG_TableFieldInfo = Nothing
                                    ' Fills a new settings object for this field, passing the
                                    ' layout number along.
                                    GetTableFieldName(CntTable, CntField, ClsWork_NSD_PG_TableFieldInfo, CntDataStyle)
                                    With Cls_TableInputInfo(CntTable).List(CntDataStyle).Items(CntField)
                                        If String.IsNullOrEmpty(ClsWork_NSD_PG_TableFieldInfo.Str_Name) = False Then
                                            .Str_Name = ClsWork_NSD_PG_TableFieldInfo.Str_Name
                                        End If
                                        .Str_InsideName = ClsWork_NSD_PG_TableFieldInfo.Str_InsideName
                                        .Txt_IMEMode = ClsWork_NSD_PG_TableFieldInfo.Txt_IMEMode
                                        .Txt_InputString = ClsWork_NSD_PG_TableFieldInfo.Txt_InputString
                                        .Int_ControlKind = ClsWork_NSD_PG_TableFieldInfo.Int_ControlKind
                                        .Int_LinkTableNo = ClsWork_NSD_PG_TableFieldInfo.Int_LinkTableNo
                                        .Str_LinkFieldNo = ClsWork_NSD_PG_TableFieldInfo.Str_LinkFieldNo
                                        .Str_LinkDispFieldNo = ClsWork_NSD_PG_TableFieldInfo.Str_LinkDispFieldNo
                                        .Int_LinkSelectStyle = ClsWork_NSD_PG_TableFieldInfo.Int_LinkSelectStyle
                                        .Int_GroupNo = ClsWork_NSD_PG_TableFieldInfo.Int_GroupNo
                                        .Int_MaxInputCount = ClsWork_NSD_PG_TableFieldInfo.Int_MaxInputCount
                                        .Int_InputStyle = ClsWork_NSD_PG_TableFieldInfo.Int_InputStyle
                                        .Int_Specially_InputStyle = ClsWork_NSD_PG_TableFieldInfo.Int_Specially_InputStyle
                                        .Str_Explanation = ClsWork_NSD_PG_TableFieldInfo.Str_Explanation
                                        .Str_ComboBoxContents = ClsWork_NSD_PG_TableFieldInfo.Str_ComboBoxContents
                                        .Int_NecessaryInput = ClsWork_NSD_PG_TableFieldInfo.Int_NecessaryInput

                                        ' The number and use-kind fields are forced to Style_FixON
                                        ' here as well.
                                        Select Case .Str_InsideName
                                            Case Mdl_Common.StrPub_Field_Name_No, _
                                                 Mdl_Common.StrPub_Field_Name_UseKind
                                                .Int_NecessaryInput = NSD_NecessaryInput_Style.Style_FixON
                                            Case Else
                                                Exit Select
                                        End Select

                                        .Str_InitValue = ClsWork_NSD_PG_TableFieldInfo.Str_InitValue
                                        .Bln_CtrlDataInput = ClsWork_NSD_PG_TableFieldInfo.Bln_CtrlDataInput
                                        .Bln_InputPgVisible = ClsWork_NSD_PG_TableFieldInfo.Bln_InputPgVisible
                                        .Int_HeaderMeisaiStyle = ClsWork_NSD_PG_TableFieldInfo.Int_HeaderMeisaiStyle
                                        .Int_FieldNo = ClsWork_NSD_PG_TableFieldInfo.Int_FieldNo

                                        ' The last-update field is forced to date input,
                                        ' Style_FixOFF and read-only, as in the master branch.
                                        Select Case .Str_InsideName
                                            Case Mdl_Common.StrPub_Field_Name_DataInputLastDay
                                                .Txt_InputString = NSDTextBox.INPUT_STRING.DateNo
                                                .Int_NecessaryInput = NSD_NecessaryInput_Style.Style_FixOFF
                                                .Txt_ReadOnly = True
                                            Case Else
                                                .Txt_ReadOnly = ClsWork_NSD_PG_TableFieldInfo.Txt_ReadOnly
                                        End Select
                                    End With
                                Next

                                '保存
                                Write_TableInputInfo(StrSysDataInputInfoFileName, Cls_TableInputInfo(CntTable).List(CntDataStyle))

                            End If
                            ' Set for both outcomes, so the single-argument read and write
                            ' overloads can find this file later.
                            Cls_TableInputInfo(CntTable).List(CntDataStyle).FileName = StrSysDataInputInfoFileName

                            Cls_TableInputInfo(CntTable).CtrlIndexNo(CntDataStyle) = New NSDTableItemIndexInfo
                            Dim tbIndex As Integer = 0
                            Dim cbxIndex As Integer = 0
                            ' Sized from the table's MaxIndex, like a freshly built Items array.
                            ' The loop below runs over the fields actually present in Items.
                            ReDim Cls_TableInputInfo(CntTable).CtrlIndexNo(CntDataStyle).Items(GetTableFieldMaxCount(CntTable, CntDataStyle, NSD_MAX_INDEX_STYLE.Style_All))
                            For CntField As Integer = 0 To Cls_TableInputInfo(CntTable).List(CntDataStyle).Items.Length - 1
                                ' Numbers text boxes and check boxes on separate counters, as in
                                ' the master branch. Other kinds keep the array default of 0.
                                Select Case Cls_TableInputInfo(CntTable).List(CntDataStyle).Items(CntField).Int_ControlKind
                                    Case NSD_INPUT_CONTROL_KIND.Kind_TextBox
                                        '###テキストボックス
                                        Cls_TableInputInfo(CntTable).CtrlIndexNo(CntDataStyle).Items(CntField) = tbIndex
                                        tbIndex += 1
                                    Case NSD_INPUT_CONTROL_KIND.Kind_CheckBox
                                        '###チェックボックス
                                        Cls_TableInputInfo(CntTable).CtrlIndexNo(CntDataStyle).Items(CntField) = cbxIndex
                                        cbxIndex += 1
                                End Select
                            Next
                        Next
                End Select
            Next
            ' True means the loop ran to its end. A failed save is caught inside
            ' Write_TableInputInfo and does not change this result. Any exception raised here
            ' stops the remaining tables and leaves the result False.
            Ret = True
        Catch ex As Exception
        End Try
        ' True only when every selected table was processed without an exception.
        Return Ret
    End Function

    ''' <summary>項目数の最大数の設定</summary>
    Enum NSD_MAX_INDEX_STYLE
        ''' <summary>
        ''' Requests the highest field index, which sizes the per-field arrays.
        ''' </summary>
        Style_All
        ''' <summary>
        ''' Requests the number of text-box fields.
        ''' </summary>
        Style_TextBoxCount
        ''' <summary>
        ''' Requests the number of check-box fields.
        ''' </summary>
        Style_CheckBoxCount
    End Enum

    ''' <summary>項目数の最大数の設定</summary>
    Enum NSD_HEADER_FOOTER_MAX_INDEX_STYLE
        ''' <summary>
        ''' Accepted by GetTableFieldMaxCount as its last argument.
        ''' </summary>
        Style_Normal
        Style_HEADER
        Style_FOOTER
    End Enum

    ''' <summary>項目数の最大数の設定</summary>
    Public Function GetTableFieldMaxCount( _
                    ByVal IntVal_TableNo As NSDSystemTable.TableNo, _
                    ByVal IntVal_DataNo As Integer, _
                    Optional ByVal IntVal_MaxStyle As NSD_MAX_INDEX_STYLE = NSD_MAX_INDEX_STYLE.Style_All, _
                    Optional ByVal IntVal_HeaderFooter As NSD_HEADER_FOOTER_MAX_INDEX_STYLE = NSD_HEADER_FOOTER_MAX_INDEX_STYLE.Style_Normal _
                    ) As Integer
        ' Stays 0 for an unknown table or an unknown style value.
        Dim Retbuf As Integer = 0
        Try

            ' Unknown tables return 0, which makes a one-entry layout where this value is used
            ' as an upper bound.
            Select Case IntVal_TableNo
                ' For the message table, the values come straight from the enum constants:
                ' Style_All gives 27, Style_TextBoxCount 24 and Style_CheckBoxCount 4.
                Case NSDSystemTable.TableNo.Tbl_MessageInfo
                    '###メッセージテーブル
                    Select Case IntVal_MaxStyle
                        Case NSD_MAX_INDEX_STYLE.Style_All
                            Retbuf = NSD_MessageInfo_TextIndex.MaxIndex
                        Case NSD_MAX_INDEX_STYLE.Style_TextBoxCount
                            Retbuf = NSD_MessageInfo_TextIndex.TextBoxCount
                        Case NSD_MAX_INDEX_STYLE.Style_CheckBoxCount
                            Retbuf = NSD_MessageInfo_TextIndex.CheckBoxCount
                        Case Else
                    End Select

                ' For the postal-code table, the same three requests give 11, 12 and 0.
                Case NSDSystemTable.TableNo.Tbl_ZipCode
                    '###郵便番号テーブル
                    Select Case IntVal_MaxStyle
                        Case NSD_MAX_INDEX_STYLE.Style_All
                            Retbuf = NSD_ZipCode_TextIndex.MaxIndex
                        Case NSD_MAX_INDEX_STYLE.Style_TextBoxCount
                            Retbuf = NSD_ZipCode_TextIndex.TextBoxCount
                        Case NSD_MAX_INDEX_STYLE.Style_CheckBoxCount
                            Retbuf = NSD_ZipCode_TextIndex.CheckBoxCount
                        Case Else
                    End Select
                Case Else
            End Select
        Catch ex As Exception

        End Try
        ' Exceptions are swallowed, so the value set before any failure is returned, or 0.
        Return Retbuf
    End Function

    ''' <summary>メッセージテーブル</summary>
    Enum NSD_MessageInfo_TextIndex
        ''' <summary>
        ''' Each member's position is the field number that Init_InputInfo and the field functions
        ''' index by. Inserting a member renumbers every later field.
        ''' </summary>
        Txt_MessageKind                 '種類
        Txt_No                          'スケジュール№
        Txt_SenderAddress               '送信先
        Txt_Subject                     '件名
        Txt_Text                        '本文
        Txt_DeadlineStyle               '期日種類
        Txt_Day01                       '期日-指定日
        Txt_Day02_Month                 '期日-月
        Txt_Day02_Day                   '期日-日
        Chk_SenderDay01                  '送信有無①
        Txt_SenderDay01                 '送信日①
        Chk_SenderDay02                  '送信有無②
        Txt_SenderDay02                 '送信日②
        Chk_SenderDay03                  '送信有無③
        Txt_SenderDay03                 '送信日③
        Txt_Next_SenderYMD              '次回送信年月日
        Txt_Before_SenderYMD            '前回送信年月日
        Txt_D_Year                      '期日年
        Txt_D_Month                     '期日月
        Txt_D_Day                       '期日の日
        Chk_SenderDay04                  '送信有無④
        Txt_SenderDay04                 '送信日④
        Txt_Next_SenderMonth            '次回送信月
        Txt_Next_SenderDay              '次回送信日
        Txt_SenderName                  '送信先名
        Txt_Memo                        'メモ
        Txt_UseKind                     '状態
        Txt_DataInputLastDay            '更新日
        ''' <summary>
        ''' StartIndex shares the value 0 with the first field.
        ''' </summary>
        StartIndex = 0
        ''' <summary>
        ''' Must equal the value of the last field. TextBoxCount + CheckBoxCount = 24 + 4 = 28 =
        ''' MaxIndex + 1.
        ''' </summary>
        MaxIndex = 27
        ''' <summary>
        ''' The counts must be kept in step with the Chk_ and Txt_ members above.
        ''' </summary>
        TextBoxCount = 24               'テキスト項目（チェックボックス等は含まれません）
        CheckBoxCount = 4               'チェックボックス
    End Enum

    ''' <summary>郵便番号テーブル</summary>
    Enum NSD_ZipCode_TextIndex
        ''' <summary>
        ''' The same order rule applies: each member's value is its field number and its position in
        ''' a built layout.
        ''' </summary>
        Txt_ZipCode                     '郵便番号(7桁)
        Txt_KoukyouCode                 '全国地方公共団体コード(5桁)
        Txt_Ken                         '都道府県名
        Txt_City                        '市町村名
        Txt_Town                        '町域名
        Txt_K_Ken                       '都道府県名(カナ)
        Txt_K_City                      '市町村名(カナ)
        Txt_K_Town                      '町域名(カナ)
        Txt_Bikou                       '備考
        Txt_Memo                        'メモ
        Txt_UseKind                     '使用種類
        Txt_DataInputLastDay            '更新日
        ''' <summary>
        ''' StartIndex shares the value 0 with Txt_ZipCode.
        ''' </summary>
        StartIndex = 0
        ''' <summary>
        ''' Must equal the value of the last field. The 12 text boxes and no check boxes give 12
        ''' = MaxIndex + 1.
        ''' </summary>
        MaxIndex = 11
        ''' <summary>
        ''' Every postal-code field is a text box, so this count equals MaxIndex + 1.
        ''' </summary>
        TextBoxCount = 12               'テキスト項目（チェックボックス等は含まれません）
        CheckBoxCount = 0               'チェックボックス
    End Enum

    ''' <summary>項目設定：入力項目名の設定</summary>
    Private Function GetFieldName_MessageInfo( _
                    ByVal IntVal_FieldNo As Integer, _
                    ByRef ClsRef_Info As NSD_PG_TableFieldInfo _
                     ) As String
        ' Returns the internal field name and fills ClsRef_Info with the screen name, IME mode,
        ' input characters and any other settings named in that field's case. Settings a case does
        ' not name keep whatever the object already held.
        Dim StrFieldName As String = Nothing
        Try
            With ClsRef_Info
                ' The kind is reset first so an info object reused after a check-box field
                ' does not stay a check box. Field numbers not listed below leave the name
                ' Nothing.
                .Int_ControlKind = NSD_INPUT_CONTROL_KIND.Kind_TextBox
                Select Case IntVal_FieldNo
                    Case NSD_MessageInfo_TextIndex.Txt_MessageKind
                        StrFieldName = "Int_MessageKind"
                        .Str_Name = "種類"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.[Number]
                        ' Fields with both flags False are held in the data but not shown or
                        ' typed on the input screen.
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                    ' The schedule number uses NoControl IME mode and numeric input. Because of
                    ' its inside name, Init_InputInfo later sets it to Style_FixON.
                    Case NSD_MessageInfo_TextIndex.Txt_No
                        StrFieldName = Mdl_Common.StrPub_Field_Name_No
                        .Str_Name = "スケジュール№"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.[Number]
                        ' Style_CodeNo is one bit of the special-style flags and is given only to
                        ' this field.
                        .Int_Specially_InputStyle = NSD_INPUT_SPECIALLY_STYLE.Style_CodeNo

                    Case NSD_MessageInfo_TextIndex.Txt_Subject
                        StrFieldName = "Str_Subject"
                        .Str_Name = "件名"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        ' The only message field made required here. The number and use-kind
                        ' fields become required later, in Init_InputInfo.
                        .Int_NecessaryInput = NSD_NecessaryInput_Style.Style_ON
                    Case NSD_MessageInfo_TextIndex.Txt_DeadlineStyle
                        StrFieldName = "Int_DeadlineStyle"
                        .Str_Name = "期日種類"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.[Number]
                        .Str_InitValue = "0"
                        ' Each entry has the form value:text:code, and entries are separated
                        ' by "|". The initial value 0 matches the first entry.
                        .Str_ComboBoxContents = "0:指定日:0|1:毎年x月x日:1|2:毎月x日:2"
                    Case NSD_MessageInfo_TextIndex.Txt_Day01
                        StrFieldName = "Date_Day01"
                        .Str_Name = "期日-指定日"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        ' DateNo input, the same input kind the last-update field is forced to.
                        .Txt_InputString = NSDTextBox.INPUT_STRING.DateNo
                    Case NSD_MessageInfo_TextIndex.Txt_Day02_Month
                        StrFieldName = "Int_Day02_Month"
                        .Str_Name = "期日-月"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.Number
                    Case NSD_MessageInfo_TextIndex.Txt_Day02_Day
                        StrFieldName = "Int_Day02_Day"
                        .Str_Name = "期日-日"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.Number
                    ' Check boxes set only their kind, name and initial value. IME mode and input
                    ' characters stay at the constructor defaults of IME on and all characters.
                    Case NSD_MessageInfo_TextIndex.Chk_SenderDay01
                        StrFieldName = "Bln_SenderDay01"
                        .Str_Name = "送信有無①"
                        .Int_ControlKind = NSD_INPUT_CONTROL_KIND.Kind_CheckBox
                        .Str_InitValue = "0"
                    Case NSD_MessageInfo_TextIndex.Txt_SenderDay01
                        StrFieldName = "Int_SenderDay01"
                        .Str_Name = "送信日①"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.Number
                        ' Each send day starts at "1", while its check box starts at "0".
                        .Str_InitValue = "1"
                    Case NSD_MessageInfo_TextIndex.Chk_SenderDay02
                        StrFieldName = "Bln_SenderDay02"
                        .Str_Name = "送信有無②"
                        .Int_ControlKind = NSD_INPUT_CONTROL_KIND.Kind_CheckBox
                        .Str_InitValue = "0"
                    Case NSD_MessageInfo_TextIndex.Txt_SenderDay02
                        StrFieldName = "Int_SenderDay02"
                        .Str_Name = "送信日②"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.Number
                        .Str_InitValue = "1"
                    Case NSD_MessageInfo_TextIndex.Chk_SenderDay03
                        StrFieldName = "Bln_SenderDay03"
                        .Str_Name = "送信有無③"
                        .Int_ControlKind = NSD_INPUT_CONTROL_KIND.Kind_CheckBox
                        .Str_InitValue = "0"
                    Case NSD_MessageInfo_TextIndex.Txt_SenderDay03
                        StrFieldName = "Int_SenderDay03"
                        .Str_Name = "送信日③"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.Number
                        .Str_InitValue = "1"

                    ' Case order does not matter. The address and body fields come here although
                    ' their field numbers are 2 and 4.
                    Case NSD_MessageInfo_TextIndex.Txt_SenderAddress
                        StrFieldName = "Str_SenderAddress"
                        .Str_Name = "送信先"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    Case NSD_MessageInfo_TextIndex.Txt_Text
                        StrFieldName = "Str_Text"
                        .Str_Name = "本文"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL

                    ' Both visibility flags stay at their default True, so this field is shown and
                    ' can be entered.
                    Case NSD_MessageInfo_TextIndex.Txt_Next_SenderYMD
                        StrFieldName = "Str_Next_SenderYMD"
                        .Str_Name = "次回送信年月日"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    Case NSD_MessageInfo_TextIndex.Txt_Before_SenderYMD
                        StrFieldName = "Str_Before_SenderYMD"
                        .Str_Name = "前回送信年月日"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    ' The year, month and day of the deadline are held but hidden. Only the day
                    ' uses NoControl IME mode.
                    Case NSD_MessageInfo_TextIndex.Txt_D_Year
                        StrFieldName = "Str_D_Year"
                        .Str_Name = "期日年"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                    Case NSD_MessageInfo_TextIndex.Txt_D_Month
                        StrFieldName = "Str_D_Month"
                        .Str_Name = "期日月"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                    Case NSD_MessageInfo_TextIndex.Txt_D_Day
                        StrFieldName = "Str_D_Day"
                        .Str_Name = "期日の日"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                    ' The fourth send pair is hidden, unlike pairs one to three, which keep the
                    ' default visible flags.
                    Case NSD_MessageInfo_TextIndex.Chk_SenderDay04
                        StrFieldName = "Bln_SenderDay04"
                        .Str_Name = "送信有無④"
                        .Int_ControlKind = NSD_INPUT_CONTROL_KIND.Kind_CheckBox
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                        .Str_InitValue = "0"
                    Case NSD_MessageInfo_TextIndex.Txt_SenderDay04
                        StrFieldName = "Int_SenderDay04"
                        .Str_Name = "送信日④"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.Number
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                        .Str_InitValue = "1"
                    Case NSD_MessageInfo_TextIndex.Txt_Next_SenderMonth
                        StrFieldName = "Str_Next_SenderMonth"
                        .Str_Name = "次回送信月"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                        ' Also read-only, so it can only be set by the program.
                        .Txt_ReadOnly = True
                    Case NSD_MessageInfo_TextIndex.Txt_Next_SenderDay
                        StrFieldName = "Str_Next_SenderDay"
                        .Str_Name = "次回送信日"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                        .Txt_ReadOnly = True

                    ' The recipient name is hidden and not entered, like the memo below.
                    Case NSD_MessageInfo_TextIndex.Txt_SenderName
                        StrFieldName = "Str_SenderName"
                        .Str_Name = "送信先名"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                    Case NSD_MessageInfo_TextIndex.Txt_Memo
                        StrFieldName = Mdl_Common.StrPub_Field_Name_Memo
                        .Str_Name = "メモ"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        .Int_Specially_InputStyle = NSD_INPUT_SPECIALLY_STYLE.Style_Memo
                        ' The memo takes at most 2048 characters.
                        .Int_MaxInputCount = 2048

                        ' Hidden on the input screen, unlike the postal-code memo, which keeps the
                        ' default flags.
                        .Bln_InputPgVisible = False
                        .Bln_CtrlDataInput = False
                        .Bln_Move = False
                    Case NSD_MessageInfo_TextIndex.Txt_UseKind
                        StrFieldName = Mdl_Common.StrPub_Field_Name_UseKind
                        .Str_Name = "状態"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.[Number]
                        ' The combo-value style goes with the value:text:code list below.
                        .Int_Specially_InputStyle = NSD_INPUT_SPECIALLY_STYLE.Style_SetComboBoxValue
                        ' The same value:text:code format. SetExplanation turns it into
                        ' "状態(0:ON 1:OFF)を入力します。".
                        .Str_ComboBoxContents = "0:ON:10|1:OFF:30"

                    ' In a freshly built layout, Init_InputInfo later makes this field read-only
                    ' and Style_FixOFF.
                    Case NSD_MessageInfo_TextIndex.Txt_DataInputLastDay
                        StrFieldName = Mdl_Common.StrPub_Field_Name_DataInputLastDay
                        .Str_Name = "更新日"
                        .Txt_IMEMode = Windows.Forms.ImeMode.NoControl
                        .Txt_InputString = NSDTextBox.INPUT_STRING.DateNo
                    ' Unknown field numbers leave StrFieldName Nothing. The inside name then
                    ' becomes Nothing, and the explanation uses whatever name the object already
                    ' holds.
                    Case Else
                End Select
                ' Set after the Select, so every call overwrites the inside name, including calls
                ' with unknown field numbers.
                .Str_InsideName = StrFieldName

                '説明
                SetExplanation(ClsRef_Info)
            End With
        Catch ex As Exception

        End Try
        ' Each case sets the name first, so a failure later in the case still returns it.
        Return StrFieldName
    End Function

    ''' <summary>項目設定：入力項目名の設定</summary>
    Private Function GetFieldName_ZipCode( _
                    ByVal IntVal_FieldNo As Integer, _
                    ByRef ClsRef_Info As NSD_PG_TableFieldInfo _
                     ) As String
        ' Follows the same pattern as the message table: reset the kind, apply the field's
        ' settings, then set the inside name and build the explanation.
        Dim StrFieldName As String = Nothing
        Try
            With ClsRef_Info
                ' No postal-code case changes the kind, so every field stays a text box.
                .Int_ControlKind = NSD_INPUT_CONTROL_KIND.Kind_TextBox
                Select Case IntVal_FieldNo
                    Case NSD_ZipCode_TextIndex.Txt_ZipCode
                        StrFieldName = "Str_ZipCode"
                        .Str_Name = "郵便番号(7桁)"
                        ' Postal code input runs with the IME off and the postal-code input
                        ' style.
                        .Txt_IMEMode = Windows.Forms.ImeMode.Off  '/ON/OFF
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ZipCode
                        .Int_InputStyle = NSDTextBox.NSD_TEXT_INPUT_STYLE.INPUT_ZIPCODE

                    ' Typed with the IME on and all characters allowed, like the name fields
                    ' below.
                    Case NSD_ZipCode_TextIndex.Txt_KoukyouCode
                        StrFieldName = "Str_KoukyouCode"
                        .Str_Name = "全国地方公共団体コード(5桁)"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    Case NSD_ZipCode_TextIndex.Txt_Ken
                        StrFieldName = "Str_Ken"
                        .Str_Name = "都道府県名"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    Case NSD_ZipCode_TextIndex.Txt_City
                        StrFieldName = "Str_City"
                        .Str_Name = "市町村名"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    Case NSD_ZipCode_TextIndex.Txt_Town
                        StrFieldName = "Str_Town"
                        .Str_Name = "町域名"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL

                    ' The kana name fields use the same IME-on and all-characters settings as the
                    ' plain name fields.
                    Case NSD_ZipCode_TextIndex.Txt_K_Ken
                        StrFieldName = "Str_K_Ken"
                        .Str_Name = "都道府県名(カナ)"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    Case NSD_ZipCode_TextIndex.Txt_K_City
                        StrFieldName = "Str_K_City"
                        .Str_Name = "市町村名(カナ)"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    Case NSD_ZipCode_TextIndex.Txt_K_Town
                        StrFieldName = "Str_K_Town"
                        .Str_Name = "町域名(カナ)"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                    Case NSD_ZipCode_TextIndex.Txt_Bikou
                        StrFieldName = "Str_Bikou"
                        .Str_Name = "備考"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL

                    ' The memo keeps the default visible and input flags here, unlike in the
                    ' message table.
                    Case NSD_ZipCode_TextIndex.Txt_Memo
                        StrFieldName = Mdl_Common.StrPub_Field_Name_Memo
                        .Str_Name = "メモ"
                        .Txt_IMEMode = Windows.Forms.ImeMode.[On]
                        .Txt_InputString = NSDTextBox.INPUT_STRING.ALL
                        .Int_Specially_InputStyle = NSD_INPUT_SPECIALLY_STYLE.Style_Memo
                        .Int_MaxInputCount = 2048
                    ' Numeric input with the IME off. The list below supplies the explanation.
                    Case NSD_ZipCode_TextIndex.Txt_UseKind
                        StrFieldName = Mdl_Common.StrPub_Field_Name_UseKind
                        .Str_Name = "使用種類"
                        .Txt_IMEMode = Windows.Forms.ImeMode.Off  '/ON/OFF
                        .Txt_InputString = NSDTextBox.INPUT_STRING.Number
                        .Int_Specially_InputStyle = NSD_INPUT_SPECIALLY_STYLE.Style_SetComboBoxValue
                        ' The explanation becomes "使用種類(0:使用中 1:停止中 2:削除)を入力します。".
                        .Str_ComboBoxContents = "0:使用中:10|1:停止中:30|2:削除:90"
                    ' Date input with the IME off. Init_InputInfo still forces it to read-only and
                    ' Style_FixOFF.
                    Case NSD_ZipCode_TextIndex.Txt_DataInputLastDay
                        StrFieldName = Mdl_Common.StrPub_Field_Name_DataInputLastDay
                        .Str_Name = "更新日"
                        .Txt_IMEMode = Windows.Forms.ImeMode.Off  '/ON/OFF
                        .Txt_InputString = NSDTextBox.INPUT_STRING.DateNo
                    Case Else
                End Select
                .Str_InsideName = StrFieldName

                '説明
                SetExplanation(ClsRef_Info)
            End With
        Catch ex As Exception

        End Try
        Return StrFieldName
    End Function

    ''' <summary>項目設定：説明設定</summary>
    Private Sub SetExplanation(ByRef ClsRef_Info As NSD_PG_TableFieldInfo)
        ' An explanation already present is kept; only an empty one is built.
        Try
            With ClsRef_Info
                '文言設定(コードの説明)
                If String.IsNullOrEmpty(.Str_Explanation) Then
                    ' With combo contents, the explanation lists their values and texts. Without
                    ' them, it is just the name followed by the fixed suffix.
                    If String.IsNullOrEmpty(.Str_ComboBoxContents) = False Then
                        Dim Items() As String
                        Dim ValueInt As Integer = 0
                        Dim ItemValue() As String
                        ' Cleared so the loop can tell the first entry from later ones by whether
                        ' the text is still empty.
                        .Str_Explanation = Nothing

                        'アイテム数分ループ
                        Items = .Str_ComboBoxContents.Split("|"c)
                        For CntW As Integer = 0 To Items.Length - 1
                            ' Empty entries, such as those from a trailing "|", are skipped.
                            If String.IsNullOrEmpty(Items(CntW)) Then
                                Continue For
                            End If

                            ' Appending "::" makes sure indexes 0 and 1 exist even for an
                            ' entry without a colon. For example, "5" becomes "5::", which
                            ' yields "5:".
                            ItemValue = (Items(CntW) & "::").Split(":"c)
                            ValueInt = 0
                            If IsNumeric(ItemValue(0)) Then
                                ValueInt = Convert.ToInt32(ItemValue(0))
                            End If
                            '内容設定
                            If String.IsNullOrEmpty(.Str_Explanation) = False Then
                                .Str_Explanation &= " "
                            End If
                            ' Only the value and text are shown, for example "1:OFF" from
                            ' "1:OFF:30".
                            .Str_Explanation &= (ItemValue(0) & ":" & ItemValue(1))
                        Next
                        ' Example: "0:ON:10|1:OFF:30" with the name 状態 gives "状態(0:ON
                        ' 1:OFF)を入力します。". The third part of each entry is not shown.
                        .Str_Explanation = .Str_Name & "(" & .Str_Explanation & ")を入力します。"
                    Else
                        ' For example, the name 件名 with no combo contents gives 件名を入力します。
                        .Str_Explanation = .Str_Name & "を入力します。"
                    End If
                End If

            End With
        Catch ex As Exception

        End Try

        Exit Sub
    End Sub


    ''' <summary>項目設定：入力項目名の設定</summary>
    Public Function GetTableFieldName( _
                    ByVal IntVal_TableNo As NSDSystemTable.TableNo, _
                    ByVal IntVal_FieldNo As Integer, _
                    ByRef ClsRef_Info As NSD_PG_TableFieldInfo, _
                    Optional ByVal IntVal_StyleNo As Integer = -1 _
                    ) As String
        Dim Ret As String = Nothing
        Try
            ' A Nothing argument is replaced by a new settings object, which reaches the caller
            ' through ByRef. Init_InputInfo relies on this.
            If ClsRef_Info Is Nothing Then
                ClsRef_Info = New NSD_PG_TableFieldInfo
            End If
            ' The field number is stored before the table-specific settings, so it is set even
            ' for a table that gets no other settings.
            ClsRef_Info.Int_FieldNo = IntVal_FieldNo

            '主キーからテーブルを判定
            Select Case IntVal_TableNo
                ' The message and postal-code tables each use their own field function. Any other
                ' table gets only the field number.
                Case NSDSystemTable.TableNo.Tbl_MessageInfo
                    'メッセージテーブル
                    Ret = GetFieldName_MessageInfo(IntVal_FieldNo, ClsRef_Info)
                Case NSDSystemTable.TableNo.Tbl_ZipCode
                    '郵便番号テーブル
                    Ret = GetFieldName_ZipCode(IntVal_FieldNo, ClsRef_Info)
                Case Else
            End Select
            ' Exit Try jumps past the catch straight to Return.
            Exit Try
        Catch ex As Exception
        End Try
        Return Ret
    End Function
    ''' <summary>
    ''' Returns only the internal field name and uses a fresh settings object that is then
    ''' dropped.
    ''' </summary>
    Public Function GetTableFieldName( _
                    ByVal IntVal_TableNo As NSDSystemTable.TableNo, _
                    ByVal IntVal_FieldNo As Integer, _
                    Optional ByVal IntVal_StyleNo As Integer = -1 _
                    ) As String
        Dim Ret As String = Nothing
        Try
            Dim ClsWork_PG_TableFieldInfo As New NSD_PG_TableFieldInfo
            ' The settings filled here are discarded; only the returned name is kept.
            Ret = GetTableFieldName(IntVal_TableNo, IntVal_FieldNo, ClsWork_PG_TableFieldInfo, IntVal_StyleNo)
        Catch ex As Exception
        End Try
        Return Ret
    End Function

    ''' <summary>項目設定：項目のインデックス取得：クリア処理用です</summary>
    Public Function GetTableNoIndex( _
                    ByVal IntVal_TableNo As NSDSystemTable.TableNo, _
                    Optional ByVal IntVal_StyleNo As Integer = -1 _
                    ) As Integer
        ' Returns 1 for the message table and 0 for every other table, including the
        ' postal-code table.
        Dim Ret As Integer = 0
        Try
            '主キーからテーブルを判定
            Select Case IntVal_TableNo
                ' The message table is the only one that returns 1.
                Case NSDSystemTable.TableNo.Tbl_MessageInfo
                    'メッセージテーブル
                    Ret = 1
                Case Else
            End Select
            Exit Try
        Catch ex As Exception
        End Try
        Return Ret
    End Function

    ''' <summary>テーブル入力用項目設定データ読込</summary>
    Public Function Read_TableInputInfo(ByRef ClsRef_Info As NSDTableItemInputInfo) As Boolean
        ' Reads from the path in the object's own FileName. A Nothing object returns False.
        Dim Ret As Boolean = False
        Try
            If ClsRef_Info IsNot Nothing Then
                Ret = Me.Read_TableInputInfo(ClsRef_Info.FileName, ClsRef_Info)
            End If
            Exit Try
        Catch ex As Exception
        End Try
        Return Ret
    End Function
    Public Function Read_TableInputInfo(ByVal StrVal_InfoFileName As String, ByRef ClsRef_Info As NSDTableItemInputInfo) As Boolean
        Dim Ret As Boolean = False
        Try
            ' The Using block disposes the file helper even when Exit Try leaves early.
            Using Cls_NsdXmlFile As New NSDFile.NSDXmlFile
                ' The layout argument is handed to ReadXmlFile together with the type to read.
                Ret = Cls_NsdXmlFile.ReadXmlFile(StrVal_InfoFileName, GetType(NSDTableItemInputInfo), ClsRef_Info)
                If Ret Then
                    ' FileName is set only after a successful read, because it is not stored
                    ' in the file.
                    ClsRef_Info.FileName = StrVal_InfoFileName
                End If
                Exit Try
            End Using
        Catch ex As Exception
        End Try
        Return Ret
    End Function

    ''' <summary>移動情報読込</summary>
    Public Function Read_DenpyouMoveInfo(ByRef ClsRef_Info As NSDControlMove.NSD_CM_MoveInfo_List) As Boolean
        Dim Ret As Boolean = False
        Try
            ' Reads from the path the move list carries in FileName. A Nothing list returns False.
            If ClsRef_Info IsNot Nothing Then
                Ret = Me.Read_DenpyouMoveInfo(ClsRef_Info.FileName, ClsRef_Info)
            End If
            Exit Try
        Catch ex As Exception
        End Try
        Return Ret
    End Function
    Public Function Read_DenpyouMoveInfo(ByVal StrVal_InfoFileName As String, ByRef ClsRef_Info As NSDControlMove.NSD_CM_MoveInfo_List) As Boolean
        Dim Ret As Boolean = False
        Try
            Using Cls_NsdXmlFile As New NSDFile.NSDXmlFile
                ' Uses the same reader, asked for the move-list type.
                Ret = Cls_NsdXmlFile.ReadXmlFile(StrVal_InfoFileName, GetType(NSDControlMove.NSD_CM_MoveInfo_List), ClsRef_Info)

                Exit Try
            End Using
        Catch ex As Exception
        End Try
        Return Ret
    End Function

    '-データ書込
    Public Sub Write_TableInputInfo(ByVal ClsVal_Info As NSDTableItemInputInfo)
        Try
            ' A Nothing layout is skipped; otherwise it is saved to the path in its own FileName.
            If ClsVal_Info IsNot Nothing Then
                Me.Write_TableInputInfo(ClsVal_Info.FileName, ClsVal_Info)
            End If
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub
    Public Sub Write_TableInputInfo(ByVal StrVal_InfoFileName As String, ByVal ClsVal_Info As NSDTableItemInputInfo)
        Try
            Using Cls_NsdXmlFile As New NSDFile.NSDXmlFile
                ' Errors are caught and dropped, and the Sub returns no result. Callers,
                ' Init_InputInfo included, get no sign of a failed write.
                Cls_NsdXmlFile.WriteXmlFile(StrVal_InfoFileName, GetType(NSDTableItemInputInfo), ClsVal_Info)
                Exit Try
            End Using
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub

    '-データ書込
    Public Sub Write_DenpyouMoveInfo(ByVal ClsVal_Info As NSDControlMove.NSD_CM_MoveInfo_List)
        Try
            ' A Nothing list is skipped; otherwise it is saved to its own FileName.
            If ClsVal_Info IsNot Nothing Then
                Me.Write_DenpyouMoveInfo(ClsVal_Info.FileName, ClsVal_Info)
            End If
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub
    Public Sub Write_DenpyouMoveInfo(ByVal StrVal_InfoFileName As String, ByVal ClsVal_Info As NSDControlMove.NSD_CM_MoveInfo_List)
        Try
            Using Cls_NsdXmlFile As New NSDFile.NSDXmlFile
                ' Write errors are dropped here, just as for layouts.
                Cls_NsdXmlFile.WriteXmlFile(StrVal_InfoFileName, GetType(NSDControlMove.NSD_CM_MoveInfo_List), ClsVal_Info)
                Exit Try
            End Using
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub


    Enum NSD_INPUT_CONTROL_KIND
        ''' <summary>
        ''' The default kind, and the only one the postal-code table uses.
        ''' </summary>
        Kind_TextBox
        ''' <summary>
        ''' Numbered on the check-box counter in Init_InputInfo.
        ''' </summary>
        Kind_CheckBox
        ''' <summary>
        ''' Gets no control index in Init_InputInfo.
        ''' </summary>
        Kind_NumericUpDown
    End Enum

    Enum NSD_NecessaryInput_Style
        ''' <summary>
        ''' The default for every field.
        ''' </summary>
        Style_OFF
        Style_ON
        ''' <summary>
        ''' The Fix values are set by the program for the number, use-kind and last-update
        ''' fields when default layouts are built.
        ''' </summary>
        Style_FixON
        ''' <summary>
        ''' Used for the last-update field.
        ''' </summary>
        Style_FixOFF
    End Enum

    Enum NSD_FIELDINFO_LINK_SELECT_STYLE
        ''' <summary>
        ''' The default link select style in both the settings class and the entry class.
        ''' </summary>
        STYLE_CHANGE
        STYLE_ADD_Unit
        STYLE_ADD_LAST
    End Enum

    Enum NSD_INPUT_SPECIALLY_STYLE
        ''' <summary>
        ''' Each value is a separate bit (0x1, 0x2, 0x10000, 0x20000), so values combined with
        ''' Or stay distinguishable.
        ''' </summary>
        Style_Nomal = &H0
        ''' <summary>
        ''' Given to the use-kind fields of both tables.
        ''' </summary>
        Style_SetComboBoxValue = &H1
        Style_SetIDValue = &H2
        ''' <summary>
        ''' Used for the message schedule number.
        ''' </summary>
        Style_CodeNo = (1 << 16)
        ''' <summary>
        ''' Used for both memo fields.
        ''' </summary>
        Style_Memo = (1 << 17)
    End Enum

End Class
