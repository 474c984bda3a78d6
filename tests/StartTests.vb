Imports Microsoft.Win32

''' <summary>
''' The start: Sub Main's set-up, the settings dialog reached from the tray menu, auto start.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub SetUpReadsTheMailClientAndTheSavedOptions()
        ' Conf takes setting names and values in turn; the key is spelled InfoErrorLogFOlder here,
        ' yet the value is expected back in InfoErrorLogFolder.
        Using env As New TestEnv(Conf:={"ViewItemOpt", "1,0,3,4,5,6,7", "GoogleSyncOpt", 1, "GoogleSyncTimeOpt", 15, "EnglishModeOpt", "True", "InfoErrorLogFOlder", "/tmp"})
            Assert.True(env.Started)
            ' The address file sits in the full Home path, joined with a backslash.
            Assert.Equal(IO.Path.GetFullPath(env.Home) & "\ExtAdrBook.txt", pstrAddressFileName)
            Assert.Equal("1,0,3,4,5,6,7", psttMainConfig.ViewItemOpt)
            Assert.Equal(15, psttMainConfig.GoogleSyncTimeOpt)
            Assert.True(psttMainConfig.EnglishModeOpt)
            Assert.Equal("/tmp", psttMainConfig.InfoErrorLogFolder)
            Assert.Equal("Hidemaru Address-book synchronizer", pfrmMainWin.NotifyIcon.Text)
            Assert.True(pbolShowSetupFlg)
            Assert.True(pfrmMainWin.SyncTimer.Enabled)
            ' The timer counts milliseconds: 15 minutes × 60000 = 900000.
            Assert.Equal(15 * 60000, pfrmMainWin.SyncTimer.Interval)
            Assert.True(IO.Directory.Exists(pstrDataFolder))
        End Using
    End Sub

    <Fact>
    Public Sub SetUpRefusesWithoutTheMailClient()
        ' Without the mail client registered the set-up stops: Started is False, the error message
        ' is set, and no main window is made.
        Using env As New TestEnv(Register:=False)
            Assert.False(env.Started)
            Assert.NotEqual("", pclsTK.ErrorMessage)
            Assert.Null(pfrmMainWin)
        End Using
    End Sub
End Class

