<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_opt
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
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Update = New System.Windows.Forms.Button()
        Me.CheckBox_cell_kyoucyou = New System.Windows.Forms.CheckBox()
        Me.CheckBox_line_kyoucyou = New System.Windows.Forms.CheckBox()
        Me.CheckBox_hint = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Button_OK
        '
        Me.Button_OK.Enabled = False
        Me.Button_OK.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button_OK.Location = New System.Drawing.Point(12, 220)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(97, 30)
        Me.Button_OK.TabIndex = 0
        Me.Button_OK.Text = "O K"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button_Cancel.Location = New System.Drawing.Point(116, 220)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(97, 30)
        Me.Button_Cancel.TabIndex = 1
        Me.Button_Cancel.Text = "キャンセル"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Update
        '
        Me.Button_Update.Enabled = False
        Me.Button_Update.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button_Update.Location = New System.Drawing.Point(220, 220)
        Me.Button_Update.Name = "Button_Update"
        Me.Button_Update.Size = New System.Drawing.Size(97, 30)
        Me.Button_Update.TabIndex = 2
        Me.Button_Update.Text = "設定反映"
        Me.Button_Update.UseVisualStyleBackColor = True
        '
        'CheckBox_cell_kyoucyou
        '
        Me.CheckBox_cell_kyoucyou.AutoSize = True
        Me.CheckBox_cell_kyoucyou.Checked = True
        Me.CheckBox_cell_kyoucyou.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_cell_kyoucyou.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox_cell_kyoucyou.Location = New System.Drawing.Point(48, 132)
        Me.CheckBox_cell_kyoucyou.Name = "CheckBox_cell_kyoucyou"
        Me.CheckBox_cell_kyoucyou.Size = New System.Drawing.Size(92, 19)
        Me.CheckBox_cell_kyoucyou.TabIndex = 3
        Me.CheckBox_cell_kyoucyou.Text = "セルの強調"
        Me.CheckBox_cell_kyoucyou.UseVisualStyleBackColor = True
        Me.CheckBox_cell_kyoucyou.Visible = False
        '
        'CheckBox_line_kyoucyou
        '
        Me.CheckBox_line_kyoucyou.AutoSize = True
        Me.CheckBox_line_kyoucyou.Checked = True
        Me.CheckBox_line_kyoucyou.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_line_kyoucyou.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox_line_kyoucyou.Location = New System.Drawing.Point(48, 107)
        Me.CheckBox_line_kyoucyou.Name = "CheckBox_line_kyoucyou"
        Me.CheckBox_line_kyoucyou.Size = New System.Drawing.Size(88, 19)
        Me.CheckBox_line_kyoucyou.TabIndex = 3
        Me.CheckBox_line_kyoucyou.Text = "ライン強調"
        Me.CheckBox_line_kyoucyou.UseVisualStyleBackColor = True
        Me.CheckBox_line_kyoucyou.Visible = False
        '
        'CheckBox_hint
        '
        Me.CheckBox_hint.AutoSize = True
        Me.CheckBox_hint.Checked = True
        Me.CheckBox_hint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_hint.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox_hint.Location = New System.Drawing.Point(48, 59)
        Me.CheckBox_hint.Name = "CheckBox_hint"
        Me.CheckBox_hint.Size = New System.Drawing.Size(100, 19)
        Me.CheckBox_hint.TabIndex = 3
        Me.CheckBox_hint.Text = "ヒントの表示"
        Me.CheckBox_hint.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "・起動時の設定"
        '
        'Form_opt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(327, 266)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBox_hint)
        Me.Controls.Add(Me.CheckBox_line_kyoucyou)
        Me.Controls.Add(Me.CheckBox_cell_kyoucyou)
        Me.Controls.Add(Me.Button_Update)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_opt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "オプション"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Button_Update As System.Windows.Forms.Button
    Friend WithEvents CheckBox_cell_kyoucyou As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_line_kyoucyou As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_hint As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
