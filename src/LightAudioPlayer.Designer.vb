<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LightAudioPlayer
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LightAudioPlayer))
        Me.メニュー = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ファイルを開くToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.再生ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.一時停止ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.停止ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mp3ファイルを指定 = New System.Windows.Forms.OpenFileDialog()
        Me.メニュー.SuspendLayout()
        Me.SuspendLayout()
        '
        'メニュー
        '
        Me.メニュー.AllowDrop = True
        Me.メニュー.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルを開くToolStripMenuItem, Me.再生ToolStripMenuItem, Me.一時停止ToolStripMenuItem, Me.停止ToolStripMenuItem, Me.終了ToolStripMenuItem})
        Me.メニュー.Name = "メニュー"
        Me.メニュー.Size = New System.Drawing.Size(136, 114)
        '
        'ファイルを開くToolStripMenuItem
        '
        Me.ファイルを開くToolStripMenuItem.Name = "ファイルを開くToolStripMenuItem"
        Me.ファイルを開くToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.ファイルを開くToolStripMenuItem.Text = "ファイルを開く"
        '
        '再生ToolStripMenuItem
        '
        Me.再生ToolStripMenuItem.Name = "再生ToolStripMenuItem"
        Me.再生ToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.再生ToolStripMenuItem.Text = "再生"
        '
        '一時停止ToolStripMenuItem
        '
        Me.一時停止ToolStripMenuItem.Name = "一時停止ToolStripMenuItem"
        Me.一時停止ToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.一時停止ToolStripMenuItem.Text = "一時停止"
        '
        '停止ToolStripMenuItem
        '
        Me.停止ToolStripMenuItem.Name = "停止ToolStripMenuItem"
        Me.停止ToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.停止ToolStripMenuItem.Text = "停止"
        '
        '終了ToolStripMenuItem
        '
        Me.終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        Me.終了ToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.終了ToolStripMenuItem.Text = "終了"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.メニュー
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "LightAudioPlayer"
        Me.NotifyIcon1.Visible = True
        '
        'mp3ファイルを指定
        '
        Me.mp3ファイルを指定.FileName = "mp3file"
        Me.mp3ファイルを指定.ReadOnlyChecked = True
        '
        'LightAudioPlayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 269)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "LightAudioPlayer"
        Me.ShowInTaskbar = False
        Me.Text = "LightAudioPlayer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.メニュー.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents メニュー As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 再生ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents 停止ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 終了ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 一時停止ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mp3ファイルを指定 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ファイルを開くToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
