<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SFrm_HelpList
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
        Me.Lbl_SearchKind = New System.Windows.Forms.Label()
        Me.Cmb_SearchKind = New System.Windows.Forms.ComboBox()
        Me.Lbl_Search = New System.Windows.Forms.Label()
        Me.Txt_Search = New System.Windows.Forms.TextBox()
        Me.Lbl_UsedKind = New System.Windows.Forms.Label()
        Me.Cmb_UsedKind = New System.Windows.Forms.ComboBox()
        Me.LV_List = New System.Windows.Forms.ListView()
        Me.Lbl_Count = New System.Windows.Forms.Label()
        Me.Btn_Delete = New System.Windows.Forms.Button()
        Me.Btn_Color = New System.Windows.Forms.Button()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(482, 383)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 10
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
        'Lbl_SearchKind
        '
        Me.Lbl_SearchKind.AutoSize = True
        Me.Lbl_SearchKind.Location = New System.Drawing.Point(10, 15)
        Me.Lbl_SearchKind.Name = "Lbl_SearchKind"
        Me.Lbl_SearchKind.Size = New System.Drawing.Size(77, 12)
        Me.Lbl_SearchKind.TabIndex = 0
        Me.Lbl_SearchKind.Text = "検索項目(&K)："
        '
        'Cmb_SearchKind
        '
        Me.Cmb_SearchKind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_SearchKind.FormattingEnabled = True
        Me.Cmb_SearchKind.Location = New System.Drawing.Point(93, 12)
        Me.Cmb_SearchKind.Name = "Cmb_SearchKind"
        Me.Cmb_SearchKind.Size = New System.Drawing.Size(140, 20)
        Me.Cmb_SearchKind.TabIndex = 1
        '
        'Lbl_Search
        '
        Me.Lbl_Search.AutoSize = True
        Me.Lbl_Search.Location = New System.Drawing.Point(245, 15)
        Me.Lbl_Search.Name = "Lbl_Search"
        Me.Lbl_Search.Size = New System.Drawing.Size(53, 12)
        Me.Lbl_Search.TabIndex = 2
        Me.Lbl_Search.Text = "検索(&S)："
        '
        'Txt_Search
        '
        Me.Txt_Search.Location = New System.Drawing.Point(304, 12)
        Me.Txt_Search.Name = "Txt_Search"
        Me.Txt_Search.Size = New System.Drawing.Size(150, 19)
        Me.Txt_Search.TabIndex = 3
        '
        'Lbl_UsedKind
        '
        Me.Lbl_UsedKind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_UsedKind.Location = New System.Drawing.Point(466, 15)
        Me.Lbl_UsedKind.Name = "Lbl_UsedKind"
        Me.Lbl_UsedKind.Size = New System.Drawing.Size(70, 12)
        Me.Lbl_UsedKind.TabIndex = 4
        Me.Lbl_UsedKind.Text = "状態(&J)："
        Me.Lbl_UsedKind.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Cmb_UsedKind
        '
        Me.Cmb_UsedKind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmb_UsedKind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_UsedKind.FormattingEnabled = True
        Me.Cmb_UsedKind.Location = New System.Drawing.Point(538, 12)
        Me.Cmb_UsedKind.Name = "Cmb_UsedKind"
        Me.Cmb_UsedKind.Size = New System.Drawing.Size(90, 20)
        Me.Cmb_UsedKind.TabIndex = 5
        '
        'LV_List
        '
        Me.LV_List.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LV_List.FullRowSelect = True
        Me.LV_List.GridLines = True
        Me.LV_List.HideSelection = False
        Me.LV_List.Location = New System.Drawing.Point(12, 40)
        Me.LV_List.Name = "LV_List"
        Me.LV_List.Size = New System.Drawing.Size(616, 320)
        Me.LV_List.TabIndex = 6
        Me.LV_List.UseCompatibleStateImageBehavior = False
        Me.LV_List.View = System.Windows.Forms.View.Details
        '
        'Lbl_Count
        '
        Me.Lbl_Count.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Lbl_Count.AutoSize = True
        Me.Lbl_Count.Location = New System.Drawing.Point(12, 366)
        Me.Lbl_Count.Name = "Lbl_Count"
        Me.Lbl_Count.Size = New System.Drawing.Size(23, 12)
        Me.Lbl_Count.TabIndex = 7
        Me.Lbl_Count.Text = "0件"
        '
        'Btn_Delete
        '
        Me.Btn_Delete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Delete.Location = New System.Drawing.Point(12, 386)
        Me.Btn_Delete.Name = "Btn_Delete"
        Me.Btn_Delete.Size = New System.Drawing.Size(67, 21)
        Me.Btn_Delete.TabIndex = 8
        Me.Btn_Delete.Text = "削除(&D)"
        '
        'Btn_Color
        '
        Me.Btn_Color.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Color.Location = New System.Drawing.Point(85, 386)
        Me.Btn_Color.Name = "Btn_Color"
        Me.Btn_Color.Size = New System.Drawing.Size(67, 21)
        Me.Btn_Color.TabIndex = 9
        Me.Btn_Color.Text = "色(&L)"
        '
        'SFrm_HelpList
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(640, 422)
        Me.Controls.Add(Me.Btn_Color)
        Me.Controls.Add(Me.Btn_Delete)
        Me.Controls.Add(Me.Lbl_Count)
        Me.Controls.Add(Me.LV_List)
        Me.Controls.Add(Me.Cmb_UsedKind)
        Me.Controls.Add(Me.Lbl_UsedKind)
        Me.Controls.Add(Me.Txt_Search)
        Me.Controls.Add(Me.Lbl_Search)
        Me.Controls.Add(Me.Cmb_SearchKind)
        Me.Controls.Add(Me.Lbl_SearchKind)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 300)
        Me.Name = "SFrm_HelpList"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "一覧"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Lbl_SearchKind As System.Windows.Forms.Label
    Friend WithEvents Cmb_SearchKind As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_Search As System.Windows.Forms.Label
    Friend WithEvents Txt_Search As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_UsedKind As System.Windows.Forms.Label
    Friend WithEvents Cmb_UsedKind As System.Windows.Forms.ComboBox
    Friend WithEvents LV_List As System.Windows.Forms.ListView
    Friend WithEvents Lbl_Count As System.Windows.Forms.Label
    Friend WithEvents Btn_Delete As System.Windows.Forms.Button
    Friend WithEvents Btn_Color As System.Windows.Forms.Button

End Class
