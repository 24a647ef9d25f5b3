Imports System.Reflection

''' <summary>画面の土台：機能キーパネル、Enterでの項目移動</summary>
Public Class ClassHelperTests

    ''' <summary>キー処理を記録するフォーム（SFrm_MessageMainと同じくProcessCmdKeyで機能キーを受ける）</summary>
    Private Class KeyForm
        Inherits Form
        ''' <summary>
        ''' The field is named Keys, so inside this class the bare name means the list, and the enum
        ''' has to be written out in full, as ProcessCmdKey does below.
        ''' </summary>
        Public Keys As New List(Of Keys)
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            ' Only F2 and F10 are recorded and reported as handled by returning True, while other
            ' keys go to the base handling, so the list shows which function keys reached the
            ' form.
            If keyData = System.Windows.Forms.Keys.F2 OrElse keyData = System.Windows.Forms.Keys.F10 Then
                Keys.Add(keyData)
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class

    ''' <summary>
    ''' Calls a protected member of Control, such as OnClick or OnKeyDown, through reflection, so a
    ''' test can run a control's own handling without real input; a name Control does not declare
    ''' leaves GetMethod with Nothing and the call fails.
    ''' </summary>
    Private Shared Sub RaiseProtected(ByVal Ctrl As Control, ByVal StrMethod As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(StrMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Ctrl, New Object() {e})
    End Sub

    <Fact>
    Public Sub FKeyPanel_EnabledStatePerKey_AndClickReachesFormKeyHandling()
        Using Frm As New KeyForm, Pnl As New Panel With {.Size = New Size(548, 38)}, Txt As New TextBox
            Frm.Controls.Add(Pnl)
            Frm.Controls.Add(Txt)
            ' The form is shown and the text box focused first, because the click check below
            ' needs a focused control on a visible form.
            Frm.Show()
            Txt.Focus()
            Dim KeysPreviewed As New List(Of Keys)
            AddHandler Txt.PreviewKeyDown, Sub(s, e) KeysPreviewed.Add(e.KeyData)
            Using Info As New NSDClass.NSD_ControlFKeyInfo
                Info.ParentForm = Frm
                Info.KeyPanel = Pnl
                Info.SetKeyInfo(Keys.F1, "支援")
                Info.SetKeyInfo(Keys.F2, "新規")
                Info.SetKeyInfo(Keys.F10, "終了")
                Info.SetKeyPanel()
                ' Set after SetKeyPanel, once the buttons exist, and the asserts show the F1
                ' button disabled by it.
                Info.SetEnabled(Keys.F1) = False

                ' One button per registered key in registration order: index 0 is F1, index 1 is
                ' F2, and each caption is the name, a line break and the key in brackets.
                Assert.Equal(3, Pnl.Controls.Count)
                Dim BtnHelp As Control = Pnl.Controls(0), BtnNew As Control = Pnl.Controls(1)
                Assert.Equal("新規" & vbCrLf & "[F2]", BtnNew.Text)
                Assert.False(Info(Keys.F1))
                Assert.False(BtnHelp.Enabled)
                Assert.True(Info.Item(Keys.F2))
                Assert.False(Info(Keys.F5))   ' not registered

                ' A click goes to the focused control first, then to the form, and leaves focus where it was.
                RaiseProtected(BtnNew, "OnClick", EventArgs.Empty)
                Assert.Equal({Keys.F2}, Frm.Keys.ToArray())
                Assert.Equal({Keys.F2}, KeysPreviewed.ToArray())
                ' The button cannot take focus, which is how focus stays on the text box after the
                ' click.
                Assert.False(BtnNew.CanSelect)
                ' A disabled key does nothing.
                Info(Keys.F2) = False
                RaiseProtected(BtnNew, "OnClick", EventArgs.Empty)
                Assert.Equal({Keys.F2}, Frm.Keys.ToArray())

                ' A text box's own keys are enabled while it has focus and put back when it is left.
                Using ClsText As New NSDTextBox
                    ClsText.FKeyInfo = New NSDClass.NSD_ControlFKeyInfo.NSD_ControlFKeyInfo_EnabledInfo With {.Cls_Enabled_True_List = New ArrayList From {Keys.F1}}
                    ' The last argument True enables the box's own keys as it is entered; False
                    ' below puts the panel back, so F1 is disabled again as set earlier.
                    Info.SetKeyEnabled(ClsText, True, True)
                    Assert.True(Info(Keys.F1))
                    Assert.True(BtnHelp.Enabled)
                    Info.SetKeyEnabled(ClsText, True, False)
                    Assert.False(Info(Keys.F1))
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ControlMove_EnterMovesToNextShownControl_ShiftEnterBack_UpLeavesMultilineFromFirstLine()
        Using Frm As New Form
            ' T2 is hidden, so moves have to skip it.
            Dim T1 As New TextBox, T2 As New TextBox With {.Visible = False}, T3 As New TextBox With {.Multiline = True}
            Frm.Controls.AddRange({T1, T2, T3})
            Frm.Show()
            Dim Move As New NSDControlMove.NSD_C_MoveInfo With {.MultilineMoveUpDown = True}
            Dim IntNo As Integer = 0
            ' Indices come out as 2 - IntNo: T3 gets 2, T2 gets 1, T1 gets 0, so movement follows
            ' the index, not the order of AddControl.
            For Each T As TextBox In {T3, T2, T1}   ' registered out of order; moved by index
                Move.AddControl(New NSDControlMove.NSD_CM_ItemInfo(T, NSDControlMove.NSD_CM_Ctrl_Style.Style_TextBox, 2 - IntNo, True, False, Nothing))
                IntNo += 1
            Next
            Move.SetSkipList()
            T1.Focus()
            Assert.Same(T1, Frm.ActiveControl)

            ' Enter from T1 (index 0) passes hidden T2 (index 1) and lands on T3 (index 2).
            RaiseProtected(T1, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Same(T3, Frm.ActiveControl)
            RaiseProtected(T3, "OnKeyDown", New KeyEventArgs(Keys.Enter Or Keys.Shift))
            Assert.Same(T1, Frm.ActiveControl)
            ' ↑ leaves a multi-line box only from its first line.
            T3.Focus()
            T3.Text = "1行目" & vbCrLf & "2行目"
            T3.SelectionStart = T3.TextLength
            RaiseProtected(T3, "OnKeyDown", New KeyEventArgs(Keys.Up))
            Assert.Same(T3, Frm.ActiveControl)
            ' Position 1 lies inside the first line, so Up now leaves the box and, skipping T2,
            ' reaches T1.
            T3.SelectionStart = 1
            RaiseProtected(T3, "OnKeyDown", New KeyEventArgs(Keys.Up))
            Assert.Same(T1, Frm.ActiveControl)
        End Using
    End Sub
End Class
