<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestoreWin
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OkKey = New System.Windows.Forms.Button()
        Me.CloseKey = New System.Windows.Forms.Button()
        Me.PreKey = New System.Windows.Forms.Button()
        Me.HelpKey = New System.Windows.Forms.Button()
        Me.ScaleLabel = New System.Windows.Forms.Label()
        Me.BackupView = New System.Windows.Forms.ListView()
        Me.Dummy = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "バックアップ一覧(&L)"
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(40, 202)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(94, 23)
        Me.OkKey.TabIndex = 2
        Me.OkKey.Text = "復元する"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CloseKey
        '
        Me.CloseKey.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseKey.Location = New System.Drawing.Point(240, 202)
        Me.CloseKey.Name = "CloseKey"
        Me.CloseKey.Size = New System.Drawing.Size(94, 23)
        Me.CloseKey.TabIndex = 4
        Me.CloseKey.Text = "閉じる"
        Me.CloseKey.UseVisualStyleBackColor = True
        '
        'PreKey
        '
        Me.PreKey.Location = New System.Drawing.Point(140, 202)
        Me.PreKey.Name = "PreKey"
        Me.PreKey.Size = New System.Drawing.Size(94, 23)
        Me.PreKey.TabIndex = 3
        Me.PreKey.Text = "プレビュー(&P)..."
        Me.PreKey.UseVisualStyleBackColor = True
        '
        'HelpKey
        '
        Me.HelpKey.Location = New System.Drawing.Point(340, 202)
        Me.HelpKey.Name = "HelpKey"
        Me.HelpKey.Size = New System.Drawing.Size(94, 23)
        Me.HelpKey.TabIndex = 5
        Me.HelpKey.Text = "ヘルプ(&H)"
        Me.HelpKey.UseVisualStyleBackColor = True
        '
        'ScaleLabel
        '
        Me.ScaleLabel.AutoSize = True
        Me.ScaleLabel.Location = New System.Drawing.Point(374, 9)
        Me.ScaleLabel.Name = "ScaleLabel"
        Me.ScaleLabel.Size = New System.Drawing.Size(60, 12)
        Me.ScaleLabel.TabIndex = 7
        Me.ScaleLabel.Text = "ScaleLabel"
        Me.ScaleLabel.Visible = False
        '
        'BackupView
        '
        Me.BackupView.FullRowSelect = True
        Me.BackupView.GridLines = True
        Me.BackupView.HideSelection = False
        Me.BackupView.Location = New System.Drawing.Point(12, 24)
        Me.BackupView.MultiSelect = False
        Me.BackupView.Name = "BackupView"
        Me.BackupView.Size = New System.Drawing.Size(422, 172)
        Me.BackupView.TabIndex = 1
        Me.BackupView.UseCompatibleStateImageBehavior = False
        Me.BackupView.View = System.Windows.Forms.View.Details
        '
        'Dummy
        '
        Me.Dummy.AutoSize = True
        Me.Dummy.Location = New System.Drawing.Point(148, 9)
        Me.Dummy.Name = "Dummy"
        Me.Dummy.Size = New System.Drawing.Size(38, 12)
        Me.Dummy.TabIndex = 6
        Me.Dummy.Text = "Label2"
        Me.Dummy.Visible = False
        '
        'RestoreWin
        '
        Me.AcceptButton = Me.OkKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseKey
        Me.ClientSize = New System.Drawing.Size(454, 225)
        Me.Controls.Add(Me.Dummy)
        Me.Controls.Add(Me.BackupView)
        Me.Controls.Add(Me.ScaleLabel)
        Me.Controls.Add(Me.HelpKey)
        Me.Controls.Add(Me.PreKey)
        Me.Controls.Add(Me.CloseKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RestoreWin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CloseKey As System.Windows.Forms.Button
    Friend WithEvents PreKey As System.Windows.Forms.Button
    Friend WithEvents HelpKey As System.Windows.Forms.Button
    Friend WithEvents ScaleLabel As System.Windows.Forms.Label
    Friend WithEvents BackupView As System.Windows.Forms.ListView
    Friend WithEvents Dummy As System.Windows.Forms.Label
End Class
