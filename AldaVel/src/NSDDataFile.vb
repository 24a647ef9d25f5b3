Option Explicit On

Imports System.IO
Imports System.Text

Namespace Global
    '======================================================================================
    ' NSDDataFile : file-based record store (New NSDDataFile; ClsPub_DataFile)
    '
    ' Every registered table lives under <data folder>\<table folder>:
    '   <FileName>                 one line per record: RecodeNo TAB UseKind TAB ChangeCount TAB XML
    '                              (the record class serialized whole; CR/LF kept as &#xD;/&#xA;)
    '   <SearchManagementFileName> the last record number handed out (numbers are never reused)
    '   <SearchKeyFileName> (one per search key) one line per record: RecodeNo TAB Key, sorted,
    '                              where Key = two-digit use kind & the key field values
    ' A writer holds the data file exclusively while it rewrites the data, management and key
    ' files; a reader holds it shared. No file stays open between calls, so AldaVel and
    ' DDSender can use the same folder.
    '======================================================================================
    Public Class NSDDataFile
        Implements IDisposable

        ''' <summary>Field of a record class that holds its use kind (Mdl_Common.StrPub_Field_Name_UseKind).</summary>
        Private Const CstStr_UseKindFieldName As String = "Int_UseKind"
        ''' <summary>
        ''' The data file is tried up to 50 times, 100 ms apart (see OpenDataStream), so a lock held
        ''' by another process is waited out for about five seconds before the call fails.
        ''' </summary>
        Private Const CstInt_LockRetryCount As Integer = 50
        Private Const CstInt_LockRetryTime As Integer = 100

        ''' <summary>
        ''' UTF-8 without a byte-order mark, used for every read and write so that the data,
        ''' management and key files share one encoding; ReadRecodes turns byte-order-mark detection
        ''' off.
        ''' </summary>
        Private Shared ReadOnly EncCls_File As Encoding = New UTF8Encoding(False)
        ''' <summary>
        ''' Set only by SetDataFolder; OpenFile_Management refuses to run while it is empty.
        ''' </summary>
        Private StrCls_ServerDataPath As String = Nothing
        ''' <summary>
        ''' Registered tables in registration order; UseTableName reports this order, and
        ''' SetFileInfo replaces an entry in place so the order holds.
        ''' </summary>
        Private ClsCls_FileInfoList As New List(Of NSD_DataFileInfo)

        ''' <summary>
        ''' The two management tables take positions 0 and 1 of UseTableName, so that position i
        ''' of the list is the table number i (NSDSystemTableWrite and the main form index by it).
        ''' </summary>
        Public Sub New()
            ' File_Management (0) and File_ClientManagement (1) are registered first, so their
            ' list positions equal their numbers.
            For Each IntFileNo As NSD_FILE_NO In New NSD_FILE_NO() {NSD_FILE_NO.File_Management, NSD_FILE_NO.File_ClientManagement}
                Dim ClsInfo As New NSD_DataFileInfo
                ClsInfo.Name = IntFileNo.ToString
                ClsInfo.TableNo = CInt(IntFileNo)
                ClsInfo.FileNo = IntFileNo
                ' OpenFile_Management passes over STYLE_MANAGEMENT entries, so no folder or file
                ' is made for these two.
                ClsInfo.DataTableStyle = NSD_DATA_TABLE_STYLE.STYLE_MANAGEMENT
                ClsInfo.FileType = New System.Type() {}
                SetFileInfo(ClsInfo)
            Next
        End Sub

        ''' <summary>
        ''' Only the registrations are dropped; every stream is opened and closed within a single
        ''' call, so nothing else is left open.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ClsCls_FileInfoList.Clear()
        End Sub

#Region "setup"
        Public Property RunVersion As NSD_DATAFILE_RUN_VERSION_STYLE
        Public Property OpenStyle As NSD_DATA_OPEN_STYLE

        ''' <summary>Names of the registered tables, in the order of registration (see New).</summary>
        Public ReadOnly Property UseTableName As System.Collections.ArrayList
            Get
                ' A new list of NSD_DataFileInfoName copies is built on each read, so changing it
                ' does not change the registrations. Each entry's ToString is its Name, which list
                ' controls display.
                Dim AlNames As New System.Collections.ArrayList
                For Each ClsInfo As NSD_DataFileInfo In ClsCls_FileInfoList
                    Dim ClsName As New NSD_DataFileInfoName
                    ClsName.Name = ClsInfo.Name
                    ClsName.FileNo = ClsInfo.FileNo
                    ClsName.TableNo = ClsInfo.TableNo
                    AlNames.Add(ClsName)
                Next
                Return AlNames
            End Get
        End Property

        ''' <summary>Sets (and creates) the data folder the tables lie under; the client folder holds no table.</summary>
        Public Function SetDataFolder(ByVal StrVal_ServerDataPath As String, ByVal StrVal_ClientDataPath As String) As Boolean
            SetDataFolder = False
            Try
                ' A null or empty path fails and keeps the current folder. CreateDirectory does
                ' nothing for an existing folder and creates any missing parents.
                If String.IsNullOrEmpty(StrVal_ServerDataPath) Then Exit Try
                Directory.CreateDirectory(StrVal_ServerDataPath)
                ' The path is stored only once the folder exists, so a failed CreateDirectory (bad
                ' path, no rights) keeps the previous folder and returns False.
                StrCls_ServerDataPath = StrVal_ServerDataPath
                SetDataFolder = True
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>Registers a table; a second registration of the same file number replaces the first.</summary>
        Public Function SetFileInfo(ByVal ClsVal_FileInfo As NSD_DataFileInfo) As Boolean
            SetFileInfo = False
            If ClsVal_FileInfo Is Nothing Then Exit Function
            ' Matching is by FileNo only, so a replacement may bring a different TableNo or Name;
            ' it keeps the old list position.
            Dim ClsOld As NSD_DataFileInfo = Item(ClsVal_FileInfo.FileNo)
            If ClsOld Is Nothing Then
                ClsCls_FileInfoList.Add(ClsVal_FileInfo)
            Else
                ClsCls_FileInfoList(ClsCls_FileInfoList.IndexOf(ClsOld)) = ClsVal_FileInfo
            End If
            SetFileInfo = True
        End Function

        ''' <summary>
        ''' Creates the folder of every registered table and, where they are missing, its data file
        ''' and management file. A new (empty) table also gets its empty key files.
        ''' </summary>
        Public Function OpenFile_Management() As Boolean
            OpenFile_Management = False
            Try
                If String.IsNullOrEmpty(StrCls_ServerDataPath) Then Exit Try
                For Each ClsInfo As NSD_DataFileInfo In ClsCls_FileInfoList
                    If ClsInfo.DataTableStyle = NSD_DATA_TABLE_STYLE.STYLE_MANAGEMENT Then Continue For
                    ' Creates the table folder, and any missing part of the data folder path,
                    ' before a file is opened in it.
                    Directory.CreateDirectory(GetTablePath(ClsInfo, ""))
                    ' BlnNew is decided before the data file is opened, because opening for write
                    ' with OpenOrCreate creates an empty data file.
                    Dim BlnNew As Boolean = Not File.Exists(GetTablePath(ClsInfo, ClsInfo.FileName))
                    ' A missing management file alone is rebuilt from the records. Key files are
                    ' written only for a new table, so existing key files stay as they are;
                    ' Is_CheckSearchKeyFile and ReCreateSearchKeyFile deal with those.
                    If BlnNew OrElse Not File.Exists(GetTablePath(ClsInfo, ClsInfo.SearchManagementFileName)) Then
                        Using ClsStream As FileStream = OpenDataStream(ClsInfo, True)
                            Dim ClsRecodes As List(Of NSD_RecodeLine) = ReadRecodes(ClsStream)
                            ' GetLastRecodeNo takes the higher of a management number still
                            ' present and the highest record number. For a brand-new table both
                            ' are 0, so the file holds 0 and the first record gets 1.
                            WriteManagement(ClsInfo, GetLastRecodeNo(ClsInfo, ClsRecodes))
                            If BlnNew Then WriteKeyFiles(ClsInfo, ClsRecodes)
                        End Using
                    End If
                Next
                ' True only if every table was handled; the first exception stops the loop and
                ' leaves later tables unprepared.
                OpenFile_Management = True
            Catch ex As Exception
            End Try
        End Function

        Default Public ReadOnly Property Item(ByVal IntVal_FileNo As NSD_FILE_NO) As NSD_DataFileInfo
            Get
                ' List.Find gives Nothing for an unregistered number. Using that result throws,
                ' and Read_DataFile, Write_DataFile and Delete_DataFile report it as ERR_UNKNOWN.
                Return ClsCls_FileInfoList.Find(Function(x) x.FileNo = IntVal_FileNo)
            End Get
        End Property

        ''' <summary>Table number as Integer (NSDSystemTable.TableNo cannot be named here).</summary>
        Public Function GetFileInfo(ByVal IntVal_TableNo As Integer) As NSD_DataFileInfo
            ' If two registrations share a TableNo, the first in the list wins.
            Return ClsCls_FileInfoList.Find(Function(x) x.TableNo = IntVal_TableNo)
        End Function

        ''' <summary>Table display name, e.g. "スケジュール台帳".</summary>
        Public Function GetFileInfo(ByVal StrVal_TableName As String) As NSD_DataFileInfo
            ' The first registration whose Name equals the given text; Nothing when none does.
            Return ClsCls_FileInfoList.Find(Function(x) x.Name = StrVal_TableName)
        End Function