Public Class SetupTests
    <Fact>
    Public Sub SettingsOkSavesTheOptionsAndTheNextOpeningShowsThem()
        Using env As New TestEnv()
            pbolShowSetupFlg = False
            ' The handler runs when the next SetupWin appears; it fills the controls and clicks
            ' OK, so ShowSetup below is driven by code.
            TestEnv.WhenShown(Of SetupWin)(Sub(frm)
                                               frm.ViewItemList2.SelectedIndex = 0
                                               frm.GoogleSyncOpt.Checked = True
                                               frm.GoogleSyncTimeOpt.Value = 30
                                               frm.TKRunSyncOpt.Checked = True
                                               frm.GroupSortOpt.Checked = True
                                               frm.OkKey.PerformClick()
                                           End Sub)
            pfrmMainWin.ShowSetup()

            ' Choosing index 0 in ViewItemList2 saves the order "1,0,3,4,5,6,7".
            Assert.Equal("1,0,3,4,5,6,7", TestEnv.GetConf("ViewItemOpt"))
            Assert.Equal(30, TestEnv.GetConf("GoogleSyncTimeOpt"))
            ' A checked box is stored as the number 1.
            Assert.Equal(1, TestEnv.GetConf("TKRunSyncOpt"))
            Assert.Equal("1,0,3,4,5,6,7", psttMainConfig.ViewItemOpt)
            Assert.True(psttMainConfig.GroupSortOpt)
            ' 30 minutes × 60000 = 1800000 ms; OK also restarts the sync timer and turns on
            ' TKTimer.
            Assert.Equal(30 * 60000, pfrmMainWin.SyncTimer.Interval)
            Assert.True(pfrmMainWin.SyncTimer.Enabled)
            Assert.True(pfrmMainWin.TKTimer.Enabled)

            ' Reloads the settings, so the second opening shows what was saved rather than what is
            ' held in memory.
            LoadMainConfig()
            Dim bolShown As Boolean = False
            TestEnv.WhenShown(Of SetupWin)(Sub(frm)
                                               bolShown = frm.ViewItemList2.SelectedIndex = 0 AndAlso frm.GoogleSyncOpt.Checked AndAlso
                                                   frm.GoogleSyncTimeOpt.Value = 30 AndAlso frm.TKRunSyncOpt.Checked AndAlso frm.GroupSortOpt.Checked
                                               ' Cancel closes the dialog after the check without
                                               ' saving anything.
                                               frm.CancelKey.PerformClick()
                                           End Sub)
            pfrmMainWin.ShowSetup()
            Assert.True(bolShown)
        End Using
    End Sub

    <Fact>
    Public Sub ErrorLogOptionsLogTheSyncsRequestsOrNothing()
        Using env As New TestEnv(), google As New GoogleStub()
            pbolShowSetupFlg = False
            Dim strFolder As String = IO.Path.Combine(env.Root, "log")
            ' The log file is raltelio.err in the folder chosen in the dialog.
            Dim strLog As String = IO.Path.Combine(strFolder, "raltelio.err")
            TestEnv.WhenShown(Of SetupWin)(Sub(frm)
                                               frm.InfoErrorLogOpt.Checked = True
                                               frm.HttpLogOpt.Checked = True
                                               frm.InfoErrorLogFolder.Text = strFolder
                                               frm.OkKey.PerformClick()
                                           End Sub)
            pfrmMainWin.ShowSetup()
            GoogleStub.SignIn()
            Assert.True(Synchronized())
            Dim arrLines() As String = IO.File.ReadAllLines(strLog)
            ' Every line starts with a stamp such as "2026/01/01 09:00:00 ".
            Assert.All(arrLines, Sub(l) Assert.Matches("^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d ", l))
            Assert.Contains(arrLines, Function(l) l.Contains(" GET " & google.Url & "/v1/people/me/connections"))

            TestEnv.WhenShown(Of SetupWin)(Sub(frm)
                                               frm.InfoErrorLogOpt.Checked = False
                                               frm.HttpLogOpt.Checked = False
                                               frm.OkKey.PerformClick()
                                           End Sub)
            pfrmMainWin.ShowSetup()
            ' The log is deleted before the second sync, so its absence afterwards shows that
            ' nothing is logged with both options off.
            IO.File.Delete(strLog)
            Assert.True(Synchronized())
            Assert.False(IO.File.Exists(strLog))
        End Using
    End Sub

    <Fact>
    Public Sub AutoStartMakesAndRemovesTheStartupShortcut()
        Using env As New TestEnv()
            pbolShowSetupFlg = False
            TestEnv.WhenShown(Of SetupWin)(Sub(frm)
                                               frm.StartUpOpt.Checked = True
                                               frm.StartUpSyncOpt.Checked = True
                                               frm.OkKey.PerformClick()
                                           End Sub)
            pfrmMainWin.ShowSetup()
            ' The StartupPath setting records where the shortcut was made.
            Dim strLink As String = CStr(TestEnv.GetConf("StartupPath"))
            Assert.EndsWith("raltelio.lnk", strLink)
            ' The shortcut is read as text, with backslashes turned to forward slashes, to check
            ' its target and its /s argument.
            Dim strShortcut As String = IO.File.ReadAllText(strLink.Replace("\", "/"))
            Assert.Contains("raltelio.exe", strShortcut)
            Assert.Contains("Arguments=/s", strShortcut)
            ' The StartUpSyncOpt box is kept in the settings as 1.
            Assert.Equal(1, psttMainConfig.StartUpSyncOpt)

            TestEnv.WhenShown(Of SetupWin)(Sub(frm)
                                               frm.StartUpOpt.Checked = False
                                               frm.OkKey.PerformClick()
                                           End Sub)
            pfrmMainWin.ShowSetup()
            Assert.False(IO.File.Exists(strLink.Replace("\", "/")))
            ' Turning auto start off deletes the shortcut and removes the StartupPath setting.
            Assert.Null(TestEnv.GetConf("StartupPath"))
        End Using
    End Sub
End Class
