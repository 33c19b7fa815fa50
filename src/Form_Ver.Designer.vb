<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Ver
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label_Ver = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Text_regist = New System.Windows.Forms.TextBox
        Me.Label_msg = New System.Windows.Forms.Label
        Me.Button_regist = New System.Windows.Forms.Button
        Me.Label_msg_r = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(33, 211)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(107, 35)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "O K"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(88, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 27)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ナンプレエイド"
        '
        'Label_Ver
        '
        Me.Label_Ver.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label_Ver.Location = New System.Drawing.Point(86, 36)
        Me.Label_Ver.Name = "Label_Ver"
        Me.Label_Ver.Size = New System.Drawing.Size(120, 18)
        Me.Label_Ver.TabIndex = 1
        Me.Label_Ver.Text = "バージョン 1.1.3.0"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 190)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(268, 18)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Copyright(C) 2011 K.Mivelio All Rights Reserved."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 153)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "ライセンスキー"
        '
        'Text_regist
        '
        Me.Text_regist.Location = New System.Drawing.Point(117, 149)
        Me.Text_regist.Name = "Text_regist"
        Me.Text_regist.Size = New System.Drawing.Size(163, 19)
        Me.Text_regist.TabIndex = 3
        '
        'Label_msg
        '
        Me.Label_msg.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label_msg.Location = New System.Drawing.Point(19, 93)
        Me.Label_msg.Name = "Label_msg"
        Me.Label_msg.Size = New System.Drawing.Size(261, 49)
        Me.Label_msg.TabIndex = 4
        Me.Label_msg.Text = "ダウンロードしていただきありがとうございます。使いやすくより便利にご利用になれる" & _
            "ようライセンスキーの登録をお願いします。"
        '
        'Button_regist
        '
        Me.Button_regist.Enabled = False
        Me.Button_regist.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button_regist.Location = New System.Drawing.Point(146, 211)
        Me.Button_regist.Name = "Button_regist"
        Me.Button_regist.Size = New System.Drawing.Size(134, 35)
        Me.Button_regist.TabIndex = 5
        Me.Button_regist.Text = "ライセンスキー登録"
        Me.Button_regist.UseVisualStyleBackColor = True
        '
        'Label_msg_r
        '
        Me.Label_msg_r.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label_msg_r.Location = New System.Drawing.Point(14, 83)
        Me.Label_msg_r.Name = "Label_msg_r"
        Me.Label_msg_r.Size = New System.Drawing.Size(266, 85)
        Me.Label_msg_r.TabIndex = 4
        Me.Label_msg_r.Text = "この製品は、著作権に関する法律および国際条約により保護されています。この製品の全" & _
            "部または一部を無断で複製したり、無断で複製物を領布すると、著作権の侵害となりますの" & _
            "でご注意ください。"
        '
        'Form_Ver
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.Button_regist)
        Me.Controls.Add(Me.Label_msg_r)
        Me.Controls.Add(Me.Label_msg)
        Me.Controls.Add(Me.Text_regist)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label_Ver)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Ver"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "バージョン情報"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_Ver As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Text_regist As System.Windows.Forms.TextBox
    Friend WithEvents Label_msg As System.Windows.Forms.Label
    Friend WithEvents Button_regist As System.Windows.Forms.Button
    Friend WithEvents Label_msg_r As System.Windows.Forms.Label
End Class