#End Region

#Region "error state"
        ''' <summary>True while the caller manages ErrNo itself: the calls then leave ERR_SUCCESS unset.</summary>
        Public Property NOTSET_ERR_SUCCESS As Boolean
        ''' <summary>
        ''' Read_DataFile, Write_DataFile and Delete_DataFile reset it through ClearErr and leave a
        ''' failure code when they return False; the other calls do not set it.
        ''' </summary>
        Public Property ErrNo As NSD_DATAFILE_ERROR_NO
        ''' <summary>Display name of the unique field that refused a write (ERR_DUPLICATION_DATA).</summary>
        Public Property ErrItemInfo As String

        Private Sub ClearErr()
            ' With NOTSET_ERR_SUCCESS True, an earlier error number survives into the next call; a
            ' later failure still overwrites it.
            If Not NOTSET_ERR_SUCCESS Then
                ErrNo = NSD_DATAFILE_ERROR_NO.ERR_SUCCESS
                ErrItemInfo = Nothing
            End If
        End Sub
#End Region

#Region "record I/O"
        ''' <summary>Reads record Int64Val_RecodeNo of every file in IntVal_FileNo into ObjRef_Data.</summary>
        Public Function Read_DataFile(ByRef ObjRef_Data() As Object, ByRef IntRef_ChangeCount() As Integer, ByVal IntVal_FileNo() As NSD_FILE_NO, ByVal Int64Val_RecodeNo As Long, ByRef Int64Ref_DenpyoNoList() As Long, ByRef Int64Ref_ReadDataIDList() As Long, ByVal ObjVal_Option As Object) As Boolean
            Read_DataFile = False
            Try
                ClearErr()
                ' An empty file list loops zero times and returns True with empty arrays.
                Dim IntMax As Integer = IntVal_FileNo.Length - 1
                ' ObjRef_Data grows only when it is too short and keeps its existing entries. The
                ' three other arrays are always replaced by new ones with one entry per file.
                If ObjRef_Data Is Nothing OrElse ObjRef_Data.Length <= IntMax Then ReDim Preserve ObjRef_Data(IntMax)
                ReDim IntRef_ChangeCount(IntMax)
                ReDim Int64Ref_DenpyoNoList(IntMax)
                ReDim Int64Ref_ReadDataIDList(IntMax)
                For IntCnt As Integer = 0 To IntMax
                    ' Each file is read at the same record number, and the first failure stops the
                    ' loop with its ErrNo; entries already read stay in ObjRef_Data. The five
                    ' arguments pick the single-record overload. Its Nothing ID list is not a
                    ' variable, so Int64Ref_ReadDataIDList is filled here.
                    If Not Read_DataFile(ObjRef_Data(IntCnt), IntRef_ChangeCount(IntCnt), IntVal_FileNo(IntCnt), Int64Val_RecodeNo, Nothing) Then Exit Try
                    Int64Ref_ReadDataIDList(IntCnt) = Int64Val_RecodeNo
                Next
                Read_DataFile = True
            Catch ex As Exception
                ErrNo = NSD_DATAFILE_ERROR_NO.ERR_UNKNOWN
            End Try
        End Function

        ''' <summary>Reads one record as an instance of the table class, with its change count.</summary>
        Public Function Read_DataFile(ByRef ObjRef_Data As Object, ByRef IntRef_ChangeCount As Integer, ByVal IntVal_FileNo As NSD_FILE_NO, ByVal Int64Val_RecodeNo As Long, ByRef Int64Ref_ReadDataIDList() As Long) As Boolean
            Read_DataFile = False
            Try
                ClearErr()
                Dim ClsInfo As NSD_DataFileInfo = Item(IntVal_FileNo)
                ' The whole data file is read under a shared lock and searched by number. Nothing
                ' filters on use kind, so a deleted record is found too.
                Dim ClsRecode As NSD_RecodeLine = LoadRecodes(ClsInfo).Find(Function(x) x.RecodeNo = Int64Val_RecodeNo)
                If ClsRecode Is Nothing Then
                    ErrNo = NSD_DATAFILE_ERROR_NO.ERR_NOTHING_DATA
                    Exit Try
                End If
                ' ToDataClass deserializes the XML and overwrites Int_UseKind with the stored use
                ' kind, so a deleted record comes back with 90.
                ObjRef_Data = ToDataClass(ClsInfo, ClsRecode)
                IntRef_ChangeCount = ClsRecode.ChangeCount
                ' The ByRef list is replaced by a new one-entry array holding the number asked
                ' for.
                Int64Ref_ReadDataIDList = New Long() {Int64Val_RecodeNo}
                Read_DataFile = True
            Catch ex As Exception
                ErrNo = NSD_DATAFILE_ERROR_NO.ERR_UNKNOWN
            End Try
        End Function

        ''' <summary>
        ''' Writes ObjRef_Data(i) to file IntVal_FileNo(i). Record number 0 adds a new record and
        ''' returns its number in Int64Ref_ReadDataID(i); any other number overwrites that record if
        ''' IntRef_ChangeCount(i) is still its change count. The new change count comes back in
        ''' IntRef_ChangeCount(i).
        ''' </summary>
        Public Function Write_DataFile(ByRef ObjRef_Data() As Object, ByRef IntRef_ChangeCount() As Integer, ByVal IntVal_FileNo() As NSD_FILE_NO, ByRef Int64Ref_ReadDataID() As Long, ByVal ObjVal_Option As Object) As Boolean
            Write_DataFile = False
            Try
                ClearErr()
                ' The count comes from ObjRef_Data. IntVal_FileNo needs at least as many entries,
                ' or the loop throws and the call ends with ERR_UNKNOWN.
                Dim IntMax As Integer = ObjRef_Data.Length - 1
                ' ReDim Preserve keeps the numbers and change counts the caller set. Entries added
                ' here are 0, which means add a new record.
                If Int64Ref_ReadDataID Is Nothing OrElse Int64Ref_ReadDataID.Length <= IntMax Then ReDim Preserve Int64Ref_ReadDataID(IntMax)
                If IntRef_ChangeCount Is Nothing OrElse IntRef_ChangeCount.Length <= IntMax Then ReDim Preserve IntRef_ChangeCount(IntMax)
                For IntCnt As Integer = 0 To IntMax
                    ' Each file is written under its own lock, so writes are not all-or-nothing.
                    ' If entry 2 fails, entries 0 and 1 are already stored and their new numbers
                    ' and counts are in the ByRef arrays.
                    If Not WriteOneData(Item(IntVal_FileNo(IntCnt)), ObjRef_Data(IntCnt), IntRef_ChangeCount(IntCnt), Int64Ref_ReadDataID(IntCnt)) Then Exit Try
                Next
                Write_DataFile = True
            Catch ex As Exception
                ErrNo = NSD_DATAFILE_ERROR_NO.ERR_UNKNOWN
            End Try
        End Function

        ''' <summary>
        ''' Reading the records, checking, and rewriting the data, management and key files all
        ''' happen while this stream holds the data file exclusively. No other process can read or
        ''' write the table in between.
        ''' </summary>
        Private Function WriteOneData(ByVal ClsInfo As NSD_DataFileInfo, ByVal ObjVal_Data As Object, ByRef IntRef_ChangeCount As Integer, ByRef Int64Ref_RecodeNo As Long) As Boolean
            WriteOneData = False
            ' A lock that does not clear within the retries ends in an IOException, which
            ' Write_DataFile reports as ERR_UNKNOWN.
            Using ClsStream As FileStream = OpenDataStream(ClsInfo, True)
                Dim ClsRecodes As List(Of NSD_RecodeLine) = ReadRecodes(ClsStream)
                ' 0 means add; any other number must name an existing record.
                Dim Int64RecodeNo As Long = Int64Ref_RecodeNo
                Dim ClsRecode As NSD_RecodeLine = Nothing
                If Int64RecodeNo <> 0 Then
                    ClsRecode = ClsRecodes.Find(Function(x) x.RecodeNo = Int64RecodeNo)
                    If ClsRecode Is Nothing Then
                        ErrNo = NSD_DATAFILE_ERROR_NO.ERR_NOTHING_DATA
                        Exit Function
                    End If
                    ' Someone else wrote or deleted the record since the caller read it.
                    If ClsRecode.ChangeCount <> IntRef_ChangeCount Then
                        ' Example: the caller read the record at change count 3 and another write
                        ' made it 4. This write finds 4 ≠ 3 and stops before touching any file.
                        ErrNo = NSD_DATAFILE_ERROR_NO.ERR_CHANGE_DATA
                        Exit Function
                    End If
                End If
                ' Every record is deserialized once, so the unique check and the key files reuse
                ' the same objects instead of parsing the XML again.
                Dim ObjDatas As List(Of Object) = ClsRecodes.ConvertAll(Function(x) ToDataClass(ClsInfo, x))
                ' Unique fields: no other record (deleted ones included) may hold the same value.
                If ClsInfo.UniqueDataFieldInfo IsNot Nothing Then
                    With ClsInfo.UniqueDataFieldInfo
                        For IntField As Integer = 0 To .FieldNames.Count - 1
                            ' An empty value (Nothing or empty text) is never checked, so any
                            ' number of records may leave a unique field blank.
                            Dim StrValue As String = GetKeyText(GetFieldValue(ObjVal_Data, .FieldNames(IntField)))
                            If StrValue = "" Then Continue For
                            For IntOther As Integer = 0 To ClsRecodes.Count - 1
                                ' The record being overwritten is skipped by its number; for a new
                                ' record the number is 0, so the value is compared against every
                                ' stored record numbered otherwise. The comparison is the one
                                ' AddUniqueInfo chose for the field, so with OrdinalIgnoreCase
                                ' "abc" is refused against a stored "ABC".
                                If ClsRecodes(IntOther).RecodeNo <> Int64RecodeNo AndAlso
                                   String.Equals(GetKeyText(GetFieldValue(ObjDatas(IntOther), .FieldNames(IntField))), StrValue, .ComparisonTypes(IntField)) Then
                                    ' Returns before any file changes; ErrItemInfo gets the
                                    ' field's display name for the message.
                                    ErrNo = NSD_DATAFILE_ERROR_NO.ERR_DUPLICATION_DATA
                                    ErrItemInfo = .DispNames(IntField)
                                    Exit Function
                                End If
                            Next
                        Next
                    End With
                End If
                ' The timestamp is set on the caller's own object, so the caller's instance shows
                ' the write time afterwards. GetField finds only a public field, and
                ' Convert.ChangeType must be able to turn a Date into its type; otherwise the
                ' write throws and ends as ERR_UNKNOWN.
                If Not String.IsNullOrEmpty(ClsInfo.LastWriteDayFieldName) Then
                    Dim ClsField As Reflection.FieldInfo = ObjVal_Data.GetType.GetField(ClsInfo.LastWriteDayFieldName)
                    If ClsField IsNot Nothing Then ClsField.SetValue(ObjVal_Data, Convert.ChangeType(Now, ClsField.FieldType))
                End If
                ' Taken before the new record is appended, so a new record gets one more than the
                ' higher of the management number and the highest stored number. Example:
                ' management 7 and highest record 5 give 8.
                Dim Int64LastNo As Long = GetLastRecodeNo(ClsInfo, ClsRecodes)
                If ClsRecode Is Nothing Then
                    ClsRecode = New NSD_RecodeLine
                    ClsRecode.RecodeNo = Int64LastNo + 1
                    ClsRecodes.Add(ClsRecode)
                    ' The placeholder keeps ObjDatas aligned with ClsRecodes until it is filled
                    ' from the stored XML.
                    ObjDatas.Add(Nothing)
                Else
                    ' Bumping the change count makes every other copy read at the old count fail
                    ' its next write with ERR_CHANGE_DATA.
                    ClsRecode.ChangeCount += 1
                End If
                ' The stored use kind comes only from the object's Int_UseKind: 30 and 90 are
                ' kept, and any other value, or no such field, is stored as 10.
                ClsRecode.UseKind = GetUseKind(ObjVal_Data)
                ClsRecode.XmlData = ToXml(ClsInfo, ObjVal_Data)
                ' The key object is rebuilt from the XML just made, not taken from the caller's
                ' instance, so the keys reflect exactly what is stored, with Int_UseKind set to
                ' the stored kind.
                ObjDatas(ClsRecodes.IndexOf(ClsRecode)) = ToDataClass(ClsInfo, ClsRecode)
                ' Data first, then the management number, then the key files. If a later step
                ' throws, the data file already holds the record, and ReCreateSearchKeyFile can
                ' rebuild the key files.
                WriteRecodes(ClsStream, ClsRecodes)
                ' Math.Max matters only for an overwrite, whose number may be below the last one
                ' handed out; it keeps the management number from going down.
                WriteManagement(ClsInfo, Math.Max(Int64LastNo, ClsRecode.RecodeNo))
                WriteKeyFiles(ClsInfo, ClsRecodes, ObjDatas)
                ' The caller gets the record number, new for an add, and the new change count,
                ' ready for the next overwrite.
                Int64Ref_RecodeNo = ClsRecode.RecodeNo
                IntRef_ChangeCount = ClsRecode.ChangeCount
                WriteOneData = True
            End Using
        End Function

        ''' <summary>
        ''' Marks the record deleted (use kind USE_DELETE). It leaves every search of the other
        ''' kinds, but keeps its number and unique values, so neither is given out again.
        ''' </summary>
        Public Function Delete_DataFile(ByVal IntVal_FileNo As NSD_FILE_NO, ByVal Int64Val_DataID As Long) As Boolean
            Delete_DataFile = False
            Try
                ClearErr()
                Dim ClsInfo As NSD_DataFileInfo = Item(IntVal_FileNo)
                Using ClsStream As FileStream = OpenDataStream(ClsInfo, True)
                    Dim ClsRecodes As List(Of NSD_RecodeLine) = ReadRecodes(ClsStream)
                    Dim ClsRecode As NSD_RecodeLine = ClsRecodes.Find(Function(x) x.RecodeNo = Int64Val_DataID)
                    ' Both an unknown and an already deleted record report ERR_NOTHING_DATA and
                    ' leave the files unchanged.
                    If ClsRecode Is Nothing OrElse ClsRecode.UseKind = NSD_DATA_USE_KIND.USE_DELETE Then
                        ErrNo = NSD_DATAFILE_ERROR_NO.ERR_NOTHING_DATA
                        Exit Try
                    End If
                    ' The line stays in the data file with use kind 90. The XML keeps the
                    ' Int_UseKind it was written with, but ToDataClass overwrites that field on
                    ' every read.
                    ClsRecode.UseKind = NSD_DATA_USE_KIND.USE_DELETE
                    ' Bumping the change count makes any write prepared from an earlier read fail
                    ' with ERR_CHANGE_DATA.
                    ClsRecode.ChangeCount += 1
                    WriteRecodes(ClsStream, ClsRecodes)
                    ' Key files are rebuilt from all records, so the deleted record keeps lines
                    ' there under the prefix 90; searches by other kinds no longer reach it. The
                    ' management file is left as is.
                    WriteKeyFiles(ClsInfo, ClsRecodes)
                End Using
                Delete_DataFile = True
            Catch ex As Exception
                ErrNo = NSD_DATAFILE_ERROR_NO.ERR_UNKNOWN
            End Try
        End Function

        ''' <summary>Number of records of one use kind; USE_UNKNOWN counts every record not deleted.</summary>
        Public Function GetDataCount(ByVal ClsVal_FileInfo As NSD_DataFileInfo, ByVal IntVal_UseKind As NSD_DATA_USE_KIND) As Integer
            GetDataCount = 0
            Try
                ' Reads the whole data file. USE_UNKNOWN counts every stored kind except 90, and a
                ' specific kind counts exact matches only. Any failure, such as an unreadable file
                ' or an unregistered table, gives 0.
                GetDataCount = LoadRecodes(ClsVal_FileInfo).FindAll(Function(x) IsUseKind(x.UseKind, IntVal_UseKind)).Count
            Catch ex As Exception
            End Try
        End Function
