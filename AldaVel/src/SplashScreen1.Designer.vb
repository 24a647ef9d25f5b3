<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen1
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
        Me.P_Image = New System.Windows.Forms.Panel()
        Me.Lbl_ApplicationTitle = New System.Windows.Forms.Label()
        Me.Lbl_Message = New System.Windows.Forms.Label()
        Me.P_Image.SuspendLayout()
        Me.SuspendLayout()
        '
        'P_Image
        '
        Me.P_Image.BackColor = System.Drawing.Color.SteelBlue
        Me.P_Image.Controls.Add(Me.Lbl_ApplicationTitle)
        Me.P_Image.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_Image.Location = New System.Drawing.Point(0, 0)
        Me.P_Image.Name = "P_Image"
        Me.P_Image.Size = New System.Drawing.Size(420, 156)
        Me.P_Image.TabIndex = 0
        '
        'Lbl_ApplicationTitle
        '
        Me.Lbl_ApplicationTitle.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_ApplicationTitle.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_ApplicationTitle.ForeColor = System.Drawing.Color.White
        Me.Lbl_ApplicationTitle.Location = New System.Drawing.Point(12, 50)
        Me.Lbl_ApplicationTitle.Name = "Lbl_ApplicationTitle"
        Me.Lbl_ApplicationTitle.Size = New System.Drawing.Size(396, 50)
        Me.Lbl_ApplicationTitle.TabIndex = 0
        Me.Lbl_ApplicationTitle.Text = "スケジュール自動メール送信ツール"
        Me.Lbl_ApplicationTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_Message
        '
        Me.Lbl_Message.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Lbl_Message.Location = New System.Drawing.Point(0, 156)
        Me.Lbl_Message.Name = "Lbl_Message"
        Me.Lbl_Message.Size = New System.Drawing.Size(420, 30)
        Me.Lbl_Message.TabIndex = 1
        Me.Lbl_Message.Text = "起動しています。"
        Me.Lbl_Message.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SplashScreen1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(420, 186)
        Me.ControlBox = False
        Me.Controls.Add(Me.P_Image)
        Me.Controls.Add(Me.Lbl_Message)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashScreen1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.P_Image.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents P_Image As System.Windows.Forms.Panel
    Friend WithEvents Lbl_ApplicationTitle As System.Windows.Forms.Label
    Friend WithEvents Lbl_Message As System.Windows.Forms.Label

End Class
