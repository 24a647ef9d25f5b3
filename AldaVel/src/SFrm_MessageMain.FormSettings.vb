' Wires up the helper dialogs and the tab painting for a message-editing form. SetOtherFormInfo
' and SetHelpList either build or release the address dialog and the per-table list forms,
' depending on their flag. Each list form reports back through HelpListResultEvent, which hands
' the chosen record to Cls_InputCommon. TabControl_DrawItem owner-draws the tabs and caches their
' bounds in the control's Tag, so SetTabInitInfo must size those arrays first. The sender-address
' button merges the dialog's selections into the address text and skips duplicates, and the
' remaining handlers copy control data around the next-send-day calculation, run a key refresh on
' a timer and recolour a label on focus.
Imports NSD_DenpyoDataInfo
Imports NSDClass

Partial Public Class SFrm_MessageMain
    Inherits System.Windows.Forms.Form

#Region " メンバー変数の定義 "

#End Region


#Region " 他フォーム・TextBoxのプロパティ設定"

#Region "キーマクロ文字列設定"
    ''' <summary>
    ''' Keeps the write menu item and the write key's entry in Cls_KeyInfo on the same flag, so the
    ''' menu and its shortcut are switched together. The key table is only written when it exists,
    ''' and any error is swallowed.
    ''' </summary>
    Private Sub SetEnabled_WriteButton(ByVal BlnVal_Enabled As Boolean)
        Try
            Me.TSMI_Write.Enabled = BlnVal_Enabled
            If Cls_KeyInfo IsNot Nothing Then
                Cls_KeyInfo(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemKeyInfo.Int_Key_Write) = BlnVal_Enabled
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region


#Region "その他処理フォーム設定"
    ''' <summary>
    ''' その他フォームの設定をします
    ''' </summary>
    ''' <param name="BlnVal_Set">true時は登録</param>
    Private Sub SetOtherFormInfo(ByVal BlnVal_Set As Boolean)
        ' Every step sits in a Try with an empty Catch, so a failure part way through leaves the
        ' fields partly released or partly built, and the caller is not told.
        Try
            If BlnVal_Set = False Then
                If Cls_OtherForm IsNot Nothing Then
                    Dim int As Integer
                    For int = 0 To Cls_OtherForm.Length - 1
                        ' Empty slots are skipped, because the array may hold Nothing entries.
                        If Cls_OtherForm(int) Is Nothing Then Continue For

                        If Cls_OtherForm(int).Cls_Form IsNot Nothing Then
                            ' The held form is disposed before its slot is cleared, so its window
                            ' resources are freed here and not left for the garbage collector.
                            Cls_OtherForm(int).Cls_Form.Dispose()
                            Cls_OtherForm(int).Cls_Form = Nothing
                        End If
                        Cls_OtherForm(int) = Nothing
                    Next
                    ' Clearing the array itself lets a later call with True start again from an
                    ' empty state.
                    Cls_OtherForm = Nothing
                End If
                If Cls_EmailAddress IsNot Nothing Then
                    Cls_EmailAddress.Dispose()
                    Cls_EmailAddress = Nothing
                End If
            ElseIf BlnVal_Set = True Then
                ' ReDim with bound 3 gives four slots, indices 0 to 3, and every one starts as
                ' Nothing; this method does not fill them.
                ReDim Cls_OtherForm(3)
                Dim tblNo As NSDSystemTable.TableNo
                For tblNo = NSDSystemTable.TableNo.Tbl_ServerKanri To NSDSystemTable.TableNo.MaxIndex
                    Select Case tblNo
                        Case NSDSystemTable.TableNo.Tbl_ServerKanri
                            Continue For
                        Case NSDSystemTable.TableNo.Tbl_ClientKanri
                            Continue For
                    End Select

                Next
                ' The dialog is created only once. A second call with True keeps the existing
                ' instance and the settings it already has.
                If Cls_EmailAddress Is Nothing Then
                    Cls_EmailAddress = New Dialog_Address
                    With Cls_EmailAddress
                        ' The address file path comes from GetEMailFileName, which builds it under
                        ' the system data folder.
                        .FileName = GetEMailFileName()
                        ' Copying the system colours makes the dialog's focus and text colouring
                        ' match the rest of the form.
                        .TxtGotFocusColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_InputTextBackColor
                        .GotFocus_LabelColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
                        .TxtForColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TextForColor
                    End With

                End If

            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "一覧処理フォーム設定"
    ''' <summary>
    ''' 一覧フォームの設定をします
    ''' </summary>
    ''' <param name="BlnVal_Set">true時は登録</param>
    Private Sub SetHelpList(ByVal BlnVal_Set As Boolean)
        Try
            If BlnVal_Set = False Then
                If Cls_HelpList IsNot Nothing Then
                    Dim int As Integer
                    For int = 0 To Cls_HelpList.Length - 1
                        If Cls_HelpList(int) IsNot Nothing Then
                            ' The handler is removed before Dispose, so a disposed list form no
                            ' longer holds a reference back to this form through its event.
                            RemoveHandler Cls_HelpList(int).Event_HelpListResult, AddressOf HelpListResultEvent
                            Cls_HelpList(int).Dispose()
                            Cls_HelpList(int) = Nothing
                        End If
                    Next
                    Cls_HelpList = Nothing
                End If
            ElseIf BlnVal_Set = True Then
                Dim intLen As Integer
                ' intLen is an upper array bound, not a count. The value 3 allows up to four list
                ' forms, and it is capped at UseTableName.Count - 1 so that every index has a
                ' table name. For example, with three table names the cap is 2, which gives slots
                ' 0 to 2.
                intLen = 3
                ''発生させる一覧数
                If intLen > ClsPub_DataFile.UseTableName.Count - 1 Then
                    intLen = ClsPub_DataFile.UseTableName.Count - 1
                End If
                ReDim Cls_HelpList(intLen)
                Dim tblWork As NSDSystemTable.TableNo
                ' The array index doubles as the table number. Slots for the server and client
                ' tables are skipped and stay Nothing, which is why the teardown loop checks each
                ' element.
                For tblWork = 0 To CType(Cls_HelpList.Length - 1, NSDSystemTable.TableNo)
                    Select Case tblWork
                        Case NSDSystemTable.TableNo.Tbl_ServerKanri
                            Continue For
                        Case NSDSystemTable.TableNo.Tbl_ClientKanri
                            Continue For
                    End Select

                    Cls_HelpList(tblWork) = New SFrm_HelpList
                    With Cls_HelpList(tblWork)
                        ' The title is the table's name with "台帳" removed and "一覧" appended.
                        .Title = ClsPub_DataFile.UseTableName(tblWork).ToString.Replace("台帳", "") & _
                                        "一覧"
                        .FileInfo = ClsPub_DataFile.GetFileInfo(ClsPub_DataFile.UseTableName(tblWork).Name)
                        ' Search info 0, single selection and no use-kind filter; single selection
                        ' matches HelpListResultEvent, which reads only the first search key.
                        .SearchInfoNo = 0
                        .MultiSelect = False
                        .UseKind = False
                        .FontSizeRate = SngCls_FontRate
                        Select Case tblWork
                            ' Only the message info table gets the OK/stop style; every other
                            ' table keeps the list form's default.
                            Case NSDSystemTable.TableNo.Tbl_MessageInfo
                                .UsedKindStyle = SFrm_HelpList.NSD_HELP_USEDKIND_STYLE.STYLE_OK_STOP
                            Case Else
                        End Select
                        .UsedDispName_Title = "状態"
                        Dim str As String
                        str = Nothing
                        ' str receives the display name for each use kind in turn. The same
                        ' variable is reused, so the OK text must be stored before the second call
                        ' overwrites it with the stop text.
                        ClsPub_Table.SetUsedDispName(False, NSDDataFile.NSD_DATA_USE_KIND.USE_OK, str)
                        .UsedDispName_Ok = str
                        ClsPub_Table.SetUsedDispName(False, NSDDataFile.NSD_DATA_USE_KIND.USE_STOP, str)
                        .UsedDispName_STOP = str

                        ' This subscription is the one that the False branch removes before
                        ' disposing the form.
                        AddHandler .Event_HelpListResult, AddressOf HelpListResultEvent
                    End With
                Next
            Else
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' ヘルプリスト結果反映
    ''' </summary>
    Private Sub HelpListResultEvent(ByVal sender As Object, ByVal e As SFrm_HelpList.NSD_HELPLIST_RESULT_STYLE)
        ' On OK, reads the picked record from the sending list form, together with the calling
        ' text box's index, style and parent control info, and passes them all to
        ' Cls_InputCommon.SetData_AnyCtrl. Cancel does nothing except the final clearing of
        ' Caller.
        Try
            Select Case e
                Case SFrm_HelpList.NSD_HELPLIST_RESULT_STYLE.Style_OK
                    Dim tbl As NSDSystemTable.TableNo = NSDSystemTable.TableNo.Tbl_ServerKanri
                    Dim int_Style As Integer = 0
                    Dim int64 As Int64 = 0
                    Dim int_Index As Integer = 0

                    With CType(sender, SFrm_HelpList)
                        tbl = .TableNo
                        Cls_InputCommon.MainTableNo = tbl
                        ' A linked source table, when it is not -1, replaces the main table
                        ' number. The table passed to SetData_AnyCtrl stays the list's own table.
                        If .LinkSourceTableNo <> -1 Then
                            Cls_InputCommon.MainTableNo = .LinkSourceTableNo
                        End If
                        ' Only the first search key is read, which matches the single selection
                        ' set up in SetHelpList.
                        int64 = .SearchKeyList(0).Int64_RecodeNo
                        int_Index = CType(.Caller, NSDTextBox).IndexNo
                        int_Style = CType(.Caller, NSDTextBox).StyleNo
                        ' A style of -1 is turned into 0 before it is passed on.
                        If int_Style = -1 Then int_Style = 0
                        ' OneCtrlInfo is set before SetData_AnyCtrl is called, so the data lands
                        ' in the control group that owns the calling text box.
                        Cls_InputCommon.OneCtrlInfo = CType(CType(.Caller, NSDTextBox).ParentInfo, NSD_OneTableCtrlInfo)
                    End With
                    Cls_InputCommon.SetData_AnyCtrl(int64, tbl, int_Style, int_Index, -1, Nothing)
                Case SFrm_HelpList.NSD_HELPLIST_RESULT_STYLE.Style_Cancel
            End Select
            ' Caller is cleared after both OK and cancel, so the list form stops referring to the
            ' text box until its next use.
            CType(sender, SFrm_HelpList).Caller = Nothing
        Catch ex As Exception
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' タブコントロールの初期設定
    ''' </summary>
    Private Sub SetTabInitInfo(ByRef CtrlRef_Tab As System.Windows.Forms.TabControl)
        ' Puts an NSD_PG_TagItemSize in the tab control's Tag and sizes its Bounds and SetBound
        ' arrays to the tab count. TabControl_DrawItem indexes both arrays by e.Index, so this
        ' must run first. ReDim Preserve keeps bounds already recorded, and zero tab pages gives
        ' bound -1, which means empty arrays.
        Try
            If CtrlRef_Tab.Tag Is Nothing Then CtrlRef_Tab.Tag = New NSD_PG_TagItemSize
            Dim ClsItem As NSD_PG_TagItemSize
            ClsItem = CType(CtrlRef_Tab.Tag, NSD_PG_TagItemSize)
            With ClsItem
                ReDim Preserve .Bounds(CtrlRef_Tab.TabPages.Count - 1)
                ReDim Preserve .SetBound(CtrlRef_Tab.TabPages.Count - 1)
            End With
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' タブコントロールのタブの部分のフォント適用
    ''' </summary>
    Private Sub TabControl_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' The parent-colour brush is built by GetTabParentBackColor, and the Finally block
        ' disposes it whatever path the drawing takes.
        Dim BrushBack As System.Drawing.SolidBrush = Nothing
        Try
            Dim ObjRef_TabControlItem As System.Windows.Forms.TabControl
            ObjRef_TabControlItem = CType(sender, System.Windows.Forms.TabControl)
            Dim StrLocal = ObjRef_TabControlItem.TabPages(e.Index).Text
            BrushBack = GetTabParentBackColor(ObjRef_TabControlItem.Parent)
            ' The frame thickness defaults to 2 until the measured value is stored in
            ' Int_TabWakuWidth, where -1 means not yet measured.
            Dim int_TabWakuHgt As Integer = 2
            Dim ClsItem As NSD_PG_TagItemSize

            If ObjRef_TabControlItem.Tag IsNot Nothing Then
                ClsItem = CType(ObjRef_TabControlItem.Tag, NSD_PG_TagItemSize)
                With ClsItem
                    If .Int_TabWakuWidth <> -1 Then
                        int_TabWakuHgt = .Int_TabWakuWidth
                    End If

                    ' Each tab's bounds are stored the first time that tab is drawn. Once every
                    ' tab has been seen, the frame width and the empty strip to the right of the
                    ' last tab are worked out once and reused.
                    If .Bln_SetOk = False Then
                        If .SetBound(e.Index) = False Then
                            .Bounds(e.Index) = e.Bounds
                            .SetBound(e.Index) = True
                        End If

                        Dim bln_SetOk As Boolean = True
                        Dim int As Integer
                        ' 99999 is a starting value larger than any tab height, so the first
                        ' recorded height replaces it.
                        Dim int_MinHgt As Integer = 99999
                        For int = 0 To .SetBound.Length - 1
                            If .SetBound(int) = False Then
                                bln_SetOk = False
                                Exit For
                            Else
                                If int_MinHgt > .Bounds(int).Height Then int_MinHgt = .Bounds(int).Height
                            End If
                        Next
                        If bln_SetOk = True Then
                            Dim int_EndCount As Integer = .Bounds.Length - 1
                            ' Frame width is ItemSize.Height minus the shortest tab height. For
                            ' example, an ItemSize height of 24 and a shortest tab of 20 gives 4.
                            .Int_TabWakuWidth = ObjRef_TabControlItem.ItemSize.Height - int_MinHgt
                            ' The strip starts just past the last tab plus the frame. For example,
                            ' X 150, width 60 and frame 2 give 212; in a control 400 wide the
                            ' strip is then 188 wide.
                            .Int_AfterSpaceX = .Bounds(int_EndCount).X + .Bounds(int_EndCount).Width + int_TabWakuHgt
                            .Int_AfterSpaceWidth = ObjRef_TabControlItem.Width - .Int_AfterSpaceX
                            .Bln_SetOk = True
                        End If
                    End If

                    ' The strip beside the tabs is painted with the parent's colour on every draw,
                    ' so it blends with the surroundings and does not show the tab control's own
                    ' background.
                    If .Bln_SetOk = True Then
                        Const int_TopSpace = 0
                        Dim Rect_Wk As Rectangle
                        Rect_Wk = New Rectangle(.Int_AfterSpaceX, int_TopSpace, .Int_AfterSpaceWidth, ObjRef_TabControlItem.ItemSize.Height + 1)     '上部はすこし余裕を持って（＋１）ぬりつぶし
                        e.Graphics.FillRectangle(BrushBack, Rect_Wk)
                    End If

                End With
            End If

            Dim SizeFont As Size = ObjRef_TabControlItem.ItemSize
            Using ForeBrush As New System.Drawing.SolidBrush(Color.Black)
                ' Each tab face is filled with its own page's BackColor before the text is drawn
                ' on it.
                Using BackBrush As New System.Drawing.SolidBrush(ObjRef_TabControlItem.TabPages(e.Index).BackColor)
                    Using Sf As New StringFormat
                        Sf.Alignment = StringAlignment.Center
                        Sf.LineAlignment = StringAlignment.Center
                        ''表示範囲の塗りつぶし
                        e.Graphics.FillRectangle(BackBrush, e.Bounds)

                        ' The top bar is drawn only on the selected tab, and only while focus is
                        ' on the tab control or inside it.
                        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                            If IsActiveOk(Me.ActiveControl, sender) = True Then
                                Dim int_HiBi As Integer = 3
                                Dim rect As Rectangle = New Rectangle(e.Bounds.X, e.Bounds.Y + int_HiBi, e.Bounds.Size.Width, e.Bounds.Size.Height - int_HiBi)

                                Dim BackBrush_Header As System.Drawing.SolidBrush = Nothing
                                Dim rectHeader As Rectangle
                                Try
                                    ' The bar is 3 pixels high across the top of the tab, in the
                                    ' title colour.
                                    rectHeader = New Rectangle(e.Bounds.Location.X, e.Bounds.Location.Y, e.Bounds.Size.Width, int_HiBi)
                                    BackBrush_Header = New System.Drawing.SolidBrush(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor)
                                    e.Graphics.FillRectangle(BackBrush_Header, rectHeader)

                                Catch ex As Exception
                                Finally
                                    If BackBrush_Header IsNot Nothing Then
                                        BackBrush_Header.Dispose()
                                        BackBrush_Header = Nothing
                                    End If
                                End Try


                            End If
                        End If

                        ''文字列の描画
                        e.Graphics.DrawString(StrLocal, e.Font, ForeBrush, e.Bounds, Sf)


                    End Using
                End Using
            End Using

            ' When a tab does not start at Y 0, the gap above it is filled with the parent colour,
            ' widened by the frame on each side. If that would start left of 0, it is clipped: X 1
            ' with frame 2 gives -1, so the width shrinks by 1 and X becomes 0.
            If e.Bounds.Y <> 0 Then
                Dim int_ViewWid As Integer
                Dim int_ViewX_Ptr As Integer

                int_ViewX_Ptr = e.Bounds.X - int_TabWakuHgt
                int_ViewWid = e.Bounds.Width + (int_TabWakuHgt * 2)

                If int_ViewX_Ptr < 0 Then
                    int_ViewWid = int_ViewWid + int_ViewX_Ptr
                    int_ViewX_Ptr = 0
                End If
                Dim rect As Rectangle = New Rectangle(int_ViewX_Ptr, 0, int_ViewWid, e.Bounds.Y + int_TabWakuHgt)
                e.Graphics.FillRectangle(BrushBack, rect)

            End If
            ' When the first tab starts right of 0, the gap at the left edge is filled as well.
            If e.Index = 0 Then
                If e.Bounds.X <> 0 Then
                    Dim rect As Rectangle = New Rectangle(0, 0, e.Bounds.X, e.Bounds.Height + int_TabWakuHgt + 1)
                    e.Graphics.FillRectangle(BrushBack, rect)
                End If
            End If
        Catch ex As Exception
        Finally
            If BrushBack IsNot Nothing Then BrushBack.Dispose()
            BrushBack = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Walks up the parent chain from the active control and returns True when it reaches the tab
    ''' control. A Nothing control fails on .Parent, the exception is caught, and the result stays
    ''' False.
    ''' </summary>
    Private Function IsActiveOk(ByVal ObjVal_Ctrl As System.Windows.Forms.Control, ByVal CtrlVal_Tab As System.Windows.Forms.Control) As Boolean
        Dim blnRet As Boolean = False
        Try
            If ObjVal_Ctrl Is CtrlVal_Tab Then
                blnRet = True
                Exit Try
            End If

            If ObjVal_Ctrl.Parent IsNot Nothing Then
                blnRet = IsActiveOk(ObjVal_Ctrl.Parent, CtrlVal_Tab)
            End If

        Catch ex As Exception
        End Try

        Return blnRet
    End Function

    ''' <summary>
    ''' The argument passed in is already the tab control's parent. A group box supplies its
    ''' GBBackColor; otherwise BackColor is read late-bound from that object's own parent, or from
    ''' the object itself when it has no parent. The caller owns and disposes the returned brush.
    ''' </summary>
    Private Function GetTabParentBackColor(ByVal ObjVal_Object As Object) As System.Drawing.SolidBrush
        Dim NoColor As Color
        Dim brushRet As System.Drawing.SolidBrush = Nothing
        Try
            If ObjVal_Object IsNot Nothing AndAlso TypeOf (ObjVal_Object) Is NSDCtrl.NSDGroupBox Then
                brushRet = New System.Drawing.SolidBrush(CType(ObjVal_Object, NSDCtrl.NSDGroupBox).GBBackColor)
                Exit Try
            End If

            If ObjVal_Object.Parent Is Nothing Then
                brushRet = New System.Drawing.SolidBrush(If(ObjVal_Object.BackColor, NoColor))
            Else
                brushRet = New System.Drawing.SolidBrush(If(ObjVal_Object.Parent.BackColor, NoColor))
            End If

        Catch ex As Exception
        End Try

        Return brushRet
    End Function