#End Region

#Region "search keys"
        ''' <summary>Do the key files hold exactly the keys the records give?</summary>
        Public Function Is_CheckSearchKeyFile(ByVal ClsVal_FileInfo As NSD_DataFileInfo) As Boolean
            Is_CheckSearchKeyFile = False
            Try
                ' Held shared, so no writer can change the records or key files during the
                ' comparison.
                Using ClsStream As FileStream = OpenDataStream(ClsVal_FileInfo, False)
                    Dim ClsRecodes As List(Of NSD_RecodeLine) = ReadRecodes(ClsStream)
                    Dim ObjDatas As List(Of Object) = ClsRecodes.ConvertAll(Function(x) ToDataClass(ClsVal_FileInfo, x))
                    ' Whole texts are compared, so any difference in order, line breaks or
                    ' content, or a missing key file, gives False. A table without search keys
                    ' gives True.
                    For IntNo As Integer = 0 To GetSearchInfoCount(ClsVal_FileInfo) - 1
                        Dim StrFile As String = GetTablePath(ClsVal_FileInfo, ClsVal_FileInfo.SearchInfo(IntNo).SearchKeyFileName)
                        If Not File.Exists(StrFile) Then Exit Try
                        If File.ReadAllText(StrFile, EncCls_File) <> GetKeyFileText(ClsVal_FileInfo, IntNo, ClsRecodes, ObjDatas) Then Exit Try
                    Next
                End Using
                Is_CheckSearchKeyFile = True
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>Re-creates every key file of the table from its records (Dialog_KeyRefresh).</summary>
        Public Function ReCreateSearchKeyFile(ByVal ClsVal_FileInfo As NSD_DataFileInfo) As Boolean
            ReCreateSearchKeyFile = False
            Try
                ' Held exclusively so that no writer changes the records while the key files are
                ' rewritten; the data and management files are left as they are.
                Using ClsStream As FileStream = OpenDataStream(ClsVal_FileInfo, True)
                    WriteKeyFiles(ClsVal_FileInfo, ReadRecodes(ClsStream))
                End Using
                ReCreateSearchKeyFile = True
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>Values of the named fields of a record, in order.</summary>
        Public Function GetSearchKeyDataValue(ByVal ObjVal_Data As Object, ByVal StrVal_FieldNames() As String, ByRef ObjRef_Values() As Object) As Boolean
            ' Each value is read by reflection, a public field first and then a public property; a
            ' name matching neither gives Nothing in that place. An empty name array gives an
            ' empty result.
            ReDim ObjRef_Values(StrVal_FieldNames.Length - 1)
            For IntCnt As Integer = 0 To StrVal_FieldNames.Length - 1
                ObjRef_Values(IntCnt) = GetFieldValue(ObjVal_Data, StrVal_FieldNames(IntCnt))
            Next
            Return True
        End Function

        ''' <summary>
        ''' The key text for a search: every field's SearchData(0) starts with the two-digit use
        ''' kind, which the key carries once, in front of the field values.
        ''' </summary>
        Public Function SetDataClassSearchKeyData(ByVal ClsVal_FileInfo As NSD_DataFileInfo, ByVal ClsVal_Fields As NSD_SEARCH_KEY_FIELDS_INFO) As Object
            ' Example: two fields with SearchData(0) "10ABC" and "10XYZ" give "10ABCXYZ". This
            ' matches the key file, which writes the use kind once and then each field's text with
            ' no separator.
            Dim StrKey As New StringBuilder
            For IntCnt As Integer = 0 To ClsVal_Fields.Item.Length - 1
                Dim StrData As String = ""
                With ClsVal_Fields.Item(IntCnt)
                    If .SearchData IsNot Nothing AndAlso .SearchData.Length > 0 Then StrData = CStr(.SearchData(0))
                End With
                ' Only fields after the first lose their first two characters; a value shorter
                ' than two characters is kept whole.
                If IntCnt > 0 AndAlso StrData.Length >= 2 Then StrData = StrData.Substring(2)
                StrKey.Append(StrData)
            Next
            Return StrKey.ToString
        End Function

        ''' <summary>Packs a search on key IntVal_SearchInfoNo from ObjVal_StartKey to ObjVal_EndKey (Nothing = no end).</summary>
        ''' <param name="IntVal_X">0 at every caller (kept for the call form).</param>
        ''' <param name="IntVal_Y">-1 at every caller (kept for the call form).</param>
        Public Function GetArgumentInfo(ByVal ClsVal_FileInfo As NSD_DataFileInfo, ByVal IntVal_SearchInfoNo As Integer, ByVal IntVal_X As Integer, ByVal ObjVal_StartKey As Object, ByVal ClsVal_SearchInfo As NSD_SEARCH_DATA_NAME_INFO, ByVal ObjVal_EndKey As Object, ByVal IntVal_Y As Integer) As NSD_SEARCH_ARGUMENT_INFO
            ' Only the table and the two keys are kept, so the search key number must be passed
            ' again to GetInputSearchKeyData.
            Dim ClsArg As New NSD_SEARCH_ARGUMENT_INFO
            ClsArg.FileInfo = ClsVal_FileInfo
            ' Nothing stays Nothing, which means no bound on that side.
            ClsArg.StartKey = If(ObjVal_StartKey Is Nothing, Nothing, CStr(ObjVal_StartKey))
            ClsArg.EndKey = If(ObjVal_EndKey Is Nothing, Nothing, CStr(ObjVal_EndKey))
            Return ClsArg
        End Function

        ''' <summary>
        ''' The search walks key IntVal_SearchInfoNo from the start key in the direction of the
        ''' style (GT/GT_EQUAL upwards, LT/LT_EQUAL downwards, EQUAL only equal keys) up to the end
        ''' key, which is included; IntVal_Limit (0 = no limit) counts hits along the walk. The
        ''' hits come back ascending (STYLE_SMALL) or descending (STYLE_LARGE). False = no hit.
        ''' </summary>
        Public Function GetInputSearchKeyData(ByVal ClsVal_Arg As NSD_SEARCH_ARGUMENT_INFO, ByVal IntVal_GetStyle() As NSD_SEARCH_GET_STYLE, ByVal ClsVal_SearchInfo As NSD_SEARCH_DATA_NAME_INFO, ByVal IntVal_SearchInfoNo As Integer, ByRef ClsRef_DataList() As NSD_DATA_SearchKeyInfo, ByVal IntVal_Limit As Integer, ByVal IntVal_LargeSmall As NSD_SEARCH_GET_STYLE_LARGE_SMALL, ByVal BlnVal_X As Boolean) As Boolean
            Dim IntEndStyle As NSD_SEARCH_GET_STYLE = NSD_SEARCH_GET_STYLE.GET_LT_EQUAL
            ' The end key is tested against the direction of the walk: an upward walk keeps keys
            ' at or below it, a downward one keeps keys at or above it. Example: start "10B" with
            ' GT_EQUAL and end "10D" over keys 10A to 10E gives 10B, 10C and 10D.
            If IsDownStyle(IntVal_GetStyle(0)) Then IntEndStyle = NSD_SEARCH_GET_STYLE.GET_GT_EQUAL
            Return GetInputSearchKeyData(ClsVal_Arg, IntVal_GetStyle, New NSD_SEARCH_GET_STYLE() {IntEndStyle}, ClsVal_SearchInfo, IntVal_SearchInfoNo, ClsRef_DataList, IntVal_Limit, IntVal_LargeSmall, BlnVal_X)
        End Function

        ''' <summary>As above, with the comparison of the end key given (DDSender: start GT, end LT_EQUAL).</summary>
        Public Function GetInputSearchKeyData(ByVal ClsVal_Arg As NSD_SEARCH_ARGUMENT_INFO, ByVal IntVal_StartStyle() As NSD_SEARCH_GET_STYLE, ByVal IntVal_EndStyle() As NSD_SEARCH_GET_STYLE, ByVal ClsVal_SearchInfo As NSD_SEARCH_DATA_NAME_INFO, ByVal IntVal_SearchInfoNo As Integer, ByRef ClsRef_DataList() As NSD_DATA_SearchKeyInfo, ByVal IntVal_Limit As Integer, ByVal IntVal_LargeSmall As NSD_SEARCH_GET_STYLE_LARGE_SMALL, ByVal BlnVal_X As Boolean) As Boolean
            GetInputSearchKeyData = False
            ' ClsRef_DataList is Nothing on every False result, whether there was no hit or an
            ' exception.
            ClsRef_DataList = Nothing
            Try
                Dim ClsInfo As NSD_DataFileInfo = ClsVal_Arg.FileInfo
                ' The bounds use the key's own comparison, so they compare exactly as the key file
                ' is sorted.
                Dim IntCompare As StringComparison = ClsInfo.SearchInfo(IntVal_SearchInfoNo).ComparisonType
                Dim BlnDown As Boolean = IsDownStyle(IntVal_StartStyle(0))
                ' Lines come back sorted ascending; a downward style reverses them so that the
                ' walk and IntVal_Limit start from the top.
                Dim ClsLines As List(Of NSD_KeyLine) = LoadKeyLines(ClsInfo, IntVal_SearchInfoNo)
                If BlnDown Then ClsLines.Reverse()
                Dim ClsHits As New List(Of NSD_KeyLine)
                For Each ClsLine As NSD_KeyLine In ClsLines
                    ' Keys outside either bound are skipped instead of ending the walk, so the
                    ' whole key file is scanned unless IntVal_Limit stops it.
                    If ClsVal_Arg.StartKey IsNot Nothing AndAlso Not IsMatch(String.Compare(ClsLine.Key, ClsVal_Arg.StartKey, IntCompare), IntVal_StartStyle(0)) Then Continue For
                    If ClsVal_Arg.EndKey IsNot Nothing AndAlso Not IsMatch(String.Compare(ClsLine.Key, ClsVal_Arg.EndKey, IntCompare), IntVal_EndStyle(0)) Then Continue For
                    ClsHits.Add(ClsLine)
                    ' Example: keys 10A, 10B, 10C, 10D, style GT from 10A, limit 2. The search
                    ' takes 10B and 10C, then stops.
                    If IntVal_Limit > 0 AndAlso ClsHits.Count >= IntVal_Limit Then Exit For
                Next
                ' Hits are in walk order here: ascending for an upward walk, descending for a
                ' downward one. They are reversed only when that differs from the order asked for,
                ' so an LT walk with STYLE_SMALL comes back ascending.
                If BlnDown <> (IntVal_LargeSmall = NSD_SEARCH_GET_STYLE_LARGE_SMALL.STYLE_LARGE) Then ClsHits.Reverse()
                ' Checked after the reversal; no hits is False, not an empty array.
                If ClsHits.Count = 0 Then Exit Try
                ClsRef_DataList = ToSearchKeyInfo(ClsHits)
                GetInputSearchKeyData = True
            Catch ex As Exception
            End Try
        End Function

        Public Function GetFirstSearchKeyData(ByVal ClsVal_SearchInfo As NSD_SEARCH_DATA_NAME_INFO, ByVal IntVal_UseKind As NSD_DATA_USE_KIND, ByVal IntVal_SearchInfoNo As Integer, ByVal ClsVal_FileInfo As NSD_DataFileInfo, ByRef ClsRef_SearchKey As NSD_DATA_SearchKeyInfo) As Boolean
            ' Position 0 among the keys of that use kind is its smallest key.
            Return GetSelectNoSearchKeyData(ClsVal_SearchInfo, IntVal_UseKind, IntVal_SearchInfoNo, ClsVal_FileInfo, 0, ClsRef_SearchKey)
        End Function

        Public Function GetLastSearchKeyData(ByVal ClsVal_SearchInfo As NSD_SEARCH_DATA_NAME_INFO, ByVal IntVal_UseKind As NSD_DATA_USE_KIND, ByVal IntVal_SearchInfoNo As Integer, ByVal ClsVal_FileInfo As NSD_DataFileInfo, ByRef ClsRef_SearchKey As NSD_DATA_SearchKeyInfo) As Boolean
            ' -1 is turned into the last position among the keys of that use kind.
            Return GetSelectNoSearchKeyData(ClsVal_SearchInfo, IntVal_UseKind, IntVal_SearchInfoNo, ClsVal_FileInfo, -1, ClsRef_SearchKey)
        End Function

        ''' <summary>The IntVal_DataNo-th (from 0; -1 = the last) key of one use kind, in key order.</summary>
        Public Function GetSelectNoSearchKeyData(ByVal ClsVal_SearchInfo As NSD_SEARCH_DATA_NAME_INFO, ByVal IntVal_UseKind As NSD_DATA_USE_KIND, ByVal IntVal_SearchInfoNo As Integer, ByVal ClsVal_FileInfo As NSD_DataFileInfo, ByVal IntVal_DataNo As Integer, ByRef ClsRef_SearchKey As NSD_DATA_SearchKeyInfo) As Boolean
            GetSelectNoSearchKeyData = False
            ClsRef_SearchKey = Nothing
            Try
                ' The first two characters of each key are its use kind, so USE_UNKNOWN takes
                ' every kind but 90. A key shorter than two characters or with a non-numeric
                ' prefix throws, and the result is False.
                Dim ClsLines As List(Of NSD_KeyLine) = LoadKeyLines(ClsVal_FileInfo, IntVal_SearchInfoNo).FindAll(Function(x) IsUseKind(CInt(x.Key.Substring(0, 2)), IntVal_UseKind))
                If IntVal_DataNo = -1 Then IntVal_DataNo = ClsLines.Count - 1
                ' Any position outside the filtered list gives False; on an empty list -1 becomes
                ' -1 again and also fails.
                If IntVal_DataNo < 0 OrElse IntVal_DataNo >= ClsLines.Count Then Exit Try
                ClsRef_SearchKey = ToSearchKeyInfo(ClsLines.GetRange(IntVal_DataNo, 1))(0)
                GetSelectNoSearchKeyData = True
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>Records whose first search key equals StrVal_Data under one of the use kinds (True = found).</summary>
        ''' <param name="ObjVal_X">Nothing at every caller (kept for the call form).</param>
        Public Function GetSearchOneData(ByVal ClsVal_FileInfo As NSD_DataFileInfo, ByVal ObjVal_X As Object, ByVal StrVal_Data As String, ByVal IntVal_Count As Integer, ByVal IntVal_UseKinds() As NSD_DATA_USE_KIND, ByRef ClsRef_Result() As NSD_DATA_SearchKeyInfo) As Boolean
            ClsRef_Result = Nothing
            Dim ClsFound As New List(Of NSD_DATA_SearchKeyInfo)
            For Each IntKind As NSD_DATA_USE_KIND In IntVal_UseKinds
                ' Each use kind is searched separately with its two-digit prefix before the value:
                ' kind 10 and "ABC" look for the key "10ABC" in search key 0.
                Dim ClsArg As NSD_SEARCH_ARGUMENT_INFO = GetArgumentInfo(ClsVal_FileInfo, 0, 0, CInt(IntKind).ToString("00") & StrVal_Data, Nothing, Nothing, -1)
                Dim ClsList() As NSD_DATA_SearchKeyInfo = Nothing
                ' Only exact matches count, and each use kind may contribute up to IntVal_Count
                ' hits before the total is cut.
                If GetInputSearchKeyData(ClsArg, New NSD_SEARCH_GET_STYLE() {NSD_SEARCH_GET_STYLE.GET_EQUAL}, Nothing, 0, ClsList, IntVal_Count, NSD_SEARCH_GET_STYLE_LARGE_SMALL.STYLE_SMALL, False) Then
                    ClsFound.AddRange(ClsList)
                End If
            Next
            If ClsFound.Count = 0 Then Return False
            ' Hits keep the order of IntVal_UseKinds and then key order, and the total is cut to
            ' IntVal_Count (0 or less means no cut). Example: kinds {10, 30}, count 2, two hits
            ' under 10 and one under 30 returns only the two under 10.
            If IntVal_Count > 0 AndAlso ClsFound.Count > IntVal_Count Then ClsFound.RemoveRange(IntVal_Count, ClsFound.Count - IntVal_Count)
            ClsRef_Result = ClsFound.ToArray
            Return True
        End Function
#End Region

#Region "file helpers"
        Private Class NSD_RecodeLine
            Public RecodeNo As Long
            Public UseKind As Integer
            Public ChangeCount As Integer
            Public XmlData As String
        End Class

        ''' <summary>
        ''' One line of a key file: the record number and its key text (use kind prefix plus the
        ''' field texts).
        ''' </summary>
        Private Class NSD_KeyLine
            Public RecodeNo As Long
            Public Key As String
        End Class

        ''' <summary>
        ''' Every file of a table lies in the data folder's Folder subfolder; with an empty file
        ''' name the result is the folder itself.
        ''' </summary>
        Private Function GetTablePath(ByVal ClsInfo As NSD_DataFileInfo, ByVal StrFileName As String) As String
            Return Path.Combine(Path.Combine(StrCls_ServerDataPath, ClsInfo.Folder), StrFileName)
        End Function

        Private Shared Function GetSearchInfoCount(ByVal ClsInfo As NSD_DataFileInfo) As Integer
            ' A table registered without search keys has Nothing here and gets no key files.
            If ClsInfo.SearchInfo Is Nothing Then Return 0
            Return ClsInfo.SearchInfo.Length
        End Function

        ''' <summary>Opens the data file exclusively (write) or shared (read), waiting while another process holds it.</summary>
        Private Function OpenDataStream(ByVal ClsInfo As NSD_DataFileInfo, ByVal BlnWrite As Boolean) As FileStream
            Dim StrFile As String = GetTablePath(ClsInfo, ClsInfo.FileName)
            For IntCnt As Integer = 1 To CstInt_LockRetryCount
                Try
                    ' Write uses OpenOrCreate with FileShare.None, so a missing data file is
                    ' created and no other stream can open it meanwhile. Read uses FileMode.Open,
                    ' so a missing file throws FileNotFoundException at once.
                    If BlnWrite Then Return New FileStream(StrFile, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
                    Return New FileStream(StrFile, FileMode.Open, FileAccess.Read, FileShare.Read)
                Catch ex As IOException When IntCnt < CstInt_LockRetryCount AndAlso Not TypeOf ex Is FileNotFoundException AndAlso Not TypeOf ex Is DirectoryNotFoundException
                    Threading.Thread.Sleep(CstInt_LockRetryTime)
                End Try
            Next
            Return Nothing
        End Function

        Private Function LoadRecodes(ByVal ClsInfo As NSD_DataFileInfo) As List(Of NSD_RecodeLine)
            ' The stream and its shared lock are closed as soon as the lines are read, so the
            ' records may change right after.
            Using ClsStream As FileStream = OpenDataStream(ClsInfo, False)
                Return ReadRecodes(ClsStream)
            End Using
        End Function

        Private Shared Function ReadRecodes(ByVal ClsStream As FileStream) As List(Of NSD_RecodeLine)
            Dim ClsList As New List(Of NSD_RecodeLine)
            ' Rewound because, in one locked call, the same stream is first read and later
            ' written.
            ClsStream.Position = 0
            ' leaveOpen True keeps the FileStream open after the reader is disposed, so the caller
            ' can still write through it while holding the lock.
            Using ClsReader As New StreamReader(ClsStream, EncCls_File, False, 4096, True)
                Do
                    Dim StrLine As String = ClsReader.ReadLine()
                    If StrLine Is Nothing Then Exit Do
                    ' The split is limited to four parts, so tabs inside the XML text stay in
                    ' XmlData.
                    Dim StrItems() As String = StrLine.Split(New Char() {ControlChars.Tab}, 4)
                    ' Lines with fewer than four parts, such as a blank line, are skipped; a
                    ' non-numeric number, use kind or count throws instead.
                    If StrItems.Length < 4 Then Continue Do
                    Dim ClsRecode As New NSD_RecodeLine
                    ClsRecode.RecodeNo = CLng(StrItems(0))
                    ClsRecode.UseKind = CInt(StrItems(1))
                    ClsRecode.ChangeCount = CInt(StrItems(2))
                    ClsRecode.XmlData = StrItems(3)
                    ClsList.Add(ClsRecode)
                Loop
            End Using
            Return ClsList
        End Function

        ''' <summary>
        ''' Rewrites the whole file in list order, each record on one line ending in CR LF.
        ''' </summary>
        Private Shared Sub WriteRecodes(ByVal ClsStream As FileStream, ByVal ClsRecodes As List(Of NSD_RecodeLine))
            Dim StrText As New StringBuilder
            For Each ClsRecode As NSD_RecodeLine In ClsRecodes
                StrText.Append(ClsRecode.RecodeNo).Append(ControlChars.Tab).Append(ClsRecode.UseKind).Append(ControlChars.Tab)
                StrText.Append(ClsRecode.ChangeCount).Append(ControlChars.Tab).Append(ClsRecode.XmlData).Append(ControlChars.CrLf)
            Next
            Dim BytData() As Byte = EncCls_File.GetBytes(StrText.ToString)
            ' Truncating first matters when the new text is shorter than the old, whose tail would
            ' otherwise remain after the last record.
            ClsStream.SetLength(0)
            ClsStream.Write(BytData, 0, BytData.Length)
            ClsStream.Flush()
        End Sub

        ''' <summary>The higher of the number kept in the management file and the highest record number.</summary>
        Private Function GetLastRecodeNo(ByVal ClsInfo As NSD_DataFileInfo, ByVal ClsRecodes As List(Of NSD_RecodeLine)) As Long
            Dim Int64Last As Long = 0
            Dim StrFile As String = GetTablePath(ClsInfo, ClsInfo.SearchManagementFileName)
            ' A missing or unparsable management file counts as 0. The highest record number,
            ' deleted records included, is taken if larger, so numbers are not reused while their
            ' lines remain.
            If File.Exists(StrFile) Then Long.TryParse(File.ReadAllText(StrFile, EncCls_File).Trim, Int64Last)
            For Each ClsRecode As NSD_RecodeLine In ClsRecodes
                Int64Last = Math.Max(Int64Last, ClsRecode.RecodeNo)
            Next
            Return Int64Last
        End Function

        Private Sub WriteManagement(ByVal ClsInfo As NSD_DataFileInfo, ByVal Int64LastNo As Long)
            ' The file holds the number followed by CR LF; GetLastRecodeNo trims it before
            ' parsing.
            File.WriteAllText(GetTablePath(ClsInfo, ClsInfo.SearchManagementFileName), Int64LastNo.ToString & ControlChars.CrLf, EncCls_File)
        End Sub

        Private Sub WriteKeyFiles(ByVal ClsInfo As NSD_DataFileInfo, ByVal ClsRecodes As List(Of NSD_RecodeLine))
            ' Deserializes every record again, for callers that have no objects at hand.
            WriteKeyFiles(ClsInfo, ClsRecodes, ClsRecodes.ConvertAll(Function(x) ToDataClass(ClsInfo, x)))
        End Sub

        ''' <summary>ObjDatas(i) is record i as an instance of the table class.</summary>
        Private Sub WriteKeyFiles(ByVal ClsInfo As NSD_DataFileInfo, ByVal ClsRecodes As List(Of NSD_RecodeLine), ByVal ObjDatas As List(Of Object))
            ' Each key file is rewritten in full. Key files carry no lock of their own; they are
            ' written only while the data file is held exclusively.
            For IntNo As Integer = 0 To GetSearchInfoCount(ClsInfo) - 1
                File.WriteAllText(GetTablePath(ClsInfo, ClsInfo.SearchInfo(IntNo).SearchKeyFileName), GetKeyFileText(ClsInfo, IntNo, ClsRecodes, ObjDatas), EncCls_File)
            Next
        End Sub

        ''' <summary>The text key file IntNo must hold for these records: sorted lines "RecodeNo TAB Key".</summary>
        Private Function GetKeyFileText(ByVal ClsInfo As NSD_DataFileInfo, ByVal IntNo As Integer, ByVal ClsRecodes As List(Of NSD_RecodeLine), ByVal ObjDatas As List(Of Object)) As String
            Dim ClsSearch As NSD_SEARCH_DATA_NAME_INFO = ClsInfo.SearchInfo(IntNo)
            Dim ClsLines As New List(Of NSD_KeyLine)
            For IntCnt As Integer = 0 To ClsRecodes.Count - 1
                ' The prefix is the record's use kind as two digits (10, 30, 90), which
                ' GetSelectNoSearchKeyData reads back from the first two characters.
                Dim StrKey As New StringBuilder(ClsRecodes(IntCnt).UseKind.ToString("00"))
                For Each StrField As String In ClsSearch.FieldNames
                    ' Field texts are appended with no separator: use kind 10 with field texts
                    ' "A1" and "B" gives "10A1B".
                    StrKey.Append(GetKeyText(GetFieldValue(ObjDatas(IntCnt), StrField)))
                Next
                Dim ClsLine As New NSD_KeyLine
                ClsLine.RecodeNo = ClsRecodes(IntCnt).RecodeNo
                ClsLine.Key = StrKey.ToString
                ClsLines.Add(ClsLine)
            Next
            ' Sorting uses the key's comparison, with ties broken by record number, so the same
            ' records give the same text whatever their order in the data file;
            ' Is_CheckSearchKeyFile relies on that.
            SortKeyLines(ClsLines, ClsSearch.ComparisonType)
            Dim StrText As New StringBuilder
            For Each ClsLine As NSD_KeyLine In ClsLines
                StrText.Append(ClsLine.RecodeNo).Append(ControlChars.Tab).Append(ClsLine.Key).Append(ControlChars.CrLf)
            Next
            Return StrText.ToString
        End Function

        ''' <summary>Key file IntNo, read while the data file is held shared, in key order.</summary>
        Private Function LoadKeyLines(ByVal ClsInfo As NSD_DataFileInfo, ByVal IntNo As Integer) As List(Of NSD_KeyLine)
            Dim ClsLines As New List(Of NSD_KeyLine)
            Dim StrFile As String = GetTablePath(ClsInfo, ClsInfo.SearchInfo(IntNo).SearchKeyFileName)
            ' The data file is held shared only so that no writer rewrites the key file while it
            ' is read.
            Using ClsStream As FileStream = OpenDataStream(ClsInfo, False)
                ' A missing key file gives an empty list, so the search finds no hits.
                If Not File.Exists(StrFile) Then Return ClsLines
                For Each StrLine As String In File.ReadAllLines(StrFile, EncCls_File)
                    ' Limited to two parts, so a tab inside a key text stays in the key.
                    Dim StrItems() As String = StrLine.Split(New Char() {ControlChars.Tab}, 2)
                    If StrItems.Length < 2 Then Continue For
                    Dim ClsLine As New NSD_KeyLine
                    ClsLine.RecodeNo = CLng(StrItems(0))
                    ClsLine.Key = StrItems(1)
                    ClsLines.Add(ClsLine)
                Next
            End Using
            ' Sorted again after reading, so a key file written in another order is still walked
            ' in key order.
            SortKeyLines(ClsLines, ClsInfo.SearchInfo(IntNo).ComparisonType)
            Return ClsLines
        End Function

        Private Shared Sub SortKeyLines(ByVal ClsLines As List(Of NSD_KeyLine), ByVal IntCompare As StringComparison)
            ' Equal key texts are ordered by record number, so records with equal keys come out in
            ' a fixed order every time.
            ClsLines.Sort(Function(a, b)
                              Dim IntResult As Integer = String.Compare(a.Key, b.Key, IntCompare)
                              If IntResult = 0 Then IntResult = a.RecodeNo.CompareTo(b.RecodeNo)
                              Return IntResult
                          End Function)
        End Sub

        Private Shared Function ToSearchKeyInfo(ByVal ClsLines As List(Of NSD_KeyLine)) As NSD_DATA_SearchKeyInfo()
            ' Only the record number is carried over; the key text is dropped.
            Return ClsLines.ConvertAll(Function(x) New NSD_DATA_SearchKeyInfo With {.Int64_RecodeNo = x.RecodeNo}).ToArray
        End Function

        Private Shared Function IsDownStyle(ByVal IntStyle As NSD_SEARCH_GET_STYLE) As Boolean
            ' Only LT and LT_EQUAL walk downward; EQUAL, GT and GT_EQUAL walk upward.
            Return IntStyle = NSD_SEARCH_GET_STYLE.GET_LT OrElse IntStyle = NSD_SEARCH_GET_STYLE.GET_LT_EQUAL
        End Function

        Private Shared Function IsMatch(ByVal IntCompare As Integer, ByVal IntStyle As NSD_SEARCH_GET_STYLE) As Boolean
            ' IntCompare is the key compared with the bound, so GT means the key is greater than
            ' the bound; any style not listed, GET_EQUAL included, needs equality.
            Select Case IntStyle
                Case NSD_SEARCH_GET_STYLE.GET_GT : Return IntCompare > 0
                Case NSD_SEARCH_GET_STYLE.GET_GT_EQUAL : Return IntCompare >= 0
                Case NSD_SEARCH_GET_STYLE.GET_LT : Return IntCompare < 0
                Case NSD_SEARCH_GET_STYLE.GET_LT_EQUAL : Return IntCompare <= 0
                Case Else : Return IntCompare = 0
            End Select
        End Function

        Private Shared Function IsUseKind(ByVal IntKind As Integer, ByVal IntWanted As NSD_DATA_USE_KIND) As Boolean
            If IntWanted = NSD_DATA_USE_KIND.USE_UNKNOWN Then Return IntKind <> NSD_DATA_USE_KIND.USE_DELETE
            Return IntKind = IntWanted
        End Function

        Private Shared Function GetFieldValue(ByVal ObjData As Object, ByVal StrFieldName As String) As Object
            ' GetField and GetProperty without binding flags find only public members, instance or
            ' static, and a field wins over a property of the same name. ObjData must not be
            ' Nothing.
            Dim ClsField As Reflection.FieldInfo = ObjData.GetType.GetField(StrFieldName)
            If ClsField IsNot Nothing Then Return ClsField.GetValue(ObjData)
            Dim ClsProperty As Reflection.PropertyInfo = ObjData.GetType.GetProperty(StrFieldName)
            If ClsProperty IsNot Nothing Then Return ClsProperty.GetValue(ObjData, Nothing)
            Return Nothing
        End Function

        ''' <summary>A field value as key text (one line; dates as yyyy/MM/dd HH:mm:ss).</summary>
        Private Shared Function GetKeyText(ByVal ObjValue As Object) As String
            ' Nothing gives "", which the unique check treats as no value.
            If ObjValue Is Nothing Then Return ""
            ' Fixed culture and pattern, so the same date gives the same key on every machine, and
            ' the text order follows the date order.
            If TypeOf ObjValue Is Date Then Return CDate(ObjValue).ToString("yyyy/MM/dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            ' Other values use invariant formatting, for example 1.5, never 1,5. Line breaks
            ' become spaces so the key stays on one line. Numbers are not padded, so "10" sorts
            ' before "9".
            Return Convert.ToString(ObjValue, Globalization.CultureInfo.InvariantCulture).Replace(ControlChars.Cr, " "c).Replace(ControlChars.Lf, " "c)
        End Function

        ''' <summary>The use kind a record is stored under, from its Int_UseKind field (USE_OK when it has none).</summary>
        Private Shared Function GetUseKind(ByVal ObjData As Object) As Integer
            Dim ClsField As Reflection.FieldInfo = ObjData.GetType.GetField(CstStr_UseKindFieldName)
            If ClsField IsNot Nothing Then
                ' CInt of the field value; a value that cannot be converted throws and the write
                ' fails.
                Select Case CInt(ClsField.GetValue(ObjData))
                    Case NSD_DATA_USE_KIND.USE_STOP : Return NSD_DATA_USE_KIND.USE_STOP
                    Case NSD_DATA_USE_KIND.USE_DELETE : Return NSD_DATA_USE_KIND.USE_DELETE
                End Select
            End If
            Return NSD_DATA_USE_KIND.USE_OK
        End Function

        ''' <summary>
        ''' One XmlSerializer per record type, built on first use and shared by all instances; the
        ''' lock lets threads share this cache.
        ''' </summary>
        Private Shared ReadOnly ClsCls_Serializers As New Dictionary(Of System.Type, Xml.Serialization.XmlSerializer)

        Private Shared Function GetSerializer(ByVal ClsInfo As NSD_DataFileInfo) As Xml.Serialization.XmlSerializer
            Dim ClsType As System.Type = GetDataType(ClsInfo)
            SyncLock ClsCls_Serializers
                If Not ClsCls_Serializers.ContainsKey(ClsType) Then ClsCls_Serializers(ClsType) = New Xml.Serialization.XmlSerializer(ClsType)
                Return ClsCls_Serializers(ClsType)
            End SyncLock
        End Function

        Private Shared Function GetDataType(ByVal ClsInfo As NSD_DataFileInfo) As System.Type
            ' FileType(0) is preferred; otherwise the type of the FileClass instance is used,
            ' which must then be set.
            If ClsInfo.FileType IsNot Nothing AndAlso ClsInfo.FileType.Length > 0 Then Return ClsInfo.FileType(0)
            Return ClsInfo.FileClass.GetType
        End Function

        Private Shared Function ToXml(ByVal ClsInfo As NSD_DataFileInfo, ByVal ObjData As Object) As String
            Dim ClsSettings As New Xml.XmlWriterSettings
            ClsSettings.OmitXmlDeclaration = True
            ' NewLineHandling.None writes line breaks inside values unchanged, so the replacement
            ' after serializing is what turns them into references.
            ClsSettings.NewLineHandling = Xml.NewLineHandling.None
            Using ClsWriter As New StringWriter(Globalization.CultureInfo.InvariantCulture)
                Using ClsXml As Xml.XmlWriter = Xml.XmlWriter.Create(ClsWriter, ClsSettings)
                    GetSerializer(ClsInfo).Serialize(ClsXml, ObjData)
                End Using
                ' Line breaks become character references, so the record stays on one line and
                ' the XML reader gives them back unchanged.
                Return ClsWriter.ToString.Replace(ControlChars.Cr, "&#xD;").Replace(ControlChars.Lf, "&#xA;")
            End Using
        End Function

        ''' <summary>The record as an instance of the table class, its Int_UseKind set to the stored use kind.</summary>
        Private Shared Function ToDataClass(ByVal ClsInfo As NSD_DataFileInfo, ByVal ClsRecode As NSD_RecodeLine) As Object
            Dim ObjData As Object
            Using ClsReader As New StringReader(ClsRecode.XmlData)
                ' The &#xD; and &#xA; references in the one-line XML come back as CR and LF in the
                ' values.
                ObjData = GetSerializer(ClsInfo).Deserialize(ClsReader)
            End Using
            Dim ClsField As Reflection.FieldInfo = ObjData.GetType.GetField(CstStr_UseKindFieldName)
            ' The stored use kind overrides whatever Int_UseKind the XML holds, so a record
            ' deleted after it was written shows 90 here.
            If ClsField IsNot Nothing Then ClsField.SetValue(ObjData, ClsRecode.UseKind)
            Return ObjData
        End Function
#End Region

#Region "classes"
        ''' <summary>
        ''' One registered table: its files, record class, search keys and unique fields. Dispose
        ''' drops the object references only; the name and file settings stay.
        ''' </summary>
        Public Class NSD_DataFileInfo
            Implements IDisposable
            Public Sub Dispose() Implements IDisposable.Dispose
                FileClass = Nothing
                SearchInfo = Nothing
                SearchHelpDispInfo = Nothing
                UniqueDataFieldInfo = Nothing
            End Sub
            ''' <summary>Table display name (GetFileInfo by name).</summary>
            Public Name As String
            ''' <summary>
            ''' Looked up by GetFileInfo(Integer); for the two management entries it equals their
            ''' FileNo.
            ''' </summary>
            Public TableNo As Integer
            Public FileNo As NSD_FILE_NO
            ''' <summary>
            ''' Data file name inside Folder; OpenFile_Management treats a table whose data file is
            ''' missing as new.
            ''' </summary>
            Public FileName As String
            ''' <summary>Folder under the data folder.</summary>
            Public Folder As String
            ''' <summary>
            ''' File holding the last record number handed out.
            ''' </summary>
            Public SearchManagementFileName As String
            Public OneDataBlockSize As Integer
            ''' <summary>Date field stamped with the time of every write.</summary>
            Public LastWriteDayFieldName As String
            Public InitFolderStyle As NSD_DATAFILE_INIT_FOLDER_STYLE
            Public DataTableStyle As NSD_DATA_TABLE_STYLE
            Public DataTableDenpyouStyle As NSD_DENPYOU_DATA_STYLE
            Public CountSpecifyFieldName As String
            Public CountSpecifyFieldDispName As String
            Public CrLf_FieldNames As String
            ''' <summary>FileType(0) is the record class.</summary>
            Public FileType As System.Type()
            ''' <summary>
            ''' Used for the record type only when FileType is empty.
            ''' </summary>
            Public FileClass As Object
            ''' <summary>
            ''' Position i is key file i; GetInputSearchKeyData and LoadKeyLines index this array
            ''' directly by search key number.
            ''' </summary>
            Public SearchInfo As NSD_SEARCH_DATA_NAME_INFO()
            Public SearchHelpDispInfo As NSD_SEARCH_DATA_DISPLAY_NAME_INFO()
            Public MemoryOrFileSearch As Boolean
            ''' <summary>
            ''' Nothing means no unique check on write.
            ''' </summary>
            Public UniqueDataFieldInfo As NSD_UNIQUEDATA_FIELD_INFO
            ''' <summary>A master table holds one record layout.</summary>
            Public Sub SetMasterDefaultDenpyouStyle()
                DataTableDenpyouStyle = NSD_DENPYOU_DATA_STYLE.STYLE_ONE_DATA
            End Sub
            Public Enum NSD_DATAFILE_INIT_FOLDER_STYLE
                ''' <summary>The files lie in the table folder under the data folder.</summary>
                STYLE_Index
            End Enum
        End Class
        ''' <summary>
        ''' Entry of the snapshot list that UseTableName returns.
        ''' </summary>
        Public Class NSD_DataFileInfoName
            Public Name As String
            Public FileNo As NSD_FILE_NO
            Public TableNo As Integer
            Public Overrides Function ToString() As String
                Return Name
            End Function
        End Class
        Public Class NSD_DATA_SearchKeyInfo
            Public Int64_RecodeNo As Long
        End Class
        Public Class NSD_SEARCH_DATA_NAME_INFO
            Public Name As String
            Public FieldNames As String()
            Public SearchHelpDispInfo As NSD_SEARCH_DATA_DISPLAY_NAME_INFO
            ''' <summary>
            ''' Friend, so code outside this assembly sets it only through AddSearchKeyAndDispInfo.
            ''' </summary>
            Friend SearchKeyFileName As String
            ''' <summary>
            ''' Ordinal unless SearchOption gives another. Sorting, bound tests and the unique check
            ''' on a one-field key all use it.
            ''' </summary>
            Friend ComparisonType As System.StringComparison = System.StringComparison.Ordinal
        End Class
        Public Class NSD_SEARCH_DATA_DISPLAY_NAME_INFO
            Public DispNames As String()
            Public FieldNames As String()
            Public Width As Integer()
            Public MainDispNames As String()
            Public SubDispNames As String()
            Public DispListStyle As Integer()
            Public HelpReturnValueField As String()
            Public HelpListTableNo As Integer()
            Public HelpValueField As String()
            Public InsideSearchStyle As String()
            Public DispDataStyle As Integer()
            Public SettingLength As String()
            Public DispDataInfo As Object()
        End Class
        Public Class NSD_SEARCH_KEY_FIELDS_INFO
            Public Item As NSD_SEARCH_KEY_FIELD_INFO()
        End Class
        Public Class NSD_SEARCH_KEY_FIELD_INFO
            Public FieldName As String
            ''' <summary>SearchData(0) = two-digit use kind &amp; the value (DDSender assigns an Object array).</summary>
            Public SearchData As Object()
        End Class
        ''' <summary>
        ''' Built by GetArgumentInfo; its Friend fields keep the keys out of reach of other
        ''' assemblies.
        ''' </summary>
        Public Class NSD_SEARCH_ARGUMENT_INFO
            Friend FileInfo As NSD_DataFileInfo
            Friend StartKey As String
            Friend EndKey As String
        End Class
        Public Class NSD_SEARCH_KEY_SETTING_INFO
            Public SearchName As String
            ''' <summary>Key fields joined by "+"; text after a "," is display only.</summary>
            Public SearchKeyNames As String
            Public SearchKeySettingLength As String
            Public SearchKeyDataStyle As String
            Public SearchKeySearchStyles As String
            Public SearchKeyManagementFileName As String
            Public SearchKeyFileName As String
            Public SearchOption As NSD_ADD_SEARCH_KEY_ARGUMENT_OPTION
        End Class
        Public Class NSD_ADD_SEARCH_KEY_ARGUMENT_OPTION
            Public Int_ComparisonType As System.StringComparison
        End Class
        Public Class NSD_MEMORY_SEARCH_INFO
            Public SearchNameInfo As NSD_SEARCH_DATA_NAME_INFO()
            Public SearchDispNameInfo As NSD_SEARCH_DATA_DISPLAY_NAME_INFO()
            ''' <summary>Adds search key N (in call order) with its list display.</summary>
            Public Sub AddSearchKeyAndDispInfo(ByVal ClsVal_KeyInfo As NSD_SEARCH_KEY_SETTING_INFO, ByVal ClsVal_DispInfo As NSD_SEARCH_DATA_DISPLAY_NAME_INFO)
                Dim ClsName As New NSD_SEARCH_DATA_NAME_INFO
                ClsName.Name = ClsVal_KeyInfo.SearchName
                ClsName.FieldNames = New String() {}
                If Not String.IsNullOrEmpty(ClsVal_KeyInfo.SearchKeyNames) Then
                    ' Each "+" part is cut at its first comma and trimmed: "Code + Name, Kana"
                    ' gives the fields "Code" and "Name".
                    ClsName.FieldNames = Array.ConvertAll(ClsVal_KeyInfo.SearchKeyNames.Split("+"c), Function(x) x.Split(","c)(0).Trim)
                End If
                ClsName.SearchHelpDispInfo = ClsVal_DispInfo
                ClsName.SearchKeyFileName = ClsVal_KeyInfo.SearchKeyFileName
                ' Without SearchOption the key stays Ordinal.
                If ClsVal_KeyInfo.SearchOption IsNot Nothing Then ClsName.ComparisonType = ClsVal_KeyInfo.SearchOption.Int_ComparisonType
                ' Both arrays grow by one and stay the same length, so search key N and its
                ' display info share index N; the first call starts at 0.
                Dim IntNew As Integer = If(SearchNameInfo Is Nothing, 0, SearchNameInfo.Length)
                ReDim Preserve SearchNameInfo(IntNew)
                ReDim Preserve SearchDispNameInfo(IntNew)
                SearchNameInfo(IntNew) = ClsName
                SearchDispNameInfo(IntNew) = ClsVal_DispInfo
            End Sub
        End Class
        ''' <summary>Fields whose value no two records may share (the write is refused with ERR_DUPLICATION_DATA).</summary>
        Public Class NSD_UNIQUEDATA_FIELD_INFO
            Friend DispNames As New List(Of String)
            Friend FieldNames As New List(Of String)
            Friend ComparisonTypes As New List(Of System.StringComparison)
            ''' <summary>Compared as the table's one-field search key on that field compares, else exactly.</summary>
            Public Sub AddUniqueInfo(ByVal ClsVal_FileInfo As NSD_DataFileInfo, ByVal StrVal_DispName As String, ByVal StrVal_FieldName As String)
                Dim IntCompare As System.StringComparison = System.StringComparison.Ordinal
                If ClsVal_FileInfo.SearchInfo IsNot Nothing Then
                    ' Only a search key on exactly this one field lends its comparison; a key over
                    ' several fields that includes it does not. Call after SearchInfo is set, or
                    ' Ordinal is used.
                    Dim ClsKey As NSD_SEARCH_DATA_NAME_INFO = Array.Find(ClsVal_FileInfo.SearchInfo, Function(x) x.FieldNames.Length = 1 AndAlso x.FieldNames(0) = StrVal_FieldName)
                    If ClsKey IsNot Nothing Then IntCompare = ClsKey.ComparisonType
                End If
                ' The three lists are appended together, so index i describes the same field in
                ' each.
                DispNames.Add(StrVal_DispName)
                FieldNames.Add(StrVal_FieldName)
                ComparisonTypes.Add(IntCompare)
            End Sub
        End Class
        Public Class NSD_READ_AND_SETTING_CONTROL_INFO
            Implements IDisposable
            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub
        End Class
#End Region

#Region "enums"
        Public Enum NSD_DATAFILE_ERROR_NO
            ''' <summary>
            ''' ERR_SUCCESS is 0; the others follow as 1 to 4 in the order listed.
            ''' </summary>
            ERR_SUCCESS = 0
            ''' <summary>The record was changed or deleted since it was read.</summary>
            ERR_CHANGE_DATA
            ''' <summary>A unique field value is held by another record (ErrItemInfo names the field).</summary>
            ERR_DUPLICATION_DATA
            ''' <summary>No record with that number (or already deleted).</summary>
            ERR_NOTHING_DATA
            ''' <summary>A file could not be read or written.</summary>
            ERR_UNKNOWN
        End Enum
        ''' <summary>
        ''' The two management numbers are registered by the constructor; any other number must be
        ''' registered with SetFileInfo before use.
        ''' </summary>
        Public Enum NSD_FILE_NO
            File_Management = 0
            File_ClientManagement = 1
            File_ZipCode01 = 2
            File_Master_03 = 3
        End Enum
        ''' <summary>The two-digit prefix of every search key. USE_UNKNOWN asks for every kind but deleted.</summary>
        Public Enum NSD_DATA_USE_KIND
            ''' <summary>
            ''' These numbers are also the use kind column of the data file; GetUseKind stores only
            ''' 10, 30 or 90.
            ''' </summary>
            USE_UNKNOWN = 0
            USE_OK = 10
            USE_STOP = 30
            USE_DELETE = 90
            ''' <summary>Same values as USE_OK / USE_STOP ("0:ON:10|1:OFF:30").</summary>
            KIND_INCOME = USE_OK
            KIND_PAY = USE_STOP
        End Enum
        Public Enum NSD_DATA_TABLE_STYLE
            STYLE_MASTER
            STYLE_MASTER_Sub
            STYLE_MASTER_Sub_List
            STYLE_MASTER_SOURCE
            STYLE_LINK_MASTER
            STYLE_DENPYOU
            STYLE_DENPYOU_MEISAI
            ''' <summary>The server / client management entries (UseTableName 0 and 1); they hold no records.</summary>
            STYLE_MANAGEMENT
        End Enum
        ''' <summary>
        ''' GetInputSearchKeyData walks downward only for LT and LT_EQUAL, and IsMatch treats any
        ''' value not listed like GET_EQUAL.
        ''' </summary>
        Public Enum NSD_SEARCH_GET_STYLE
            GET_EQUAL
            GET_GT
            GET_GT_EQUAL
            GET_LT
            GET_LT_EQUAL
        End Enum
        ''' <summary>
        ''' Order of the returned hits: STYLE_SMALL ascending by key, STYLE_LARGE descending.
        ''' </summary>
        Public Enum NSD_SEARCH_GET_STYLE_LARGE_SMALL
            STYLE_SMALL
            STYLE_LARGE
        End Enum
        Public Enum NSD_DENPYOU_DATA_STYLE
            STYLE_ONE_DATA
            STYLE_ONE_ANY_STYLE_DATA
            STYLE_HEAD_MEISAI_ANY_STYLE
        End Enum
        Public Enum NSD_SEARCH_GET_DATA_RESULT
            RESULT_UNKNOWN
        End Enum
        Public Enum NSD_DATAFILE_RUN_VERSION_STYLE
            STYLE_VERSION_1_5_0
        End Enum
        Public Enum NSD_DATA_OPEN_STYLE
            ''' <summary>Each call opens and closes the files it needs.</summary>
            StartOpen_EndClose
        End Enum
#End Region
    End Class
End Namespace
