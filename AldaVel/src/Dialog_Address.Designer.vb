<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog_Address
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.LV_Address = New NSDCtrl.NSDListView
        Me.P_Edit = New System.Windows.Forms.Panel
        Me.Btn_Down = New System.Windows.Forms.Button
        Me.Btn_Up = New System.Windows.Forms.Button
        Me.Btn_Delete = New System.Windows.Forms.Button
        Me.Btn_Edit = New System.Windows.Forms.Button
        Me.Btn_Add = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        Me.P_Edit.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(407, 314)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "選択"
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
        'LV_Address
        '
        Me.LV_Address.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LV_Address.ColumnClickSort = False
        Me.LV_Address.DBuffered = False
        Me.LV_Address.FullRowSelect = True
        Me.LV_Address.GridLines = True
        Me.LV_Address.HideSelection = False
        Me.LV_Address.Location = New System.Drawing.Point(17, 12)
        Me.LV_Address.Name = "LV_Address"
        Me.LV_Address.SetAutoColumnsNo = 0
        Me.LV_Address.SetAutoNo = False
        Me.LV_Address.Size = New System.Drawing.Size(533, 296)
        Me.LV_Address.StartNo = 1
        Me.LV_Address.TabIndex = 23
        Me.LV_Address.UseCompatibleStateImageBehavior = False
        Me.LV_Address.View = System.Windows.Forms.View.Details
        '
        'P_Edit
        '
        Me.P_Edit.Controls.Add(Me.Btn_Down)
        Me.P_Edit.Controls.Add(Me.Btn_Up)
        Me.P_Edit.Controls.Add(Me.Btn_Delete)
        Me.P_Edit.Controls.Add(Me.Btn_Edit)
        Me.P_Edit.Controls.Add(Me.Btn_Add)
        Me.P_Edit.Location = New System.Drawing.Point(17, 315)
        Me.P_Edit.Name = "P_Edit"
        Me.P_Edit.Size = New System.Drawing.Size(316, 25)
        Me.P_Edit.TabIndex = 24
        '
        'Btn_Down
        '
        Me.Btn_Down.Enabled = False
        Me.Btn_Down.Location = New System.Drawing.Point(224, 3)
        Me.Btn_Down.Name = "Btn_Down"
        Me.Btn_Down.Size = New System.Drawing.Size(23, 20)
        Me.Btn_Down.TabIndex = 19
        Me.Btn_Down.Text = "▼"
        Me.Btn_Down.UseVisualStyleBackColor = True
        '
        'Btn_Up
        '
        Me.Btn_Up.Enabled = False
        Me.Btn_Up.Location = New System.Drawing.Point(199, 3)
        Me.Btn_Up.Name = "Btn_Up"
        Me.Btn_Up.Size = New System.Drawing.Size(23, 20)
        Me.Btn_Up.TabIndex = 18
        Me.Btn_Up.Text = "▲"
        Me.Btn_Up.UseVisualStyleBackColor = True
        '
        'Btn_Delete
        '
        Me.Btn_Delete.Enabled = False
        Me.Btn_Delete.Location = New System.Drawing.Point(131, 3)
        Me.Btn_Delete.Name = "Btn_Delete"
        Me.Btn_Delete.Size = New System.Drawing.Size(58, 20)
        Me.Btn_Delete.TabIndex = 15
        Me.Btn_Delete.Text = "削除(&D)"
        Me.Btn_Delete.UseVisualStyleBackColor = True
        '
        'Btn_Edit
        '
        Me.Btn_Edit.Enabled = False
        Me.Btn_Edit.Location = New System.Drawing.Point(67, 3)
        Me.Btn_Edit.Name = "Btn_Edit"
        Me.Btn_Edit.Size = New System.Drawing.Size(58, 20)
        Me.Btn_Edit.TabIndex = 14
        Me.Btn_Edit.Text = "編集(&E)"
        Me.Btn_Edit.UseVisualStyleBackColor = True
        '
        'Btn_Add
        '
        Me.Btn_Add.Location = New System.Drawing.Point(3, 3)
        Me.Btn_Add.Name = "Btn_Add"
        Me.Btn_Add.Size = New System.Drawing.Size(58, 20)
        Me.Btn_Add.TabIndex = 13
        Me.Btn_Add.Text = "新規(&N)"
        Me.Btn_Add.UseVisualStyleBackColor = True
        '
        'Dialog_Address
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(565, 352)
        Me.Controls.Add(Me.P_Edit)
        Me.Controls.Add(Me.LV_Address)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog_Address"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "アドレス設定"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.P_Edit.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LV_Address As NSDCtrl.NSDListView
    Friend WithEvents P_Edit As System.Windows.Forms.Panel
    Friend WithEvents Btn_Down As System.Windows.Forms.Button
    Friend WithEvents Btn_Up As System.Windows.Forms.Button
    Friend WithEvents Btn_Delete As System.Windows.Forms.Button
    Friend WithEvents Btn_Edit As System.Windows.Forms.Button
    Friend WithEvents Btn_Add As System.Windows.Forms.Button
End Class