#End Region


#Region " ベース画面機能"

#Region "ヘルプリストボタン"
    ''' <summary>
    ''' After the address dialog closes with OK and a selection, appends each selected entry to the
    ''' sender address text unless that address is already there. Addresses are compared in upper
    ''' case, so the check ignores letter case.
    ''' </summary>
    Private Sub Btn_SenderAddress_Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_SenderAddress_Help.Click
        Try
            With Cls_EmailAddress
                .MyParentForm = Me
                If .ShowDialog = Windows.Forms.DialogResult.OK _
                    AndAlso .EM_LV.SelectedItems IsNot Nothing _
                    AndAlso .EM_LV.SelectedItems.Count <> 0 Then

                    Dim strAdd As String = Txt_SenderAddress.Text
                    ' Surrounding whitespace is removed before the existing text is checked for
                    ' the ';' separator.
                    If Not NSDIsNullOrEmpty(strAdd) Then strAdd = strAdd.Trim

                    Dim strDiv As String = Nothing
                    ' strDiv receives the existing text as processed by CheckAndCutLastString with
                    ' the ';' separator, and it becomes the base the loop below appends to.
                    CheckAndCutLastString(strAdd, ";", strDiv)

                    Dim strAddArr() As String = Nothing
                    Dim strNameArr() As String = Nothing

                    If NSDIsNullOrEmpty(strDiv) = False Then
                        ' NSDSmtp splits the existing list into parallel address and name arrays.
                        ' The addresses are upper-cased for the duplicate check.
                        Using cls_Smtp As New NSDSmtp
                            cls_Smtp.GetDivisionAddress(strDiv, strAddArr, strNameArr)
                        End Using
                        If strAddArr IsNot Nothing Then
                            Dim int As Integer
                            For int = 0 To strAddArr.Length - 1
                                If String.IsNullOrEmpty(strAddArr(int)) Then
                                Else
                                    strAddArr(int) = strAddArr(int).ToUpper
                                End If
                            Next
                        End If
                    End If


                    strAdd = strDiv
                    Dim i As Integer
                    For i = 0 To .EM_LV.SelectedItems.Count - 1
                        Dim table As NSDSystemTable.NSDSTbl_MailAddress
                        table = CType(.EM_LV.SelectedItems(i).Tag, NSDSystemTable.NSDSTbl_MailAddress)
                        Dim AddStr As String
                        AddStr = table.Str_EAddress
                        If String.IsNullOrEmpty(AddStr) Then Continue For
                        AddStr = AddStr.ToUpper
                        Dim bln_Disp As Boolean = True
                        ' A selection is left out when its upper-cased address equals an
                        ' upper-cased entry of strAddArr.
                        If strAddArr IsNot Nothing Then
                            Dim int_Get As Integer
                            For int_Get = 0 To strAddArr.Length - 1
                                If String.IsNullOrEmpty(strAddArr(int_Get)) Then
                                ElseIf strAddArr(int_Get) = AddStr Then
                                    bln_Disp = False
                                    Exit For
                                End If
                            Next
                        End If
                        If bln_Disp = False Then Continue For

                        ' A ';' is added only when there is existing text. Each new entry is
                        ' written as the name followed by the address in angle brackets.
                        If String.IsNullOrEmpty(strAdd) = False Then strAdd &= ";"
                        strAdd &= table.Str_Name & " <" & table.Str_EAddress & ">"
                    Next

                    Txt_SenderAddress.Text = strAdd

                    ' The address box's lost-focus processing is run directly, because the text
                    ' was set in code; focus then moves to the subject box.
                    TextBox_LostFocus_Sub(Cls_Address_TextBox)
                    If Cls_Subject_TextBox IsNot Nothing Then
                        Cls_Subject_TextBox.SetTextBox.Focus()
                    End If
                Else
                End If
            End With
        Catch ex As Exception
        Finally
            ' Refresh is in Finally, so the form repaints after the dialog closes, whether OK was
            ' chosen or not.
            Me.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' Builds the path from the system data folder, the mail info folder and "EAddress.NSD", adding
    ''' a directory separator after each folder part.
    ''' </summary>
    Private Function GetEMailFileName() As String
        Dim strFileName As String = Nothing
        Try
            Using cls_File As New NSDFile
                strFileName = ClsPub_PgInfo.Str_SystemDataFolder
                strFileName = cls_File.AddLastDirectorySeparatorChar(strFileName)
                strFileName &= GetSystemInfoFolder(NSD_SystemInfoFolder_No.Info_Mail)
                strFileName = cls_File.AddLastDirectorySeparatorChar(strFileName)
                strFileName &= "EAddress.NSD"
            End Using
        Catch ex As Exception
        End Try
        Return strFileName
    End Function
#End Region


#End Region

    ''' <summary>
    ''' 引数インデックスのチェック・チェックボックス状態更新
    ''' </summary>
    Private Sub Enabled_CheckBoxRefresh(ByVal IntVal_Index As NSD_PG_CtrlTableInfo)
        ' Does nothing when Cls_MainCtrlInfo is missing. Otherwise it takes the table control info
        ' at the given enum index and runs Enabled_CheckedChanged on each check box entry that has
        ' a check box control attached.
        Dim Cls_OneTableInfo As NSD_OneTableCtrlInfo
        Try
            If Cls_MainCtrlInfo Is Nothing Then Exit Sub
            Cls_OneTableInfo = Cls_MainCtrlInfo.Cls_OneTableInfo(CType(IntVal_Index, Integer))

            With Cls_OneTableInfo
                If .Cls_CheckBox IsNot Nothing Then
                    Dim int_Cnt As Integer
                    For int_Cnt = 0 To .Cls_CheckBox.Length - 1
                        If .Cls_CheckBox(int_Cnt) IsNot Nothing Then
                            If .Cls_CheckBox(int_Cnt).SetCheckBox Is Nothing Then
                                Continue For
                            End If
                            .Cls_CheckBox(int_Cnt).Enabled_CheckedChanged()
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
        End Try

    End Sub


