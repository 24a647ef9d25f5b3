<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Account_Server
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Chk_STARTTLS = New System.Windows.Forms.CheckBox()
        Me.Chk_SSL = New System.Windows.Forms.CheckBox()
        Me.Lbl_SendStyle = New System.Windows.Forms.Label()
        Me.Lbl_TimeOut2 = New System.Windows.Forms.Label()
        Me.Lbl_TimeOut = New System.Windows.Forms.Label()
        Me.Cmb_SendStyle = New System.Windows.Forms.ComboBox()
        Me.Txt_TimeOut = New System.Windows.Forms.TextBox()
        Me.Cmb_AttestationType = New System.Windows.Forms.ComboBox()
        Me.Lbl_AttestationType = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(224, 141)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 1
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
        'Chk_STARTTLS
        '
        Me.Chk_STARTTLS.AutoSize = True
        Me.Chk_STARTTLS.BackColor = System.Drawing.SystemColors.Control
        Me.Chk_STARTTLS.Location = New System.Drawing.Point(112, 75)
        Me.Chk_STARTTLS.Name = "Chk_STARTTLS"
        Me.Chk_STARTTLS.Size = New System.Drawing.Size(149, 16)
        Me.Chk_STARTTLS.TabIndex = 6
        Me.Chk_STARTTLS.Text = "STARTTLSを使用する(&R)"
        Me.Chk_STARTTLS.UseVisualStyleBackColor = False
        '
        'Chk_SSL
        '
        Me.Chk_SSL.AutoSize = True
        Me.Chk_SSL.BackColor = System.Drawing.SystemColors.Control
        Me.Chk_SSL.Location = New System.Drawing.Point(96, 53)
        Me.Chk_SSL.Name = "Chk_SSL"
        Me.Chk_SSL.Size = New System.Drawing.Size(258, 16)
        Me.Chk_SSL.TabIndex = 5
        Me.Chk_SSL.Text = "このサーバーは暗号化された接続(SSL)が必要(&G)"
        Me.Chk_SSL.UseVisualStyleBackColor = False
        '
        'Lbl_SendStyle
        '
        Me.Lbl_SendStyle.AutoSize = True
        Me.Lbl_SendStyle.Location = New System.Drawing.Point(1, 6)
        Me.Lbl_SendStyle.Name = "Lbl_SendStyle"
        Me.Lbl_SendStyle.Size = New System.Drawing.Size(87, 12)
        Me.Lbl_SendStyle.TabIndex = 0
        Me.Lbl_SendStyle.Text = "送信スタイル(&D)："
        '
        'Lbl_TimeOut2
        '
        Me.Lbl_TimeOut2.AutoSize = True
        Me.Lbl_TimeOut2.Location = New System.Drawing.Point(223, 31)
        Me.Lbl_TimeOut2.Name = "Lbl_TimeOut2"
        Me.Lbl_TimeOut2.Size = New System.Drawing.Size(103, 12)
        Me.Lbl_TimeOut2.TabIndex = 4
        Me.Lbl_TimeOut2.Text = "秒 (10秒 ～ 600秒)"
        '
        'Lbl_TimeOut
        '
        Me.Lbl_TimeOut.AutoSize = True
        Me.Lbl_TimeOut.Location = New System.Drawing.Point(94, 31)
        Me.Lbl_TimeOut.Name = "Lbl_TimeOut"
        Me.Lbl_TimeOut.Size = New System.Drawing.Size(79, 12)
        Me.Lbl_TimeOut.TabIndex = 2
        Me.Lbl_TimeOut.Text = "タイムアウト(&T)："
        '
        'Cmb_SendStyle
        '
        Me.Cmb_SendStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_SendStyle.FormattingEnabled = True
        Me.Cmb_SendStyle.Location = New System.Drawing.Point(94, 3)
        Me.Cmb_SendStyle.Name = "Cmb_SendStyle"
        Me.Cmb_SendStyle.Size = New System.Drawing.Size(154, 20)
        Me.Cmb_SendStyle.TabIndex = 1
        '
        'Txt_TimeOut
        '
        Me.Txt_TimeOut.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Txt_TimeOut.Location = New System.Drawing.Point(179, 28)
        Me.Txt_TimeOut.MaxLength = 3
        Me.Txt_TimeOut.Name = "Txt_TimeOut"
        Me.Txt_TimeOut.Size = New System.Drawing.Size(38, 19)
        Me.Txt_TimeOut.TabIndex = 3
        Me.Txt_TimeOut.Text = "999"
        Me.Txt_TimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Cmb_AttestationType
        '
        Me.Cmb_AttestationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_AttestationType.FormattingEnabled = True
        Me.Cmb_AttestationType.Items.AddRange(New Object() {"アカウント認証", "Windows認証", "認証なし"})
        Me.Cmb_AttestationType.Location = New System.Drawing.Point(94, 97)
        Me.Cmb_AttestationType.Name = "Cmb_AttestationType"
        Me.Cmb_AttestationType.Size = New System.Drawing.Size(137, 20)
        Me.Cmb_AttestationType.TabIndex = 8
        '
        'Lbl_AttestationType
        '
        Me.Lbl_AttestationType.AutoSize = True
        Me.Lbl_AttestationType.Location = New System.Drawing.Point(1, 100)
        Me.Lbl_AttestationType.Name = "Lbl_AttestationType"
        Me.Lbl_AttestationType.Size = New System.Drawing.Size(76, 12)
        Me.Lbl_AttestationType.TabIndex = 7
        Me.Lbl_AttestationType.Text = "認証タイプ(&Y)："
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Cmb_SendStyle)
        Me.Panel1.Controls.Add(Me.Cmb_AttestationType)
        Me.Panel1.Controls.Add(Me.Txt_TimeOut)
        Me.Panel1.Controls.Add(Me.Lbl_AttestationType)
        Me.Panel1.Controls.Add(Me.Lbl_TimeOut)
        Me.Panel1.Controls.Add(Me.Chk_STARTTLS)
        Me.Panel1.Controls.Add(Me.Lbl_TimeOut2)
        Me.Panel1.Controls.Add(Me.Chk_SSL)
        Me.Panel1.Controls.Add(Me.Lbl_SendStyle)
        Me.Panel1.Location = New System.Drawing.Point(11, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(356, 125)
        Me.Panel1.TabIndex = 0
        '
        'Account_Server
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(382, 179)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Account_Server"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "詳細"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Chk_STARTTLS As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SSL As System.Windows.Forms.CheckBox
    Friend WithEvents Lbl_SendStyle As System.Windows.Forms.Label
    Friend WithEvents Lbl_TimeOut2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_TimeOut As System.Windows.Forms.Label
    Friend WithEvents Cmb_SendStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_TimeOut As System.Windows.Forms.TextBox
    Friend WithEvents Cmb_AttestationType As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_AttestationType As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
