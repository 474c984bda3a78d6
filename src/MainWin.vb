''' <summary>
''' The tray window. It is never shown: only its NotifyIcon is, with PopupMenu while idle and
''' PopupMenu2 while a sync runs. SyncTimer syncs every GoogleSyncTimeOpt minutes while
''' GoogleSyncOpt is on, and TKTimer ends the program after the mail client closes while
''' TKRunSyncOpt is on.
''' </summary>
Public Class MainWin
    ''' <summary>
    ''' True once the mail client's main window was seen.
    ''' </summary>
    Private mbolTKFound As Boolean = False

    Public Sub New()
        InitializeComponent()
        Me.Icon = My.Resources.gc2
        NotifyIcon.Icon = Me.Icon
        ApplyConfig()
    End Sub

    ''' <summary>
    ''' Menu texts, tray text and timers from psttMainConfig.
    ''' </summary>
    Private Sub ApplyConfig()
        NotifyIcon.Text = pstrMyName
        If psttMainConfig.EnglishModeOpt Then
            SyncMenu.Text = "&Synchronize now"
            SetupMenu.Text = "Setup(&C)..."
            RestoreMenu.Text = "&Restore from backup..."
            ExitMenu.Text = "E&xit"
            CancelMenu.Text = "C&ancel synchronizing"
        Else
            SyncMenu.Text = "今すぐ同期(&S)"
            SetupMenu.Text = "設定(&C)..."
            RestoreMenu.Text = "バックアップから復元(&R)..."
            ExitMenu.Text = "終了(&X)"
            CancelMenu.Text = "同期を中断(&A)"
        End If
        SyncTimer.Enabled = False
        If psttMainConfig.GoogleSyncOpt = 1 And psttMainConfig.GoogleSyncTimeOpt > 0 Then
            SyncTimer.Interval = psttMainConfig.GoogleSyncTimeOpt * 60000
            SyncTimer.Enabled = True
        End If
        TKTimer.Enabled = (psttMainConfig.TKRunSyncOpt = 1)
    End Sub

    '同期を行う(同期中でない場合のみ)
    Public Sub SyncNow()
        If GetSyncFlg() Then Exit Sub
        Synchronized()
    End Sub

    '設定ダイアログを表示する
    Public Sub ShowSetup()
        Using frmSetup As New SetupWin
            frmSetup.ParentHandle = pintHMMHandle
            frmSetup.ShowDialog()
        End Using
        ApplyConfig()
    End Sub

    'バックアップからの復元ダイアログを表示する
    Public Sub ShowRestore()
        Using frmRestore As New RestoreWin
            frmRestore.ShowDialog()
        End Using
    End Sub

    Private Sub SyncMenu_Click(sender As Object, e As EventArgs) Handles SyncMenu.Click
        SyncNow()
    End Sub

    Private Sub SetupMenu_Click(sender As Object, e As EventArgs) Handles SetupMenu.Click
        ShowSetup()
    End Sub

    Private Sub RestoreMenu_Click(sender As Object, e As EventArgs) Handles RestoreMenu.Click
        ShowRestore()
    End Sub

    Private Sub ExitMenu_Click(sender As Object, e As EventArgs) Handles ExitMenu.Click
        NotifyIcon.Visible = False
        Application.Exit()
    End Sub

    Private Sub CancelMenu_Click(sender As Object, e As EventArgs) Handles CancelMenu.Click
        pbolCancelFlg = True
    End Sub

    Private Sub AniTimer_Tick(sender As Object, e As EventArgs) Handles AniTimer.Tick
        AniIcon()
    End Sub

    Private Sub SyncTimer_Tick(sender As Object, e As EventArgs) Handles SyncTimer.Tick
        SyncNow()
    End Sub

    Private Sub TKTimer_Tick(sender As Object, e As EventArgs) Handles TKTimer.Tick
        If pclsTK.GetMainHandle() <> 0 Then
            mbolTKFound = True
        ElseIf mbolTKFound Then
            ExitMenu_Click(sender, e)
        End If
    End Sub
End Class
