<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWin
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.PopupMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SyncMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetupMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopupMenu2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CancelMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AniTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SyncTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TKTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PopupMenu.SuspendLayout()
        Me.PopupMenu2.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.PopupMenu
        Me.NotifyIcon.Visible = True
        '
        'PopupMenu
        '
        Me.PopupMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SyncMenu, Me.SetupMenu, Me.RestoreMenu, Me.ExitMenu})
        Me.PopupMenu.Name = "PopupMenu"
        '
        'SyncMenu
        '
        Me.SyncMenu.Name = "SyncMenu"
        Me.SyncMenu.Text = "今すぐ同期(&S)"
        '
        'SetupMenu
        '
        Me.SetupMenu.Name = "SetupMenu"
        Me.SetupMenu.Text = "設定(&C)..."
        '
        'RestoreMenu
        '
        Me.RestoreMenu.Name = "RestoreMenu"
        Me.RestoreMenu.Text = "バックアップから復元(&R)..."
        '
        'ExitMenu
        '
        Me.ExitMenu.Name = "ExitMenu"
        Me.ExitMenu.Text = "終了(&X)"
        '
        'PopupMenu2
        '
        Me.PopupMenu2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CancelMenu})
        Me.PopupMenu2.Name = "PopupMenu2"
        '
        'CancelMenu
        '
        Me.CancelMenu.Name = "CancelMenu"
        Me.CancelMenu.Text = "同期を中断(&A)"
        '
        'AniTimer
        '
        Me.AniTimer.Interval = 200
        '
        'SyncTimer
        '
        '
        'TKTimer
        '
        Me.TKTimer.Interval = 5000
        '
        'MainWin
        '
        Me.ClientSize = New System.Drawing.Size(120, 40)
        Me.Name = "MainWin"
        Me.ShowInTaskbar = False
        Me.PopupMenu.ResumeLayout(False)
        Me.PopupMenu2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents PopupMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SyncMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetupMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopupMenu2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CancelMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AniTimer As System.Windows.Forms.Timer
    Friend WithEvents SyncTimer As System.Windows.Forms.Timer
    Friend WithEvents TKTimer As System.Windows.Forms.Timer
End Class
