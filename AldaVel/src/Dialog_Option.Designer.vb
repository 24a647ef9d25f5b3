<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog_Option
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
        Me.Chk_Log = New System.Windows.Forms.CheckBox()
        Me.Txt_Log = New System.Windows.Forms.TextBox()
        Me.Btn_Open_Log = New System.Windows.Forms.Button()
        Me.Btn_Reference = New System.Windows.Forms.Button()
        Me.Chk_PgRun = New System.Windows.Forms.CheckBox()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(272, 167)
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
        'Chk_Log
        '
        Me.Chk_Log.AutoSize = True
        Me.Chk_Log.Location = New System.Drawing.Point(17, 18)
        Me.Chk_Log.Name = "Chk_Log"
        Me.Chk_Log.Size = New System.Drawing.Size(172, 16)
        Me.Chk_Log.TabIndex = 1
        Me.Chk_Log.Text = "送信ログファイルを作成する(&L)："
        Me.Chk_Log.UseVisualStyleBackColor = True
        '
        'Txt_Log
        '
        Me.Txt_Log.Location = New System.Drawing.Point(17, 40)
        Me.Txt_Log.Multiline = True
        Me.Txt_Log.Name = "Txt_Log"
        Me.Txt_Log.Size = New System.Drawing.Size(401, 117)
        Me.Txt_Log.TabIndex = 2
        '
        'Btn_Open_Log
        '
        Me.Btn_Open_Log.Location = New System.Drawing.Point(325, 15)
        Me.Btn_Open_Log.Name = "Btn_Open_Log"
        Me.Btn_Open_Log.Size = New System.Drawing.Size(44, 20)
        Me.Btn_Open_Log.TabIndex = 4
        Me.Btn_Open_Log.Text = "開く"
        Me.Btn_Open_Log.UseVisualStyleBackColor = True
        '
        'Btn_Reference
        '
        Me.Btn_Reference.Location = New System.Drawing.Point(375, 15)
        Me.Btn_Reference.Name = "Btn_Reference"
        Me.Btn_Reference.Size = New System.Drawing.Size(44, 20)
        Me.Btn_Reference.TabIndex = 5
        Me.Btn_Reference.Text = "参照"
        Me.Btn_Reference.UseVisualStyleBackColor = True
        '
        'Chk_PgRun
        '
        Me.Chk_PgRun.AutoSize = True
        Me.Chk_PgRun.Enabled = False
        Me.Chk_PgRun.Location = New System.Drawing.Point(17, 277)
        Me.Chk_PgRun.Name = "Chk_PgRun"
        Me.Chk_PgRun.Size = New System.Drawing.Size(199, 16)
        Me.Chk_PgRun.TabIndex = 6
        Me.Chk_PgRun.Text = "OS起動時にメッセージの送信を行う。"
        Me.Chk_PgRun.UseVisualStyleBackColor = True
        Me.Chk_PgRun.Visible = False
        '
        'Dialog_Option
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(430, 205)
        Me.Controls.Add(Me.Chk_PgRun)
        Me.Controls.Add(Me.Btn_Open_Log)
        Me.Controls.Add(Me.Btn_Reference)
        Me.Controls.Add(Me.Txt_Log)
        Me.Controls.Add(Me.Chk_Log)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog_Option"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "オプション"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Chk_Log As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_Log As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Open_Log As System.Windows.Forms.Button
    Friend WithEvents Btn_Reference As System.Windows.Forms.Button
    Friend WithEvents Chk_PgRun As System.Windows.Forms.CheckBox

End Class
