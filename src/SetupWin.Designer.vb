<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupWin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupWin))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SetupTree = New System.Windows.Forms.TreeView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MakeAddressKey = New System.Windows.Forms.Button()
        Me.SetupIDKey = New System.Windows.Forms.Button()
        Me.RegInfoLabel = New System.Windows.Forms.Label()
        Me.GoogleAccount = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OkKey = New System.Windows.Forms.Button()
        Me.CancelKey = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DLablel = New System.Windows.Forms.Label()
        Me.HelpKey = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ViewItemList7 = New System.Windows.Forms.ComboBox()
        Me.ViewItemLabel7 = New System.Windows.Forms.Label()
        Me.ViewItemList6 = New System.Windows.Forms.ComboBox()
        Me.ViewItemLabel6 = New System.Windows.Forms.Label()
        Me.ViewItemList5 = New System.Windows.Forms.ComboBox()
        Me.ViewItemLabel5 = New System.Windows.Forms.Label()
        Me.ViewItemList4 = New System.Windows.Forms.ComboBox()
        Me.ViewItemLabel4 = New System.Windows.Forms.Label()
        Me.ViewItemList3 = New System.Windows.Forms.ComboBox()
        Me.ViewItemLabel3 = New System.Windows.Forms.Label()
        Me.ViewItemList2 = New System.Windows.Forms.ComboBox()
        Me.ViewItemLabel2 = New System.Windows.Forms.Label()
        Me.ViewItemList1 = New System.Windows.Forms.ComboBox()
        Me.ViewItemLabel1 = New System.Windows.Forms.Label()
        Me.ScaleLabel = New System.Windows.Forms.Label()
        Me.HP = New System.Windows.Forms.HelpProvider()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupSortOpt = New System.Windows.Forms.CheckBox()
        Me.StartUpSyncOpt = New System.Windows.Forms.CheckBox()
        Me.StartUpOpt = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GoogleSyncTimeOpt = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GoogleSyncOpt = New System.Windows.Forms.CheckBox()
        Me.TKRunSyncOpt = New System.Windows.Forms.CheckBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.EnglishModeOpt = New System.Windows.Forms.CheckBox()
        Me.SKey = New System.Windows.Forms.Button()
        Me.InfoErrorLogLabel = New System.Windows.Forms.Label()
        Me.InfoErrorLogFolder = New System.Windows.Forms.TextBox()
        Me.InfoErrorLogOpt = New System.Windows.Forms.CheckBox()
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.HttpLogOpt = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.GoogleSyncTimeOpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "設定項目(&L)"
        '
        'SetupTree
        '
        Me.SetupTree.HideSelection = False
        Me.SetupTree.Location = New System.Drawing.Point(12, 24)
        Me.SetupTree.Name = "SetupTree"
        Me.SetupTree.Size = New System.Drawing.Size(150, 191)
        Me.SetupTree.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.MakeAddressKey)
        Me.Panel1.Controls.Add(Me.SetupIDKey)
        Me.Panel1.Controls.Add(Me.RegInfoLabel)
        Me.Panel1.Controls.Add(Me.GoogleAccount)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(12, 250)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(104, 114)
        Me.Panel1.TabIndex = 3
        '
        'MakeAddressKey
        '
        Me.MakeAddressKey.Location = New System.Drawing.Point(60, 99)
        Me.MakeAddressKey.Name = "MakeAddressKey"
        Me.MakeAddressKey.Size = New System.Drawing.Size(201, 23)
        Me.MakeAddressKey.TabIndex = 5
        Me.MakeAddressKey.Text = "外部アドレス帳用のファイルの更新(&A)"
        Me.MakeAddressKey.UseVisualStyleBackColor = True
        '
        'SetupIDKey
        '
        Me.SetupIDKey.Location = New System.Drawing.Point(60, 70)
        Me.SetupIDKey.Name = "SetupIDKey"
        Me.SetupIDKey.Size = New System.Drawing.Size(107, 23)
        Me.SetupIDKey.TabIndex = 2
        Me.SetupIDKey.Text = "Googleアカウントにアクセス許可を行う(&R)"
        Me.SetupIDKey.UseVisualStyleBackColor = True
        '
        'RegInfoLabel
        '
        Me.RegInfoLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RegInfoLabel.Location = New System.Drawing.Point(18, 143)
        Me.RegInfoLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.RegInfoLabel.Name = "RegInfoLabel"
        Me.RegInfoLabel.Padding = New System.Windows.Forms.Padding(5)
        Me.RegInfoLabel.Size = New System.Drawing.Size(291, 43)
        Me.RegInfoLabel.TabIndex = 4
        '
        'GoogleAccount
        '
        Me.GoogleAccount.BackColor = System.Drawing.SystemColors.Window
        Me.GoogleAccount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GoogleAccount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GoogleAccount.Location = New System.Drawing.Point(18, 21)
        Me.GoogleAccount.Name = "GoogleAccount"
        Me.GoogleAccount.Size = New System.Drawing.Size(179, 46)
        Me.GoogleAccount.TabIndex = 1
        Me.GoogleAccount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(177, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "アクセス許可済みのGoogleアカウント"
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(246, 221)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(75, 23)
        Me.OkKey.TabIndex = 7
        Me.OkKey.Text = "ＯＫ"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelKey.Location = New System.Drawing.Point(327, 221)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 23)
        Me.CancelKey.TabIndex = 8
        Me.CancelKey.Text = "キャンセル"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label3.Location = New System.Drawing.Point(113, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Label3"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DLablel
        '
        Me.DLablel.AutoSize = True
        Me.DLablel.Location = New System.Drawing.Point(184, 232)
        Me.DLablel.Name = "DLablel"
        Me.DLablel.Size = New System.Drawing.Size(38, 12)
        Me.DLablel.TabIndex = 10
        Me.DLablel.Text = "Label5"
        Me.DLablel.Visible = False
        '
        'HelpKey
        '
        Me.HelpKey.Location = New System.Drawing.Point(408, 221)
        Me.HelpKey.Name = "HelpKey"
        Me.HelpKey.Size = New System.Drawing.Size(75, 23)
        Me.HelpKey.TabIndex = 9
        Me.HelpKey.Text = "ヘルプ(&H)"
        Me.HelpKey.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.ViewItemList7)
        Me.Panel2.Controls.Add(Me.ViewItemLabel7)
        Me.Panel2.Controls.Add(Me.ViewItemList6)
        Me.Panel2.Controls.Add(Me.ViewItemLabel6)
        Me.Panel2.Controls.Add(Me.ViewItemList5)
        Me.Panel2.Controls.Add(Me.ViewItemLabel5)
        Me.Panel2.Controls.Add(Me.ViewItemList4)
        Me.Panel2.Controls.Add(Me.ViewItemLabel4)
        Me.Panel2.Controls.Add(Me.ViewItemList3)
        Me.Panel2.Controls.Add(Me.ViewItemLabel3)
        Me.Panel2.Controls.Add(Me.ViewItemList2)
        Me.Panel2.Controls.Add(Me.ViewItemLabel2)
        Me.Panel2.Controls.Add(Me.ViewItemList1)
        Me.Panel2.Controls.Add(Me.ViewItemLabel1)
        Me.Panel2.Location = New System.Drawing.Point(134, 265)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(105, 99)
        Me.Panel2.TabIndex = 4
        '
        'ViewItemList7
        '
        Me.ViewItemList7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewItemList7.FormattingEnabled = True
        Me.ViewItemList7.Location = New System.Drawing.Point(56, 164)
        Me.ViewItemList7.Name = "ViewItemList7"
        Me.ViewItemList7.Size = New System.Drawing.Size(121, 20)
        Me.ViewItemList7.TabIndex = 13
        '
        'ViewItemLabel7
        '
        Me.ViewItemLabel7.AutoSize = True
        Me.ViewItemLabel7.Location = New System.Drawing.Point(7, 165)
        Me.ViewItemLabel7.Name = "ViewItemLabel7"
        Me.ViewItemLabel7.Size = New System.Drawing.Size(51, 12)
        Me.ViewItemLabel7.TabIndex = 12
        Me.ViewItemLabel7.Text = "備考7(&7):"
        '
        'ViewItemList6
        '
        Me.ViewItemList6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewItemList6.FormattingEnabled = True
        Me.ViewItemList6.Location = New System.Drawing.Point(56, 136)
        Me.ViewItemList6.Name = "ViewItemList6"
        Me.ViewItemList6.Size = New System.Drawing.Size(121, 20)
        Me.ViewItemList6.TabIndex = 11
        '
        'ViewItemLabel6
        '
        Me.ViewItemLabel6.AutoSize = True
        Me.ViewItemLabel6.Location = New System.Drawing.Point(7, 139)
        Me.ViewItemLabel6.Name = "ViewItemLabel6"
        Me.ViewItemLabel6.Size = New System.Drawing.Size(51, 12)
        Me.ViewItemLabel6.TabIndex = 10
        Me.ViewItemLabel6.Text = "備考6(&6):"
        '
        'ViewItemList5
        '
        Me.ViewItemList5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewItemList5.FormattingEnabled = True
        Me.ViewItemList5.Location = New System.Drawing.Point(56, 110)
        Me.ViewItemList5.Name = "ViewItemList5"
        Me.ViewItemList5.Size = New System.Drawing.Size(121, 20)
        Me.ViewItemList5.TabIndex = 9
        '
        'ViewItemLabel5
        '
        Me.ViewItemLabel5.AutoSize = True
        Me.ViewItemLabel5.Location = New System.Drawing.Point(7, 113)
        Me.ViewItemLabel5.Name = "ViewItemLabel5"
        Me.ViewItemLabel5.Size = New System.Drawing.Size(51, 12)
        Me.ViewItemLabel5.TabIndex = 8
        Me.ViewItemLabel5.Text = "備考5(&5):"
        '
        'ViewItemList4
        '
        Me.ViewItemList4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewItemList4.FormattingEnabled = True
        Me.ViewItemList4.Location = New System.Drawing.Point(56, 84)
        Me.ViewItemList4.Name = "ViewItemList4"
        Me.ViewItemList4.Size = New System.Drawing.Size(121, 20)
        Me.ViewItemList4.TabIndex = 7
        '
        'ViewItemLabel4
        '
        Me.ViewItemLabel4.AutoSize = True
        Me.ViewItemLabel4.Location = New System.Drawing.Point(7, 87)
        Me.ViewItemLabel4.Name = "ViewItemLabel4"
        Me.ViewItemLabel4.Size = New System.Drawing.Size(51, 12)
        Me.ViewItemLabel4.TabIndex = 6
        Me.ViewItemLabel4.Text = "備考4(&4):"
        '
        'ViewItemList3
        '
        Me.ViewItemList3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewItemList3.FormattingEnabled = True
        Me.ViewItemList3.Location = New System.Drawing.Point(56, 58)
        Me.ViewItemList3.Name = "ViewItemList3"
        Me.ViewItemList3.Size = New System.Drawing.Size(121, 20)
        Me.ViewItemList3.TabIndex = 5
        '
        'ViewItemLabel3
        '
        Me.ViewItemLabel3.AutoSize = True
        Me.ViewItemLabel3.Location = New System.Drawing.Point(7, 61)
        Me.ViewItemLabel3.Name = "ViewItemLabel3"
        Me.ViewItemLabel3.Size = New System.Drawing.Size(51, 12)
        Me.ViewItemLabel3.TabIndex = 4
        Me.ViewItemLabel3.Text = "備考3(&3):"
        '
        'ViewItemList2
        '
        Me.ViewItemList2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewItemList2.FormattingEnabled = True
        Me.ViewItemList2.Location = New System.Drawing.Point(56, 32)
        Me.ViewItemList2.Name = "ViewItemList2"
        Me.ViewItemList2.Size = New System.Drawing.Size(121, 20)
        Me.ViewItemList2.TabIndex = 3
        '
        'ViewItemLabel2
        '
        Me.ViewItemLabel2.AutoSize = True
        Me.ViewItemLabel2.Location = New System.Drawing.Point(7, 35)
        Me.ViewItemLabel2.Name = "ViewItemLabel2"
        Me.ViewItemLabel2.Size = New System.Drawing.Size(51, 12)
        Me.ViewItemLabel2.TabIndex = 2
        Me.ViewItemLabel2.Text = "備考2(&2):"
        '
        'ViewItemList1
        '
        Me.ViewItemList1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewItemList1.FormattingEnabled = True
        Me.ViewItemList1.Location = New System.Drawing.Point(56, 6)
        Me.ViewItemList1.Name = "ViewItemList1"
        Me.ViewItemList1.Size = New System.Drawing.Size(121, 20)
        Me.ViewItemList1.TabIndex = 1
        '
        'ViewItemLabel1
        '
        Me.ViewItemLabel1.AutoSize = True
        Me.ViewItemLabel1.Location = New System.Drawing.Point(7, 9)
        Me.ViewItemLabel1.Name = "ViewItemLabel1"
        Me.ViewItemLabel1.Size = New System.Drawing.Size(45, 12)
        Me.ViewItemLabel1.TabIndex = 0
        Me.ViewItemLabel1.Text = "備考(&1):"
        '
        'ScaleLabel
        '
        Me.ScaleLabel.AutoSize = True
        Me.ScaleLabel.Location = New System.Drawing.Point(509, 465)
        Me.ScaleLabel.Name = "ScaleLabel"
        Me.ScaleLabel.Size = New System.Drawing.Size(60, 12)
        Me.ScaleLabel.TabIndex = 11
        Me.ScaleLabel.Text = "ScaleLabel"
        Me.ScaleLabel.Visible = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.Controls.Add(Me.GroupSortOpt)
        Me.Panel3.Controls.Add(Me.StartUpSyncOpt)
        Me.Panel3.Controls.Add(Me.StartUpOpt)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.GoogleSyncTimeOpt)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.GoogleSyncOpt)
        Me.Panel3.Controls.Add(Me.TKRunSyncOpt)
        Me.Panel3.Location = New System.Drawing.Point(168, 25)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(315, 190)
        Me.Panel3.TabIndex = 5
        '
        'GroupSortOpt
        '
        Me.GroupSortOpt.AutoSize = True
        Me.GroupSortOpt.Location = New System.Drawing.Point(16, 116)
        Me.GroupSortOpt.Name = "GroupSortOpt"
        Me.GroupSortOpt.Size = New System.Drawing.Size(262, 16)
        Me.GroupSortOpt.TabIndex = 7
        Me.GroupSortOpt.Text = "連絡先情報保存時にグループ情報をソートする(&G)"
        Me.GroupSortOpt.UseVisualStyleBackColor = True
        '
        'StartUpSyncOpt
        '
        Me.StartUpSyncOpt.AutoSize = True
        Me.StartUpSyncOpt.Enabled = False
        Me.StartUpSyncOpt.Location = New System.Drawing.Point(43, 30)
        Me.StartUpSyncOpt.Name = "StartUpSyncOpt"
        Me.StartUpSyncOpt.Size = New System.Drawing.Size(161, 16)
        Me.StartUpSyncOpt.TabIndex = 1
        Me.StartUpSyncOpt.Text = "起動時に同期処理も行う(D)"
        Me.StartUpSyncOpt.UseVisualStyleBackColor = True
        '
        'StartUpOpt
        '
        Me.StartUpOpt.AutoSize = True
        Me.StartUpOpt.Location = New System.Drawing.Point(16, 16)
        Me.StartUpOpt.Name = "StartUpOpt"
        Me.StartUpOpt.Size = New System.Drawing.Size(197, 16)
        Me.StartUpOpt.TabIndex = 0
        Me.StartUpOpt.Text = "Windows起動時に自動起動する(&W)"
        Me.StartUpOpt.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(247, 93)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(17, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "分"
        '
        'GoogleSyncTimeOpt
        '
        Me.GoogleSyncTimeOpt.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.GoogleSyncTimeOpt.Location = New System.Drawing.Point(195, 91)
        Me.GoogleSyncTimeOpt.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.GoogleSyncTimeOpt.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.GoogleSyncTimeOpt.Name = "GoogleSyncTimeOpt"
        Me.GoogleSyncTimeOpt.Size = New System.Drawing.Size(46, 19)
        Me.GoogleSyncTimeOpt.TabIndex = 5
        Me.GoogleSyncTimeOpt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.GoogleSyncTimeOpt.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(41, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(148, 12)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "同期処理を実行する間隔(&M):"
        '
        'GoogleSyncOpt
        '
        Me.GoogleSyncOpt.AutoSize = True
        Me.GoogleSyncOpt.Location = New System.Drawing.Point(16, 74)
        Me.GoogleSyncOpt.Name = "GoogleSyncOpt"
        Me.GoogleSyncOpt.Size = New System.Drawing.Size(206, 16)
        Me.GoogleSyncOpt.TabIndex = 3
        Me.GoogleSyncOpt.Text = "定期的にGoogle連絡先と同期する(&S)"
        Me.GoogleSyncOpt.UseVisualStyleBackColor = True
        '
        'TKRunSyncOpt
        '
        Me.TKRunSyncOpt.AutoSize = True
        Me.TKRunSyncOpt.Location = New System.Drawing.Point(16, 52)
        Me.TKRunSyncOpt.Name = "TKRunSyncOpt"
        Me.TKRunSyncOpt.Size = New System.Drawing.Size(194, 16)
        Me.TKRunSyncOpt.TabIndex = 2
        Me.TKRunSyncOpt.Text = "秀丸メールが終了したら終了する(&E)"
        Me.TKRunSyncOpt.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Control
        Me.Panel4.Controls.Add(Me.HttpLogOpt)
        Me.Panel4.Controls.Add(Me.EnglishModeOpt)
        Me.Panel4.Controls.Add(Me.SKey)
        Me.Panel4.Controls.Add(Me.InfoErrorLogLabel)
        Me.Panel4.Controls.Add(Me.InfoErrorLogFolder)
        Me.Panel4.Controls.Add(Me.InfoErrorLogOpt)
        Me.Panel4.Location = New System.Drawing.Point(268, 259)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(315, 190)
        Me.Panel4.TabIndex = 6
        '
        'EnglishModeOpt
        '
        Me.EnglishModeOpt.AutoSize = True
        Me.EnglishModeOpt.Location = New System.Drawing.Point(16, 87)
        Me.EnglishModeOpt.Name = "EnglishModeOpt"
        Me.EnglishModeOpt.Size = New System.Drawing.Size(174, 16)
        Me.EnglishModeOpt.TabIndex = 5
        Me.EnglishModeOpt.Text = "英語モード / English Mode(&U)"
        Me.EnglishModeOpt.UseVisualStyleBackColor = True
        '
        'SKey
        '
        Me.SKey.Location = New System.Drawing.Point(278, 33)
        Me.SKey.Name = "SKey"
        Me.SKey.Size = New System.Drawing.Size(19, 19)
        Me.SKey.TabIndex = 3
        Me.SKey.Text = "..."
        Me.SKey.UseVisualStyleBackColor = True
        '
        'InfoErrorLogLabel
        '
        Me.InfoErrorLogLabel.AutoSize = True
        Me.InfoErrorLogLabel.Location = New System.Drawing.Point(35, 38)
        Me.InfoErrorLogLabel.Name = "InfoErrorLogLabel"
        Me.InfoErrorLogLabel.Size = New System.Drawing.Size(58, 12)
        Me.InfoErrorLogLabel.TabIndex = 1
        Me.InfoErrorLogLabel.Text = "出力先(&F):"
        '
        'InfoErrorLogFolder
        '
        Me.InfoErrorLogFolder.BackColor = System.Drawing.SystemColors.Control
        Me.InfoErrorLogFolder.Location = New System.Drawing.Point(95, 34)
        Me.InfoErrorLogFolder.Name = "InfoErrorLogFolder"
        Me.InfoErrorLogFolder.ReadOnly = True
        Me.InfoErrorLogFolder.Size = New System.Drawing.Size(177, 19)
        Me.InfoErrorLogFolder.TabIndex = 2
        '
        'InfoErrorLogOpt
        '
        Me.InfoErrorLogOpt.AutoSize = True
        Me.InfoErrorLogOpt.Location = New System.Drawing.Point(16, 16)
        Me.InfoErrorLogOpt.Name = "InfoErrorLogOpt"
        Me.InfoErrorLogOpt.Size = New System.Drawing.Size(136, 16)
        Me.InfoErrorLogOpt.TabIndex = 0
        Me.InfoErrorLogOpt.Text = "エラーログを出力する(&E)"
        Me.InfoErrorLogOpt.UseVisualStyleBackColor = True
        '
        'HttpLogOpt
        '
        Me.HttpLogOpt.AutoSize = True
        Me.HttpLogOpt.Location = New System.Drawing.Point(37, 61)
        Me.HttpLogOpt.Name = "HttpLogOpt"
        Me.HttpLogOpt.Size = New System.Drawing.Size(202, 16)
        Me.HttpLogOpt.TabIndex = 4
        Me.HttpLogOpt.Text = "Googleとのやりとり記録も出力する(&F)"
        Me.HttpLogOpt.UseVisualStyleBackColor = True
        '
        'SetupWin
        '
        Me.AcceptButton = Me.OkKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelKey
        Me.ClientSize = New System.Drawing.Size(607, 501)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.ScaleLabel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.HelpKey)
        Me.Controls.Add(Me.DLablel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SetupTree)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupWin"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.Text = "設定"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.GoogleSyncTimeOpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SetupTree As System.Windows.Forms.TreeView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GoogleAccount As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RegInfoLabel As System.Windows.Forms.Label
    Friend WithEvents SetupIDKey As System.Windows.Forms.Button
    Friend WithEvents DLablel As System.Windows.Forms.Label
    Friend WithEvents HelpKey As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ViewItemList6 As System.Windows.Forms.ComboBox
    Friend WithEvents ViewItemLabel6 As System.Windows.Forms.Label
    Friend WithEvents ViewItemList5 As System.Windows.Forms.ComboBox
    Friend WithEvents ViewItemLabel5 As System.Windows.Forms.Label
    Friend WithEvents ViewItemList4 As System.Windows.Forms.ComboBox
    Friend WithEvents ViewItemLabel4 As System.Windows.Forms.Label
    Friend WithEvents ViewItemList3 As System.Windows.Forms.ComboBox
    Friend WithEvents ViewItemLabel3 As System.Windows.Forms.Label
    Friend WithEvents ViewItemList2 As System.Windows.Forms.ComboBox
    Friend WithEvents ViewItemLabel2 As System.Windows.Forms.Label
    Friend WithEvents ViewItemList1 As System.Windows.Forms.ComboBox
    Friend WithEvents ViewItemLabel1 As System.Windows.Forms.Label
    Friend WithEvents ViewItemList7 As System.Windows.Forms.ComboBox
    Friend WithEvents ViewItemLabel7 As System.Windows.Forms.Label
    Friend WithEvents ScaleLabel As System.Windows.Forms.Label
    Friend WithEvents HP As System.Windows.Forms.HelpProvider
    Friend WithEvents MakeAddressKey As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TKRunSyncOpt As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GoogleSyncTimeOpt As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GoogleSyncOpt As System.Windows.Forms.CheckBox
    Friend WithEvents StartUpOpt As System.Windows.Forms.CheckBox
    Friend WithEvents StartUpSyncOpt As System.Windows.Forms.CheckBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents InfoErrorLogFolder As System.Windows.Forms.TextBox
    Friend WithEvents InfoErrorLogOpt As System.Windows.Forms.CheckBox
    Friend WithEvents SKey As System.Windows.Forms.Button
    Friend WithEvents InfoErrorLogLabel As System.Windows.Forms.Label
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupSortOpt As System.Windows.Forms.CheckBox
    Friend WithEvents EnglishModeOpt As System.Windows.Forms.CheckBox
    Friend WithEvents HttpLogOpt As System.Windows.Forms.CheckBox
End Class
