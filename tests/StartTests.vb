Imports Microsoft.Win32

''' <summary>
''' The start: Sub Main's set-up, the settings dialog reached from the tray menu, auto start.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub SetUpReadsTheMailClientAndTheSavedOptions()
        Using env As New TestEnv(Conf:={"ViewItemOpt", "1,0,3,4,5,6,7", "GoogleSyncOpt", 1, "GoogleSyncTimeOpt", 15, "EnglishModeOpt", "True", "InfoErrorLogFOlder", "/tmp"})
            Assert.True(env.Started)
            Assert.Equal(IO.Path.GetFullPath(env.Home) & "\ExtAdrBook.txt", pstrAddressFileName)
            Assert.Equal("1,0,3,4,5,6,7", psttMainConfig.ViewItemOpt)
            Assert.Equal(15, psttMainConfig.GoogleSyncTimeOpt)
            Assert.True(psttMainConfig.EnglishModeOpt)
            Assert.Equal("/tmp", psttMainConfig.InfoErrorLogFolder)
            Assert.Equal("Hidemaru Address-book synchronizer", pfrmMainWin.NotifyIcon.Text)
            Assert.True(pbolShowSetupFlg)
            Assert.True(pfrmMainWin.SyncTimer.Enabled)
            Assert.Equal(15 * 60000, pfrmMainWin.SyncTimer.Interval)
            Assert.True(IO.Directory.Exists(pstrDataFolder))
        End Using
    End Sub

    <Fact>
    Public Sub SetUpRefusesWithoutTheMailClient()
        Using env As New TestEnv(Register:=False)
            Assert.False(env.Started)
            Assert.NotEqual("", pclsTK.ErrorMessage)
            Assert.Null(pfrmMainWin)
        End Using
    End Sub
End Class
