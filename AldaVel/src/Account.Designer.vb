<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Account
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Txt_Password = New System.Windows.Forms.TextBox
        Me.Txt_AccountName = New System.Windows.Forms.TextBox
        Me.Txt_SmtpServer = New System.Windows.Forms.TextBox
        Me.Lbl_Password = New System.Windows.Forms.Label
        Me.Lbl_AccountName = New System.Windows.Forms.Label
        Me.Lbl_SmtpServer = New System.Windows.Forms.Label
        Me.Lbl_UserInfo = New System.Windows.Forms.Label
        Me.Lbl_ServerInfo = New System.Windows.Forms.Label
        Me.Lbl_MailServerInfo = New System.Windows.Forms.Label
        Me.Lbl_UserName = New System.Windows.Forms.Label
        Me.Lbl_UserAddress = New System.Windows.Forms.Label
        Me.Txt_UserName = New System.Windows.Forms.TextBox
        Me.Txt_UserAddress = New System.Windows.Forms.TextBox
        Me.Lbl_Port = New System.Windows.Forms.Label
        Me.Txt_Port = New System.Windows.Forms.TextBox
        Me.Btn_SendTest = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Btn_Details = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(133, 4)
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
        'Txt_Password
        '
        Me.Txt_Password.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.Txt_Password.Location = New System.Drawing.Point(138, 40)
        Me.Txt_Password.Name = "Txt_Password"
        Me.Txt_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Txt_Password.Size = New System.Drawing.Size(256, 19)
        Me.Txt_Password.TabIndex = 4
        '
        'Txt_AccountName
        '
        Me.Txt_AccountName.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.Txt_AccountName.Location = New System.Drawing.Point(138, 15)
        Me.Txt_AccountName.Name = "Txt_AccountName"
        Me.Txt_AccountName.Size = New System.Drawing.Size(256, 19)
        Me.Txt_AccountName.TabIndex = 2
        '
        'Txt_SmtpServer
        '
        Me.Txt_SmtpServer.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.Txt_SmtpServer.Location = New System.Drawing.Point(138, 16)
        Me.Txt_SmtpServer.Name = "Txt_SmtpServer"
        Me.Txt_SmtpServer.Size = New System.Drawing.Size(256, 19)
        Me.Txt_SmtpServer.TabIndex = 2
        '
        'Lbl_Password
        '
        Me.Lbl_Password.AutoSize = True
        Me.Lbl_Password.Location = New System.Drawing.Point(17, 43)
        Me.Lbl_Password.Name = "Lbl_Password"
        Me.Lbl_Password.Size = New System.Drawing.Size(75, 12)
        Me.Lbl_Password.TabIndex = 3
        Me.Lbl_Password.Text = "パスワード(&W)："
        '
        'Lbl_AccountName
        '
        Me.Lbl_AccountName.AutoSize = True
        Me.Lbl_AccountName.Location = New System.Drawing.Point(17, 18)
        Me.Lbl_AccountName.Name = "Lbl_AccountName"
        Me.Lbl_AccountName.Size = New System.Drawing.Size(83, 12)
        Me.Lbl_AccountName.TabIndex = 1
        Me.Lbl_AccountName.Text = "アカウント名(&A)："
        '
        'Lbl_SmtpServer
        '
        Me.Lbl_SmtpServer.AutoSize = True
        Me.Lbl_SmtpServer.Location = New System.Drawing.Point(17, 19)
        Me.Lbl_SmtpServer.Name = "Lbl_SmtpServer"
        Me.Lbl_SmtpServer.Size = New System.Drawing.Size(102, 12)
        Me.Lbl_SmtpServer.TabIndex = 1
        Me.Lbl_SmtpServer.Text = "送信サーバー名(&S)："
        '
        'Lbl_UserInfo
        '
        Me.Lbl_UserInfo.AutoSize = True
        Me.Lbl_UserInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_UserInfo.Location = New System.Drawing.Point(0, 4)
        Me.Lbl_UserInfo.Name = "Lbl_UserInfo"
        Me.Lbl_UserInfo.Size = New System.Drawing.Size(101, 12)
        Me.Lbl_UserInfo.TabIndex = 0
        Me.Lbl_UserInfo.Text = "送信ユーザー情報"
        '
        'Lbl_ServerInfo
        '
        Me.Lbl_ServerInfo.AutoSize = True
        Me.Lbl_ServerInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_ServerInfo.Location = New System.Drawing.Point(0, 1)
        Me.Lbl_ServerInfo.Name = "Lbl_ServerInfo"
        Me.Lbl_ServerInfo.Size = New System.Drawing.Size(147, 12)
        Me.Lbl_ServerInfo.TabIndex = 0
        Me.Lbl_ServerInfo.Text = "送信サーバー情報（SMTP)"
        '
        'Lbl_MailServerInfo
        '
        Me.Lbl_MailServerInfo.AutoSize = True
        Me.Lbl_MailServerInfo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_MailServerInfo.Location = New System.Drawing.Point(0, 0)
        Me.Lbl_MailServerInfo.Name = "Lbl_MailServerInfo"
        Me.Lbl_MailServerInfo.Size = New System.Drawing.Size(173, 12)
        Me.Lbl_MailServerInfo.TabIndex = 0
        Me.Lbl_MailServerInfo.Text = "メール サーバーへのログオン情報"
        '
        'Lbl_UserName
        '
        Me.Lbl_UserName.AutoSize = True
        Me.Lbl_UserName.Location = New System.Drawing.Point(17, 22)
        Me.Lbl_UserName.Name = "Lbl_UserName"
        Me.Lbl_UserName.Size = New System.Drawing.Size(51, 12)
        Me.Lbl_UserName.TabIndex = 1
        Me.Lbl_UserName.Text = "名前(&N)："
        '
        'Lbl_UserAddress
        '
        Me.Lbl_UserAddress.AutoSize = True
        Me.Lbl_UserAddress.Location = New System.Drawing.Point(17, 45)
        Me.Lbl_UserAddress.Name = "Lbl_UserAddress"
        Me.Lbl_UserAddress.Size = New System.Drawing.Size(114, 12)
        Me.Lbl_UserAddress.TabIndex = 3
        Me.Lbl_UserAddress.Text = "電子メールアドレス(&E)："
        '
        'Txt_UserName
        '
        Me.Txt_UserName.Location = New System.Drawing.Point(138, 17)
        Me.Txt_UserName.Name = "Txt_UserName"
        Me.Txt_UserName.Size = New System.Drawing.Size(256, 19)
        Me.Txt_UserName.TabIndex = 2
        '
        'Txt_UserAddress
        '
        Me.Txt_UserAddress.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.Txt_UserAddress.Location = New System.Drawing.Point(138, 42)
        Me.Txt_UserAddress.Name = "Txt_UserAddress"
        Me.Txt_UserAddress.Size = New System.Drawing.Size(256, 19)
        Me.Txt_UserAddress.TabIndex = 4
        '
        'Lbl_Port
        '
        Me.Lbl_Port.AutoSize = True
        Me.Lbl_Port.Location = New System.Drawing.Point(17, 44)
        Me.Lbl_Port.Name = "Lbl_Port"
        Me.Lbl_Port.Size = New System.Drawing.Size(78, 12)
        Me.Lbl_Port.TabIndex = 3
        Me.Lbl_Port.Text = "ポート番号(&P)："
        '
        'Txt_Port
        '
        Me.Txt_Port.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Txt_Port.Location = New System.Drawing.Point(138, 41)
        Me.Txt_Port.Name = "Txt_Port"
        Me.Txt_Port.Size = New System.Drawing.Size(54, 19)
        Me.Txt_Port.TabIndex = 4
        Me.Txt_Port.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Btn_SendTest
        '
        Me.Btn_SendTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_SendTest.Location = New System.Drawing.Point(26, 7)
        Me.Btn_SendTest.Name = "Btn_SendTest"
        Me.Btn_SendTest.Size = New System.Drawing.Size(99, 21)
        Me.Btn_SendTest.TabIndex = 0
        Me.Btn_SendTest.Text = "送信テスト"
        Me.Btn_SendTest.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Lbl_UserAddress)
        Me.Panel1.Controls.Add(Me.Lbl_UserInfo)
        Me.Panel1.Controls.Add(Me.Lbl_UserName)
        Me.Panel1.Controls.Add(Me.Txt_UserName)
        Me.Panel1.Controls.Add(Me.Txt_UserAddress)
        Me.Panel1.Location = New System.Drawing.Point(14, 7)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(401, 70)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Btn_Details)
        Me.Panel2.Controls.Add(Me.Lbl_Port)
        Me.Panel2.Controls.Add(Me.Lbl_SmtpServer)
        Me.Panel2.Controls.Add(Me.Txt_SmtpServer)
        Me.Panel2.Controls.Add(Me.Lbl_ServerInfo)
        Me.Panel2.Controls.Add(Me.Txt_Port)
        Me.Panel2.Location = New System.Drawing.Point(14, 83)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(401, 71)
        Me.Panel2.TabIndex = 1
        '
        'Btn_Details
        '
        Me.Btn_Details.Location = New System.Drawing.Point(306, 37)
        Me.Btn_Details.Name = "Btn_Details"
        Me.Btn_Details.Size = New System.Drawing.Size(88, 26)
        Me.Btn_Details.TabIndex = 5
        Me.Btn_Details.Text = "詳細"
        Me.Btn_Details.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Lbl_MailServerInfo)
        Me.Panel3.Controls.Add(Me.Lbl_AccountName)
        Me.Panel3.Controls.Add(Me.Lbl_Password)
        Me.Panel3.Controls.Add(Me.Txt_AccountName)
        Me.Panel3.Controls.Add(Me.Txt_Password)
        Me.Panel3.Location = New System.Drawing.Point(14, 160)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(399, 68)
        Me.Panel3.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel4.Controls.Add(Me.Btn_SendTest)
        Me.Panel4.Location = New System.Drawing.Point(129, 234)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(286, 34)
        Me.Panel4.TabIndex = 3
        '
        'Account
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(423, 279)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Account"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "電子メールアカウントの設定"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Txt_Password As System.Windows.Forms.TextBox
    Friend WithEvents Txt_AccountName As System.Windows.Forms.TextBox
    Friend WithEvents Txt_SmtpServer As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Password As System.Windows.Forms.Label
    Friend WithEvents Lbl_AccountName As System.Windows.Forms.Label
    Friend WithEvents Lbl_SmtpServer As System.Windows.Forms.Label
    Friend WithEvents Lbl_UserInfo As System.Windows.Forms.Label
    Friend WithEvents Lbl_ServerInfo As System.Windows.Forms.Label
    Friend WithEvents Lbl_MailServerInfo As System.Windows.Forms.Label
    Friend WithEvents Lbl_UserName As System.Windows.Forms.Label
    Friend WithEvents Lbl_UserAddress As System.Windows.Forms.Label
    Friend WithEvents Txt_UserName As System.Windows.Forms.TextBox
    Friend WithEvents Txt_UserAddress As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Port As System.Windows.Forms.Label
    Friend WithEvents Txt_Port As System.Windows.Forms.TextBox
    Friend WithEvents Btn_SendTest As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Btn_Details As System.Windows.Forms.Button

End Class
