<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ファイルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.開くToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.問題保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.設定ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.最初からToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.編集確定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.入力クリアToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.確定数字配置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.一括数字配置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.全画面表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ヒント表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.問題ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.作成ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.再作成ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.面追加ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.面削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.問題確定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.バージョンToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ヘルプToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Label_hyouji = New System.Windows.Forms.Label
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Timer_blink = New System.Windows.Forms.Timer(Me.components)
        Me.Button_next = New System.Windows.Forms.Button
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog
        Me.Button_nextall = New System.Windows.Forms.Button
        Me.Timer_DblClick = New System.Windows.Forms.Timer(Me.components)
        Me.Label_keikoku = New System.Windows.Forms.Label
        Me.U_key1 = New Numplaaid.U_key
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルToolStripMenuItem, Me.設定ToolStripMenuItem1, Me.表示ToolStripMenuItem, Me.問題ToolStripMenuItem, Me.情報ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(542, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルToolStripMenuItem
        '
        Me.ファイルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.開くToolStripMenuItem, Me.保存ToolStripMenuItem, Me.問題保存ToolStripMenuItem, Me.終了ToolStripMenuItem})
        Me.ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        Me.ファイルToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.ファイルToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.ファイルToolStripMenuItem.Size = New System.Drawing.Size(51, 20)
        Me.ファイルToolStripMenuItem.Text = "ファイル"
        '
        '開くToolStripMenuItem
        '
        Me.開くToolStripMenuItem.Name = "開くToolStripMenuItem"
        Me.開くToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.開くToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.開くToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.開くToolStripMenuItem.Text = "開く"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.保存ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        '問題保存ToolStripMenuItem
        '
        Me.問題保存ToolStripMenuItem.Name = "問題保存ToolStripMenuItem"
        Me.問題保存ToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.問題保存ToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.問題保存ToolStripMenuItem.Text = "問題保存"
        '
        '終了ToolStripMenuItem
        '
        Me.終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        Me.終了ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.終了ToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.終了ToolStripMenuItem.Text = "終了"
        '
        '設定ToolStripMenuItem1
        '
        Me.設定ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.最初からToolStripMenuItem, Me.編集確定ToolStripMenuItem, Me.入力クリアToolStripMenuItem, Me.確定数字配置ToolStripMenuItem, Me.一括数字配置ToolStripMenuItem})
        Me.設定ToolStripMenuItem1.Name = "設定ToolStripMenuItem1"
        Me.設定ToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.設定ToolStripMenuItem1.Size = New System.Drawing.Size(41, 20)
        Me.設定ToolStripMenuItem1.Text = "編集"
        '
        '最初からToolStripMenuItem
        '
        Me.最初からToolStripMenuItem.Name = "最初からToolStripMenuItem"
        Me.最初からToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.最初からToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.最初からToolStripMenuItem.Text = "最初から"
        '
        '編集確定ToolStripMenuItem
        '
        Me.編集確定ToolStripMenuItem.Name = "編集確定ToolStripMenuItem"
        Me.編集確定ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.編集確定ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.編集確定ToolStripMenuItem.Text = "確定"
        '
        '入力クリアToolStripMenuItem
        '
        Me.入力クリアToolStripMenuItem.Name = "入力クリアToolStripMenuItem"
        Me.入力クリアToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.入力クリアToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.入力クリアToolStripMenuItem.Text = "入力クリア"
        '
        '確定数字配置ToolStripMenuItem
        '
        Me.確定数字配置ToolStripMenuItem.Name = "確定数字配置ToolStripMenuItem"
        Me.確定数字配置ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.確定数字配置ToolStripMenuItem.Text = "確定数字配置"
        Me.確定数字配置ToolStripMenuItem.Visible = False
        '
        '一括数字配置ToolStripMenuItem
        '
        Me.一括数字配置ToolStripMenuItem.Name = "一括数字配置ToolStripMenuItem"
        Me.一括数字配置ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.一括数字配置ToolStripMenuItem.Text = "一括数字配置"
        Me.一括数字配置ToolStripMenuItem.Visible = False
        '
        '表示ToolStripMenuItem
        '
        Me.表示ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.全画面表示ToolStripMenuItem, Me.ヒント表示ToolStripMenuItem})
        Me.表示ToolStripMenuItem.Name = "表示ToolStripMenuItem"
        Me.表示ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.表示ToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.表示ToolStripMenuItem.Text = "表示"
        '
        '全画面表示ToolStripMenuItem
        '
        Me.全画面表示ToolStripMenuItem.Name = "全画面表示ToolStripMenuItem"
        Me.全画面表示ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.全画面表示ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.全画面表示ToolStripMenuItem.Text = "全画面表示"
        '
        'ヒント表示ToolStripMenuItem
        '
        Me.ヒント表示ToolStripMenuItem.Name = "ヒント表示ToolStripMenuItem"
        Me.ヒント表示ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.ヒント表示ToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ヒント表示ToolStripMenuItem.Text = "ヒント表示"
        '
        '問題ToolStripMenuItem
        '
        Me.問題ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.作成ToolStripMenuItem1, Me.再作成ToolStripMenuItem, Me.面追加ToolStripMenuItem, Me.面削除ToolStripMenuItem, Me.問題確定ToolStripMenuItem})
        Me.問題ToolStripMenuItem.Name = "問題ToolStripMenuItem"
        Me.問題ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.問題ToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.問題ToolStripMenuItem.Text = "問題"
        '
        '作成ToolStripMenuItem1
        '
        Me.作成ToolStripMenuItem1.Name = "作成ToolStripMenuItem1"
        Me.作成ToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.作成ToolStripMenuItem1.Size = New System.Drawing.Size(145, 22)
        Me.作成ToolStripMenuItem1.Text = "作成"
        '
        '再作成ToolStripMenuItem
        '
        Me.再作成ToolStripMenuItem.Name = "再作成ToolStripMenuItem"
        Me.再作成ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.再作成ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.再作成ToolStripMenuItem.Text = "再作成"
        '
        '面追加ToolStripMenuItem
        '
        Me.面追加ToolStripMenuItem.Name = "面追加ToolStripMenuItem"
        Me.面追加ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.面追加ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.面追加ToolStripMenuItem.Text = "面追加"
        '
        '面削除ToolStripMenuItem
        '
        Me.面削除ToolStripMenuItem.Name = "面削除ToolStripMenuItem"
        Me.面削除ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.面削除ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.面削除ToolStripMenuItem.Text = "面削除"
        '
        '問題確定ToolStripMenuItem
        '
        Me.問題確定ToolStripMenuItem.Name = "問題確定ToolStripMenuItem"
        Me.問題確定ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.問題確定ToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.問題確定ToolStripMenuItem.Text = "確定"
        '
        '情報ToolStripMenuItem
        '
        Me.情報ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.バージョンToolStripMenuItem, Me.ヘルプToolStripMenuItem})
        Me.情報ToolStripMenuItem.Name = "情報ToolStripMenuItem"
        Me.情報ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.情報ToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.情報ToolStripMenuItem.Text = "ヘルプ"
        '
        'バージョンToolStripMenuItem
        '
        Me.バージョンToolStripMenuItem.Name = "バージョンToolStripMenuItem"
        Me.バージョンToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.バージョンToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.バージョンToolStripMenuItem.Text = "バージョン"
        '
        'ヘルプToolStripMenuItem
        '
        Me.ヘルプToolStripMenuItem.Name = "ヘルプToolStripMenuItem"
        Me.ヘルプToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.ヘルプToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.ヘルプToolStripMenuItem.Text = "ヘルプの表示"
        '
        'Label_hyouji
        '
        Me.Label_hyouji.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_hyouji.Location = New System.Drawing.Point(12, 27)
        Me.Label_hyouji.Name = "Label_hyouji"
        Me.Label_hyouji.Size = New System.Drawing.Size(97, 27)
        Me.Label_hyouji.TabIndex = 9
        Me.Label_hyouji.Text = "設定中"
        Me.Label_hyouji.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.RestoreDirectory = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Timer_blink
        '
        Me.Timer_blink.Interval = 500
        '
        'Button_next
        '
        Me.Button_next.Enabled = False
        Me.Button_next.Location = New System.Drawing.Point(12, 27)
        Me.Button_next.Name = "Button_next"
        Me.Button_next.Size = New System.Drawing.Size(97, 30)
        Me.Button_next.TabIndex = 32
        Me.Button_next.Text = "確定数字配置"
        Me.Button_next.UseVisualStyleBackColor = True
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.FileName = "OpenFileDialog1"
        '
        'SaveFileDialog2
        '
        Me.SaveFileDialog2.RestoreDirectory = True
        '
        'Button_nextall
        '
        Me.Button_nextall.Enabled = False
        Me.Button_nextall.Location = New System.Drawing.Point(12, 57)
        Me.Button_nextall.Name = "Button_nextall"
        Me.Button_nextall.Size = New System.Drawing.Size(97, 30)
        Me.Button_nextall.TabIndex = 32
        Me.Button_nextall.Text = "一括数字配置"
        Me.Button_nextall.UseVisualStyleBackColor = True
        '
        'Timer_DblClick
        '
        '
        'Label_keikoku
        '
        Me.Label_keikoku.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_keikoku.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label_keikoku.ForeColor = System.Drawing.Color.Red
        Me.Label_keikoku.Location = New System.Drawing.Point(13, 92)
        Me.Label_keikoku.Name = "Label_keikoku"
        Me.Label_keikoku.Size = New System.Drawing.Size(81, 32)
        Me.Label_keikoku.TabIndex = 33
        Me.Label_keikoku.Text = "Warning!"
        Me.Label_keikoku.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label_keikoku.Visible = False
        '
        'U_key1
        '
        Me.U_key1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.U_key1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.U_key1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.U_key1.hyouji = False
        Me.U_key1.Location = New System.Drawing.Point(-1, 206)
        Me.U_key1.Name = "U_key1"
        Me.U_key1.proccell = New System.Drawing.Point(0, 0)
        Me.U_key1.Size = New System.Drawing.Size(72, 106)
        Me.U_key1.TabIndex = 30
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(542, 516)
        Me.Controls.Add(Me.Label_keikoku)
        Me.Controls.Add(Me.Button_nextall)
        Me.Controls.Add(Me.Button_next)
        Me.Controls.Add(Me.U_key1)
        Me.Controls.Add(Me.Label_hyouji)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ナンプレエイド"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 開くToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 問題保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 終了ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 設定ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 最初からToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 編集確定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 入力クリアToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 情報ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label_hyouji As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer_blink As System.Windows.Forms.Timer
    Friend WithEvents Button_next As System.Windows.Forms.Button
    Friend WithEvents 確定数字配置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents バージョンToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents U_key1 As Numplaaid.U_key
    Friend WithEvents ヘルプToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Button_nextall As System.Windows.Forms.Button
    Friend WithEvents 一括数字配置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 問題ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 作成ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 面追加ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 問題確定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 再作成ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 面削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヒント表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全画面表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer_DblClick As System.Windows.Forms.Timer
    Friend WithEvents Label_keikoku As System.Windows.Forms.Label

End Class
