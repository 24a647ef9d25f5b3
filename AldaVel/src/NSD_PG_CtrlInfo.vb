' Groups small data-holder classes, nested in NSD_PG_CtrlInfo, that pair a display name or a table
' and field number with controls and settings used by screen logic. The name-and-value classes
' return Name from ToString, so an instance can be placed straight into a list control and show
' its name. NSD_PG_Text_LinkInfo keeps a list of NSD_PG_LINK_LABEL_INFO entries and disposes each
' of them in its own Dispose, so that list must hold only that type. The Dispose methods here
' release references to buttons, labels and field data by setting them to Nothing; none of them
' disposes a control itself.
Imports NSDCtrl
Imports NSDDataFile

Public Class NSD_PG_CtrlInfo
    Public Class NSD_PG_HelpList_UseKindInfo
        Public Name As String = Nothing
        Public Int_UseKind As NSD_DATA_USE_KIND = NSD_DATA_USE_KIND.USE_OK
        ''' <summary>
        ''' The constructor does not set this field, so it stays Nothing unless a caller attaches
        ''' extra data after construction.
        ''' </summary>
        Public Obj_Data As Object = Nothing

        Public Sub New(ByVal StrVal_Name As String, ByVal IntVal_UseKind As NSD_DATA_USE_KIND)
            Try
                Name = StrVal_Name
                Int_UseKind = IntVal_UseKind
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' List and combo controls show items through ToString, so returning Name makes this entry
        ''' appear under its name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
    Public Class NSD_PG_Denpyou_StyleInfo
        Public Name As String = Nothing
        Public Int_Style As Integer = 0

        Public Sub New(ByVal StrVal_Name As String, ByVal IntVal_Style As Integer)
            Try
                Name = StrVal_Name
                Int_Style = IntVal_Style
            Catch ex As Exception

            End Try
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
    Public Class NSD_PG_Denpyou_DataKindInfo
        Public Name As String = Nothing
        Public Int_DataKind As NSD_DENPYOU_DATA_KIND = NSD_DENPYOU_DATA_KIND.KIND_ALL

        Public Sub New(ByVal StrVal_Name As String, ByVal IntVal_DataKind As NSD_DENPYOU_DATA_KIND)
            Try
                Name = StrVal_Name
                Int_DataKind = IntVal_DataKind
            Catch ex As Exception

            End Try
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' The enum is nested in this class, so outside code must qualify it with the class name.
        ''' </summary>
        Public Enum NSD_DENPYOU_DATA_KIND
            KIND_ALL = 0
            KIND_DENPYOU_INPUT = 1
            KIND_DENPYOU_GET_OTHERDATA = 2
        End Enum
    End Class
    Public Class NSD_PG_Text_LinkInfo
        Implements IDisposable

        ''' <summary>
        ''' The parameterless constructor keeps these defaults, Tbl_ServerKanri and field 0; the
        ''' other constructors replace both.
        ''' </summary>
        Public IntCls_LinkTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_ServerKanri
        Public IntCls_LinkFieldNo As Integer = 0
        ''' <summary>
        ''' The constructors fill this only when ClsPub_SystemTableWrite exists at construction
        ''' time; otherwise it stays Nothing. It is not refreshed if the table or field number
        ''' changes later.
        ''' </summary>
        Public StrCls_LinkFieldName As String = Nothing
        Public BlnCls_AutoSearch As Boolean = True
        Public IntCls_SettingStyle As NSD_PG_TEXT_LINK_SETTING_STYLE = NSD_PG_TEXT_LINK_SETTING_STYLE.STYLE_SET_DATA_ANY_CTRL
        Public Cls_SettingObject As Object = Nothing
        ''' <summary>
        ''' Dispose casts each non-Nothing entry to NSD_PG_LINK_LABEL_INFO, so only that type may be
        ''' added here.
        ''' </summary>
        Public Cls_LinkLabelList As ArrayList = Nothing

        Public Enum NSD_PG_TEXT_LINK_SETTING_STYLE
            STYLE_SET_DATA_ANY_CTRL = 0
            STYLE_READ_AND_SELECT_CTRL = 1
            STYLE_READ_AND_SELECT_CTRL_NOTHING_CLEAR = 2
        End Enum

        Public Sub New()
            Try
            Catch ex As Exception

            End Try
        End Sub

        Public Sub New(ByVal IntVal_TableNo As NSDSystemTable.TableNo, ByVal IntVal_FieldNo As Integer)
            Try
                IntCls_LinkTableNo = IntVal_TableNo
                IntCls_LinkFieldNo = IntVal_FieldNo
                ' The name lookup runs only when the shared system table writer has been created.
                ' Any exception from the lookup is swallowed, which leaves the table and field
                ' numbers already assigned.
                If ClsPub_SystemTableWrite IsNot Nothing Then StrCls_LinkFieldName = ClsPub_SystemTableWrite.GetTableFieldName(IntVal_TableNo, IntVal_FieldNo, -1)
            Catch ex As Exception

            End Try
        End Sub

        Public Sub New(ByVal IntVal_TableNo As NSDSystemTable.TableNo, ByVal IntVal_FieldNo As Integer, ByVal BlnVal_AutoSearch As Boolean)
            Try
                IntCls_LinkTableNo = IntVal_TableNo
                IntCls_LinkFieldNo = IntVal_FieldNo
                If ClsPub_SystemTableWrite IsNot Nothing Then StrCls_LinkFieldName = ClsPub_SystemTableWrite.GetTableFieldName(IntVal_TableNo, IntVal_FieldNo, -1)
                ' The flag is assigned after the lookup, so if the lookup throws,
                ' BlnCls_AutoSearch keeps its default True.
                BlnCls_AutoSearch = BlnVal_AutoSearch
            Catch ex As Exception

            End Try
        End Sub

        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                If Cls_LinkLabelList IsNot Nothing Then
                    Dim i As Integer
                    ' Each entry is disposed and its slot cleared before the list reference itself
                    ' is dropped. An entry of another type throws at the DirectCast, and the catch
                    ' then leaves the remaining entries and the list in place.
                    For i = 0 To Cls_LinkLabelList.Count - 1
                        If Cls_LinkLabelList(i) IsNot Nothing Then
                            DirectCast(Cls_LinkLabelList(i), NSD_PG_CtrlInfo.NSD_PG_LINK_LABEL_INFO).Dispose()
                            Cls_LinkLabelList(i) = Nothing
                        End If
                    Next
                    Cls_LinkLabelList = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub
    End Class
    Public Class NSD_PG_LINK_LABEL_INFO
        Implements IDisposable
        Public IntCls_LinkTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_Unknown
        Public StrCls_LinkFieldName As String = Nothing
        Public Cls_Label As Label = Nothing

        Public Sub New()

        End Sub
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                ' This only drops the references. The Label control is not disposed here, so
                ' whoever placed it on a form keeps ownership of it.
                StrCls_LinkFieldName = Nothing
                Cls_Label = Nothing
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' These properties read and write the same public fields, so a value set through either
        ''' form is visible through the other.
        ''' </summary>
        Public Property LinkTableNo As NSDSystemTable.TableNo
            Set(value As NSDSystemTable.TableNo)
                IntCls_LinkTableNo = value
            End Set
            Get
                LinkTableNo = IntCls_LinkTableNo
            End Get
        End Property
        Public Property LinkFieldName As String
            Set(value As String)
                StrCls_LinkFieldName = value
            End Set
            Get
                LinkFieldName = StrCls_LinkFieldName
            End Get
        End Property
        Public Property Label As Label
            Set(value As Label)
                Cls_Label = value
            End Set
            Get
                Label = Cls_Label
            End Get
        End Property
    End Class
    Public Class NSD_PG_OtherFormRunInfo
        Implements IDisposable
        Public Int_Form_TableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_ServerKanri
        Public Int_Form_CtrlTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_Unknown
        Public Cls_Button As Button = Nothing

        Public Sub New()

        End Sub

        ''' <summary>
        ''' ByRef only lets the caller pass its variable; the constructor copies the reference and
        ''' never reassigns the caller's variable.
        ''' </summary>
        Public Sub New(ByVal IntVal_Form_TableNo As NSDSystemTable.TableNo, ByRef ClsRef_Button As Button)
            Try
                Int_Form_TableNo = IntVal_Form_TableNo
                Cls_Button = ClsRef_Button
            Catch ex As Exception

            End Try
        End Sub

        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                ' Clearing the field releases this object's hold on the button without disposing
                ' the button.
                If Cls_Button IsNot Nothing Then
                    Cls_Button = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub
    End Class
    Public Class NSD_PG_OtherFormInfo
        Public Int_Form_TableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_ServerKanri
        Public Cls_Form As Form = Nothing
        Public Sub New()

        End Sub
    End Class
    '書込み時確認ボタン情報クラス
    Public Class NSD_PG_WriteButtonInfo
        Public Int_TableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_ServerKanri '必ず設定されるテーブル番号
        Public Int_CtrlTableNo As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_Unknown '値をセットするコントロールのあるテーブル番号
        Public Cls_TextBox As NSDTextBox = Nothing 'ボタン操作後にフォーカスが設定されるコントロール
    End Class
    Public Class NSD_PG_TableInfo
        Implements IDisposable
        Public TableNo As NSDSystemTable.TableNo
        Public FieldInfo As Object = Nothing
        ''' <summary>
        ''' Both indexes start at -1 and keep that value until a caller assigns them.
        ''' </summary>
        Public TIndex As Integer = -1
        Public StdIndex As Integer = -1

        Public Sub New()
            Try
            Catch ex As Exception

            End Try
        End Sub
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                ' Only FieldInfo is released; TableNo and the two indexes keep their values after
                ' Dispose.
                FieldInfo = Nothing
            Catch ex As Exception

            End Try
        End Sub
    End Class
End Class