#Region "Fキー時の座標移動・画面呼び出し設定用サブ"
    ''' <summary>
    ''' Adds the key to the text box's FKeyInfo enabled list, creating the info object and the list
    ''' on first use. Keys are not checked for duplicates, so adding the same key twice lists it
    ''' twice.
    ''' </summary>
    Private Sub SetFKey(ByRef ClsRef_TextBox As NSDTextBox, _
                        ByVal IntVal_Keys As System.Windows.Forms.Keys)
        Dim ClsFKeyEnabled As NSD_ControlFKeyInfo.NSD_ControlFKeyInfo_EnabledInfo
        Try
            ClsFKeyEnabled = Nothing
            If ClsRef_TextBox.FKeyInfo Is Nothing Then
                ClsFKeyEnabled = New NSD_ControlFKeyInfo.NSD_ControlFKeyInfo_EnabledInfo
            Else
                ClsFKeyEnabled = CType(ClsRef_TextBox.FKeyInfo, NSD_ControlFKeyInfo.NSD_ControlFKeyInfo_EnabledInfo)
            End If

            With ClsFKeyEnabled
                If .Cls_Enabled_True_List Is Nothing Then
                    .Cls_Enabled_True_List = New ArrayList
                End If
                .Cls_Enabled_True_List.Add(IntVal_Keys)
            End With

            ' Only a newly created info object is attached to the text box here.
            If ClsRef_TextBox.FKeyInfo Is Nothing Then
                ClsRef_TextBox.FKeyInfo = ClsFKeyEnabled
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "次の送信日を求める"
    ''' <summary>
    ''' The order matters: every control is copied into its buffer, the next send day is computed
    ''' from the first buffer, and then every buffer is copied back into the controls.
    ''' Int_CtrlTableInfoList is read in step with Obj_ClsData, one entry per buffer.
    ''' </summary>
    Private Sub SetNextSenderDay()
        Dim int_Cls As Integer

        Try
            If Cls_CheckDataReadWriteInfo IsNot Nothing Then
                With Cls_CheckDataReadWriteInfo
                    For int_Cls = 0 To .Obj_ClsData.Length - 1
                        SetAnyCtrlToDataBuffer(NSD_PG_SetCtrlBuffStyle.CtrlToBuffer, .Int_CtrlTableInfoList(int_Cls), 0, .Obj_ClsData(int_Cls), True)
                    Next

                    Using Cls_Main As New NSD_PG_Main
                        Cls_Main.SetNextSenderDay(.Obj_ClsData(0))
                    End Using

                    For int_Cls = 0 To .Obj_ClsData.Length - 1
                        SetAnyCtrlToDataBuffer(NSD_PG_SetCtrlBuffStyle.BufferToCtrl, .Int_CtrlTableInfoList(int_Cls), 0, .Obj_ClsData(int_Cls), False)
                    Next

                End With
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "キー設定のタイマー"
    Private Sub Timer_AutoSearchKeyRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer_AutoSearchKeyRefresh.Tick
        Try
            ' The timer is stopped first, so it fires once per enabling and does not tick again
            ' while the modal dialog is open.
            CType(sender, System.Windows.Forms.Timer).Enabled = False
            Using D As New Dialog_KeyRefresh
                With D
                    .AutoRefresh = True
                    .AutoRefreshFileInfo = Cls_FileInfo
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
        End Try

    End Sub
#End Region


#Region " 線色ボタンの制御（フォーカス） "
    '----GotFocus---
    Private Sub Btn_LineColor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_LineColor.GotFocus
        Try
            ' While the button has focus, its label takes the title colour and the status bar
            ' shows a line saying the colour is being set.
            Lbl_ListColor.ForeColor = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_SystemColorInfo.Color_TitleForColor
            Me.StatusStrip1.Items(0).Text = "色を設定します。"
        Catch ex As Exception
        End Try
    End Sub

    '----LostFocus---
    Private Sub Btn_LineColor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_LineColor.LostFocus
        Try
            ' Restores the label's normal black text once focus leaves the button.
            Cls_ControlInfo.SetForeColorBlack(Lbl_ListColor)
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
