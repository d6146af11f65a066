<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FT
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FT))
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.繁殖料理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.温暖料理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.寒冷料理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerW = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon2 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Label = New System.Windows.Forms.Label()
        Me.ContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer
        '
        Me.Timer.Enabled = True
        Me.Timer.Interval = 1000
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.ContextMenu
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Text = "ファンゴタイマー"
        Me.NotifyIcon.Visible = True
        '
        'ContextMenu
        '
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.終了ToolStripMenuItem, Me.ToolStripSeparator1, Me.繁殖料理ToolStripMenuItem, Me.温暖料理ToolStripMenuItem, Me.寒冷料理ToolStripMenuItem})
        Me.ContextMenu.Name = "ContextMenu"
        Me.ContextMenu.Size = New System.Drawing.Size(119, 98)
        '
        '終了ToolStripMenuItem
        '
        Me.終了ToolStripMenuItem.Name = "終了ToolStripMenuItem"
        Me.終了ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.終了ToolStripMenuItem.Text = "終了"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(115, 6)
        '
        '繁殖料理ToolStripMenuItem
        '
        Me.繁殖料理ToolStripMenuItem.Name = "繁殖料理ToolStripMenuItem"
        Me.繁殖料理ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.繁殖料理ToolStripMenuItem.Text = "繁殖料理"
        '
        '温暖料理ToolStripMenuItem
        '
        Me.温暖料理ToolStripMenuItem.Name = "温暖料理ToolStripMenuItem"
        Me.温暖料理ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.温暖料理ToolStripMenuItem.Text = "温暖料理"
        '
        '寒冷料理ToolStripMenuItem
        '
        Me.寒冷料理ToolStripMenuItem.Name = "寒冷料理ToolStripMenuItem"
        Me.寒冷料理ToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.寒冷料理ToolStripMenuItem.Text = "寒冷料理"
        '
        'TimerW
        '
        Me.TimerW.Enabled = True
        '
        'NotifyIcon2
        '
        Me.NotifyIcon2.ContextMenuStrip = Me.ContextMenu
        Me.NotifyIcon2.Icon = CType(resources.GetObject("NotifyIcon2.Icon"), System.Drawing.Icon)
        Me.NotifyIcon2.Text = "ファンゴタイマー"
        '
        'Label
        '
        Me.Label.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label.Location = New System.Drawing.Point(0, 0)
        Me.Label.Margin = New System.Windows.Forms.Padding(0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(200, 24)
        Me.Label.TabIndex = 1
        Me.Label.Text = "Label1"
        '
        'FT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(200, 308)
        Me.Controls.Add(Me.Label)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FT"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form2"
        Me.TopMost = True
        Me.ContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents TimerW As System.Windows.Forms.Timer
    Friend WithEvents ContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 終了ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 繁殖料理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 温暖料理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 寒冷料理ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIcon2 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Label As System.Windows.Forms.Label

End Class
