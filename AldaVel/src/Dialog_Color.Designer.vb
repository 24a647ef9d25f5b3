<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog_Color
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Lbl_InputTextBackColor = New System.Windows.Forms.Label()
        Me.Cmb_InputTextBackColor = New System.Windows.Forms.ComboBox()
        Me.Lbl_TextForColor = New System.Windows.Forms.Label()
        Me.Cmb_TextForColor = New System.Windows.Forms.ComboBox()
        Me.Lbl_TitleForColor = New System.Windows.Forms.Label()
        Me.Cmb_TitleForColor = New System.Windows.Forms.ComboBox()
        Me.Lbl_ChangeBackColor = New System.Windows.Forms.Label()
        Me.Cmb_ChangeBackColor = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(174, 128)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "キャンセル"
        '
        'Lbl_InputTextBackColor
        '
        Me.Lbl_InputTextBackColor.AutoSize = True
        Me.Lbl_InputTextBackColor.Location = New System.Drawing.Point(12, 19)
        Me.Lbl_InputTextBackColor.Name = "Lbl_InputTextBackColor"
        Me.Lbl_InputTextBackColor.Size = New System.Drawing.Size(140, 12)
        Me.Lbl_InputTextBackColor.TabIndex = 0
        Me.Lbl_InputTextBackColor.Text = "入力中の背景色(&I)："
        '
        'Cmb_InputTextBackColor
        '
        Me.Cmb_InputTextBackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_InputTextBackColor.FormattingEnabled = True
        Me.Cmb_InputTextBackColor.Location = New System.Drawing.Point(163, 15)
        Me.Cmb_InputTextBackColor.Name = "Cmb_InputTextBackColor"
        Me.Cmb_InputTextBackColor.Size = New System.Drawing.Size(157, 20)
        Me.Cmb_InputTextBackColor.TabIndex = 1
        '
        'Lbl_TextForColor
        '
        Me.Lbl_TextForColor.AutoSize = True
        Me.Lbl_TextForColor.Location = New System.Drawing.Point(12, 47)
        Me.Lbl_TextForColor.Name = "Lbl_TextForColor"
        Me.Lbl_TextForColor.Size = New System.Drawing.Size(140, 12)
        Me.Lbl_TextForColor.TabIndex = 2
        Me.Lbl_TextForColor.Text = "入力文字の色(&T)："
        '
        'Cmb_TextForColor
        '
        Me.Cmb_TextForColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_TextForColor.FormattingEnabled = True
        Me.Cmb_TextForColor.Location = New System.Drawing.Point(163, 43)
        Me.Cmb_TextForColor.Name = "Cmb_TextForColor"
        Me.Cmb_TextForColor.Size = New System.Drawing.Size(157, 20)
        Me.Cmb_TextForColor.TabIndex = 3
        '
        'Lbl_TitleForColor
        '
        Me.Lbl_TitleForColor.AutoSize = True
        Me.Lbl_TitleForColor.Location = New System.Drawing.Point(12, 75)
        Me.Lbl_TitleForColor.Name = "Lbl_TitleForColor"
        Me.Lbl_TitleForColor.Size = New System.Drawing.Size(140, 12)
        Me.Lbl_TitleForColor.TabIndex = 4
        Me.Lbl_TitleForColor.Text = "入力中の項目名の色(&N)："
        '
        'Cmb_TitleForColor
        '
        Me.Cmb_TitleForColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_TitleForColor.FormattingEnabled = True
        Me.Cmb_TitleForColor.Location = New System.Drawing.Point(163, 71)
        Me.Cmb_TitleForColor.Name = "Cmb_TitleForColor"
        Me.Cmb_TitleForColor.Size = New System.Drawing.Size(157, 20)
        Me.Cmb_TitleForColor.TabIndex = 5
        '
        'Lbl_ChangeBackColor
        '
        Me.Lbl_ChangeBackColor.AutoSize = True
        Me.Lbl_ChangeBackColor.Location = New System.Drawing.Point(12, 103)
        Me.Lbl_ChangeBackColor.Name = "Lbl_ChangeBackColor"
        Me.Lbl_ChangeBackColor.Size = New System.Drawing.Size(140, 12)
        Me.Lbl_ChangeBackColor.TabIndex = 6
        Me.Lbl_ChangeBackColor.Text = "変更項目の背景色(&H)："
        '
        'Cmb_ChangeBackColor
        '
        Me.Cmb_ChangeBackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_ChangeBackColor.FormattingEnabled = True
        Me.Cmb_ChangeBackColor.Location = New System.Drawing.Point(163, 99)
        Me.Cmb_ChangeBackColor.Name = "Cmb_ChangeBackColor"
        Me.Cmb_ChangeBackColor.Size = New System.Drawing.Size(157, 20)
        Me.Cmb_ChangeBackColor.TabIndex = 7
        '
        'Dialog_Color
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(332, 167)
        Me.Controls.Add(Me.Lbl_InputTextBackColor)
        Me.Controls.Add(Me.Cmb_InputTextBackColor)
        Me.Controls.Add(Me.Lbl_TextForColor)
        Me.Controls.Add(Me.Cmb_TextForColor)
        Me.Controls.Add(Me.Lbl_TitleForColor)
        Me.Controls.Add(Me.Cmb_TitleForColor)
        Me.Controls.Add(Me.Lbl_ChangeBackColor)
        Me.Controls.Add(Me.Cmb_ChangeBackColor)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog_Color"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "色の設定"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Lbl_InputTextBackColor As System.Windows.Forms.Label
    Friend WithEvents Cmb_InputTextBackColor As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_TextForColor As System.Windows.Forms.Label
    Friend WithEvents Cmb_TextForColor As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_TitleForColor As System.Windows.Forms.Label
    Friend WithEvents Cmb_TitleForColor As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_ChangeBackColor As System.Windows.Forms.Label
    Friend WithEvents Cmb_ChangeBackColor As System.Windows.Forms.ComboBox

End Class
