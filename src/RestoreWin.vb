' Lets the user pick a backup copy of the address file from the data folder, preview it, and
' restore from it. Load scales the window and lists the backups. OkKey_Click reads the selected
' path through GetFilename and passes it to RestoreGoogleContacts and then Update2. Either button
' hides the form instead of closing it, so the caller can still read RestoreFilename and CloseFlg.
' FormClosing cancels any close that no button started and sends it through CloseKey_Click.
Option Explicit On

Public Class RestoreWin
    Public RestoreFilename As String = ""   '復元対象ファイル名（スピーチプラグイン転送用）
    ''' <summary>
    ''' Stays -1 until a button handler runs: 0 after the restore path, 1 after Close (including a
    ''' redirected X-button close).
    ''' </summary>
    Public CloseFlg As Integer = -1     'クローズフラグ（スピーチプラグイン転送用） 復元処理実行時に0、閉じる場合は1に
    ''' <summary>
    ''' Set to True only by the two button handlers just before Hide, so FormClosing can tell those
    ''' closes from any other close.
    ''' </summary>
    Private mbolClickButtonFlg As Boolean = False   '外部操作用閉じるフラグ
    Private mstrBackupFilePath() As String  'バックアップファイルパス
    Private listViewItemSorter As ListViewItemComparer


    '復元実行　ボタンクリック
    Private Sub OkKey_Click(sender As Object, e As EventArgs) Handles OkKey.Click
        If MsgBoxResult.Yes <> MsgBox("　選択されているバックアップファイルを使って、復元処理を実行しますか？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, pstrMyName) Then
            Return
        End If
        '選択されたバックアップ名を取得
        RestoreFilename = GetFilename()

        '追加　2013.06.01
        '同期中の場合でも、別プロセスで復元処理が動作してしまうための回避策
        If Not GetSyncFlg() Then      '同期中でない場合のみ復元処理を行う
            If Not RestoreGoogleContacts(RestoreFilename) Then
                MsgBox("復元処理に失敗しました。", MsgBoxStyle.Critical, pstrMyName)
                Return
            End If
            If Not Update2() Then
                MsgBox("復元処理に失敗しました。", MsgBoxStyle.Critical, pstrMyName)
                Return
            End If
        End If
        MsgBox("復元処理が正常に完了しました。", MsgBoxStyle.Information, pstrMyName)
        ' Hide keeps this instance alive, so RestoreFilename and CloseFlg stay readable after the
        ' dialog ends.
        CloseFlg = 0
        mbolClickButtonFlg = True
        Me.Hide()
    End Sub

    'ウィンドウクローズ時
    Private Sub RestoreWin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If mbolClickButtonFlg = False Then      '外部操作ならＸボタンで閉じられなくする
            ' Cancelling first and then calling CloseKey_Click makes the X button behave exactly
            ' like Close, setting CloseFlg to 1.
            e.Cancel = True
            CloseKey_Click(sender, New EventArgs)
        End If
    End Sub

    'ロード時
    Private Sub RestoreWin_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = "外部アドレス帳用ファイルをバックアップから復元"
        Dim ScaleRate As Double
        ScaleRate = 1
        ' ScaleLabel is treated as 60 pixels at normal scale; for example, a width of 90 gives 1.5
        ' and a 690x375 window.
        If ScaleLabel.Width <> 60 Then
            ScaleRate = ScaleLabel.Width / 60
        End If
        pclsCTL.SIZEPARAM = ScaleRate
        Me.Width = 460 * pclsCTL.SIZEPARAM
        Me.Height = 250 * pclsCTL.SIZEPARAM

        'ボタンサイズ
        Dim objTemp As Object
        For Each objTemp In Me.Controls
            If TypeOf objTemp Is Button Then
                With CType(objTemp, Button)
                    .Height = pclsCTL.BUTTONHEIGHT
                    .Width = pclsCTL.BUTTONWIDTH
                End With
            End If
        Next
        'コントロール位置
        pclsCTL.Move(Label1, pclsCTL.FORMMARGIN, pclsCTL.FORMMARGIN, -1, -1)
        ' Buttons are placed right to left from the bottom-right corner (Help, Close, Preview,
        ' OK), each spaced by FORMMARGIN_H.
        pclsCTL.Move(HelpKey, ClientRectangle.Width - (pclsCTL.FORMMARGIN + HelpKey.Width), ClientRectangle.Height - (pclsCTL.FORMMARGIN + HelpKey.Height), -1, -1)
        pclsCTL.Move(CloseKey, HelpKey.Left - (CloseKey.Width + pclsCTL.FORMMARGIN_H), HelpKey.Top, -1, -1)
        pclsCTL.Move(PreKey, CloseKey.Left - (PreKey.Width + pclsCTL.FORMMARGIN_H), CloseKey.Top, -1, -1)
        pclsCTL.Move(OkKey, PreKey.Left - (OkKey.Width + pclsCTL.FORMMARGIN_H), PreKey.Top, -1, -1)

        ' The list fills the space between Label1 and the button row.
        pclsCTL.Move(BackupView, Label1.Left, Label1.Top + Label1.Height + pclsCTL.FORMMARGIN_H, ClientRectangle.Width - pclsCTL.FORMMARGIN_W, (OkKey.Top) - (Label1.Top + Label1.Height + pclsCTL.FORMMARGIN))

        '一覧の初期化
        Dummy.Text = "2012年12月22日 23時55分55秒"
        BackupView.Columns.Add("日付", Dummy.Width + 10)
        BackupView.Columns.Add("バックアップファイル名", BackupView.Width - (Dummy.Width + 30))

        'バックアップファイル一覧を作成
        Dim strOrigFileName As String
        Dim i As Integer
        strOrigFileName = pclsFS.GetFileInfo(pstrAddressFileName, clsFileSystem.GFIII.Name)
        i = InStrRev(strOrigFileName, ".txt")
        Dim strBackupFiles() As String
        ' For example, "addr.txt" gives the pattern "addr_*.txt".
        strBackupFiles = pclsFS.GetFileList(pstrDataFolder, Mid(strOrigFileName, 1, i - 1) & "_*.txt")
        Dim iCnt As Integer = 0
        If strBackupFiles.Length() <> 0 Then            '20060925
            For i = 0 To strBackupFiles.Length - 1
                ' Listing stops at the first Nothing entry; mstrBackupFilePath grows by one slot
                ' for each listed file.
                If strBackupFiles(i) Is Nothing Then Exit For
                ReDim Preserve mstrBackupFilePath(0 To iCnt)
                mstrBackupFilePath(iCnt) = strBackupFiles(i)
                iCnt = iCnt + 1
                BackupView.Items.Add(Format(pclsFS.GetFileInfo(strBackupFiles(i), clsFileSystem.GFIII.LastWriteTime), "yyyy年MM月dd日 HH時mm分ss秒")).SubItems.Add(strBackupFiles(i))
            Next
            If BackupView.Items.Count <> 0 Then
                listViewItemSorter = New ListViewItemComparer
                ' Two comparer modes, one for each of the two columns.
                listViewItemSorter.ColumnModes = New ListViewItemComparer.ComparerMode(1) {}
                BackupView.ListViewItemSorter = listViewItemSorter
                ' Sorting runs on column 1, the file name, in descending order, and the top row is
                ' then selected by default.
                listViewItemSorter.Column = 1
                listViewItemSorter.Order = SortOrder.Descending
                BackupView.Sort()
                BackupView.Items.Item(0).Selected = True
            End If

        End If
    End Sub

    '閉じる　ボタンクリック
    Private Sub CloseKey_Click(sender As Object, e As EventArgs) Handles CloseKey.Click
        CloseFlg = 1
        mbolClickButtonFlg = True
        Me.Hide()
    End Sub

    'ヘルプ　ボタンクリック
    Private Sub HelpKey_Click(sender As Object, e As EventArgs) Handles HelpKey.Click
        Help.ShowHelp(New Control, pstrHelpFileName, HelpNavigator.Topic, "/html/restorewin.html")
    End Sub

    Private Sub PreKey_Click(sender As Object, e As EventArgs) Handles PreKey.Click
        ' The selected path is passed to PreViewWin, which is shown modally.
        PreViewWin.Filename = GetFilename()
        PreViewWin.ShowDialog()
    End Sub

    '選択中のバックアップファイル名を返す
    Private Function GetFilename() As String
        ' Returns the file-name subitem of the first selected row, or "" when no row is selected.
        For Each strtemp As ListViewItem In BackupView.SelectedItems
            Return strtemp.SubItems(1).Text
        Next
        Return ""
    End Function

End Class
