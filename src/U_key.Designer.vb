<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class U_key
	Inherits System.Windows.Forms.UserControl

	'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(U_key))
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Button2 = New System.Windows.Forms.Button()
		Me.Button3 = New System.Windows.Forms.Button()
		Me.Button4 = New System.Windows.Forms.Button()
		Me.Button5 = New System.Windows.Forms.Button()
		Me.Button6 = New System.Windows.Forms.Button()
		Me.Button7 = New System.Windows.Forms.Button()
		Me.Button8 = New System.Windows.Forms.Button()
		Me.Button9 = New System.Windows.Forms.Button()
		Me.Button10 = New System.Windows.Forms.Button()
		Me.Button11 = New System.Windows.Forms.Button()
		Me.Button12 = New System.Windows.Forms.Button()
		Me.Button13 = New System.Windows.Forms.Button()
		Me.Button14 = New System.Windows.Forms.Button()
		Me.Button15 = New System.Windows.Forms.Button()
		Me.Button16 = New System.Windows.Forms.Button()
		Me.Button17 = New System.Windows.Forms.Button()
		Me.Button18 = New System.Windows.Forms.Button()
		Me.Button19 = New System.Windows.Forms.Button()
		Me.Button20 = New System.Windows.Forms.Button()
		Me.Button21 = New System.Windows.Forms.Button()
		Me.Button22 = New System.Windows.Forms.Button()
		Me.Button23 = New System.Windows.Forms.Button()
		Me.Button24 = New System.Windows.Forms.Button()
		Me.Button25 = New System.Windows.Forms.Button()
		Me.Button26 = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button1, "Button1")
		Me.Button1.Name = "Button1"
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Button2
		'
		Me.Button2.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button2, "Button2")
		Me.Button2.Name = "Button2"
		Me.Button2.UseVisualStyleBackColor = False
		'
		'Button3
		'
		Me.Button3.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button3, "Button3")
		Me.Button3.Name = "Button3"
		Me.Button3.UseVisualStyleBackColor = False
		'
		'Button4
		'
		Me.Button4.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button4, "Button4")
		Me.Button4.Name = "Button4"
		Me.Button4.UseVisualStyleBackColor = False
		'
		'Button5
		'
		Me.Button5.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button5, "Button5")
		Me.Button5.Name = "Button5"
		Me.Button5.UseVisualStyleBackColor = False
		'
		'Button6
		'
		Me.Button6.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button6, "Button6")
		Me.Button6.Name = "Button6"
		Me.Button6.UseVisualStyleBackColor = False
		'
		'Button7
		'
		Me.Button7.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button7, "Button7")
		Me.Button7.Name = "Button7"
		Me.Button7.UseVisualStyleBackColor = False
		'
		'Button8
		'
		Me.Button8.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button8, "Button8")
		Me.Button8.Name = "Button8"
		Me.Button8.UseVisualStyleBackColor = False
		'
		'Button9
		'
		Me.Button9.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button9, "Button9")
		Me.Button9.Name = "Button9"
		Me.Button9.UseVisualStyleBackColor = False
		'
		'Button10
		'
		Me.Button10.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button10, "Button10")
		Me.Button10.Name = "Button10"
		Me.Button10.UseVisualStyleBackColor = False
		'
		'Button11
		'
		Me.Button11.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button11, "Button11")
		Me.Button11.Name = "Button11"
		Me.Button11.UseVisualStyleBackColor = False
		'
		'Button12
		'
		Me.Button12.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button12, "Button12")
		Me.Button12.Name = "Button12"
		Me.Button12.UseVisualStyleBackColor = False
		'
		'Button13
		'
		Me.Button13.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button13, "Button13")
		Me.Button13.Name = "Button13"
		Me.Button13.UseVisualStyleBackColor = False
		'
		'Button14
		'
		Me.Button14.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button14, "Button14")
		Me.Button14.Name = "Button14"
		Me.Button14.UseVisualStyleBackColor = False
		'
		'Button15
		'
		Me.Button15.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button15, "Button15")
		Me.Button15.Name = "Button15"
		Me.Button15.UseVisualStyleBackColor = False
		'
		'Button16
		'
		Me.Button16.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button16, "Button16")
		Me.Button16.Name = "Button16"
		Me.Button16.UseVisualStyleBackColor = False
		'
		'Button17
		'
		Me.Button17.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button17, "Button17")
		Me.Button17.Name = "Button17"
		Me.Button17.UseVisualStyleBackColor = False
		'
		'Button18
		'
		Me.Button18.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button18, "Button18")
		Me.Button18.Name = "Button18"
		Me.Button18.UseVisualStyleBackColor = False
		'
		'Button19
		'
		Me.Button19.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button19, "Button19")
		Me.Button19.Name = "Button19"
		Me.Button19.UseVisualStyleBackColor = False
		'
		'Button20
		'
		Me.Button20.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button20, "Button20")
		Me.Button20.Name = "Button20"
		Me.Button20.UseVisualStyleBackColor = False
		'
		'Button21
		'
		Me.Button21.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button21, "Button21")
		Me.Button21.Name = "Button21"
		Me.Button21.UseVisualStyleBackColor = False
		'
		'Button22
		'
		Me.Button22.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button22, "Button22")
		Me.Button22.Name = "Button22"
		Me.Button22.UseVisualStyleBackColor = False
		'
		'Button23
		'
		Me.Button23.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button23, "Button23")
		Me.Button23.Name = "Button23"
		Me.Button23.UseVisualStyleBackColor = False
		'
		'Button24
		'
		Me.Button24.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button24, "Button24")
		Me.Button24.Name = "Button24"
		Me.Button24.UseVisualStyleBackColor = False
		'
		'Button25
		'
		Me.Button25.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button25, "Button25")
		Me.Button25.Name = "Button25"
		Me.Button25.UseVisualStyleBackColor = False
		'
		'Button26
		'
		Me.Button26.BackColor = System.Drawing.SystemColors.Control
		resources.ApplyResources(Me.Button26, "Button26")
		Me.Button26.Name = "Button26"
		Me.Button26.UseVisualStyleBackColor = False
		'
		'U_key
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.ControlDark
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.Button3)
		Me.Controls.Add(Me.Button4)
		Me.Controls.Add(Me.Button5)
		Me.Controls.Add(Me.Button6)
		Me.Controls.Add(Me.Button7)
		Me.Controls.Add(Me.Button8)
		Me.Controls.Add(Me.Button9)
		Me.Controls.Add(Me.Button10)
		Me.Controls.Add(Me.Button11)
		Me.Controls.Add(Me.Button12)
		Me.Controls.Add(Me.Button13)
		Me.Controls.Add(Me.Button14)
		Me.Controls.Add(Me.Button15)
		Me.Controls.Add(Me.Button16)
		Me.Controls.Add(Me.Button17)
		Me.Controls.Add(Me.Button18)
		Me.Controls.Add(Me.Button19)
		Me.Controls.Add(Me.Button20)
		Me.Controls.Add(Me.Button21)
		Me.Controls.Add(Me.Button22)
		Me.Controls.Add(Me.Button23)
		Me.Controls.Add(Me.Button24)
		Me.Controls.Add(Me.Button25)
		Me.Controls.Add(Me.Button26)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Name = "U_key"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents Button4 As System.Windows.Forms.Button
	Friend WithEvents Button5 As System.Windows.Forms.Button
	Friend WithEvents Button6 As System.Windows.Forms.Button
	Friend WithEvents Button7 As System.Windows.Forms.Button
	Friend WithEvents Button8 As System.Windows.Forms.Button
	Friend WithEvents Button9 As System.Windows.Forms.Button
	Friend WithEvents Button10 As System.Windows.Forms.Button
	Friend WithEvents Button11 As System.Windows.Forms.Button
	Friend WithEvents Button12 As System.Windows.Forms.Button
	Friend WithEvents Button13 As System.Windows.Forms.Button
	Friend WithEvents Button14 As System.Windows.Forms.Button
	Friend WithEvents Button15 As System.Windows.Forms.Button
	Friend WithEvents Button16 As System.Windows.Forms.Button
	Friend WithEvents Button17 As System.Windows.Forms.Button
	Friend WithEvents Button18 As System.Windows.Forms.Button
	Friend WithEvents Button19 As System.Windows.Forms.Button
	Friend WithEvents Button20 As System.Windows.Forms.Button
	Friend WithEvents Button21 As System.Windows.Forms.Button
	Friend WithEvents Button22 As System.Windows.Forms.Button
	Friend WithEvents Button23 As System.Windows.Forms.Button
	Friend WithEvents Button24 As System.Windows.Forms.Button
	Friend WithEvents Button25 As System.Windows.Forms.Button
	Friend WithEvents Button26 As System.Windows.Forms.Button

End Class
