''' <summary>
''' The helpers every part rests on.
''' </summary>
Public Class HelperTests
    <Fact>
    Public Sub ConvTKSPCharCarriesAFieldThroughALine()
        ' The field holds a comma, a CRLF and a trailing backslash, which are the characters that
        ' would otherwise break a comma-separated line.
        Dim strField As String = "Tokyo, 1-2" & vbCrLf & "C:\home\"
        Dim strLine As String = "Name," & ConvTKSPChar(CONVTKSP_MODE.ENCODE, strField) & ",x"
        Assert.DoesNotContain(vbCr, strLine)
        Assert.DoesNotContain(vbLf, strLine)
        ' A split on commas gives exactly three fields only if the encoded field carries no raw
        ' comma.
        Dim arrFields() As String = Split(strLine, ",")
        Assert.Equal(3, arrFields.Length)
        Assert.Equal(strField, ConvTKSPChar(CONVTKSP_MODE.DECODE, arrFields(1)))
        ' Nothing encodes to an empty string rather than failing.
        Assert.Equal("", ConvTKSPChar(CONVTKSP_MODE.ENCODE, Nothing))
    End Sub

    <Fact>
    Public Sub RegistoryGetSetAndDelete()
        ' Removes any key left by an earlier run; the False argument keeps the call from throwing
        ' when the key is missing.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Evdeza", False)
        Dim objReg As New clsRegistory With {.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER, .SubKey = "Software\Evdeza\raltelio\Test"}
        Dim intValue As Integer = -1
        ' A missing value makes GetValue return False and hand back the default of 7, overwriting
        ' the -1.
        Assert.False(objReg.GetValue("Count", 7, intValue))
        Assert.Equal(7, intValue)

        objReg.SetValue("Count", 3)
        Assert.True(objReg.GetValue("Count", 7, intValue))
        Assert.Equal(3, intValue)
        ' Value names are matched without regard to case, so "COUNT" finds "Count".
        Assert.True(objReg.GetValue("COUNT", 7, intValue))

        objReg.DeleteKey("Count")
        Assert.False(objReg.GetValue("Count", 7, intValue))
        Assert.Equal(7, intValue)

        ' The value is written again so that DeleteSubKey, called from the parent key, must remove
        ' Test together with its values.
        objReg.SetValue("Count", 4)
        objReg.SubKey = "Software\Evdeza\raltelio"
        objReg.DeleteSubKey("Test")
        objReg.SubKey = "Software\Evdeza\raltelio\Test"
        Assert.False(objReg.GetValue("Count", 7, intValue))
        Assert.Equal(7, intValue)
    End Sub

    <Fact>
    Public Sub FileSystemListsAndCopiesTellWhatHappened()
        Dim objFS As New clsFileSystem
        ' A GUID in "N" format gives a folder name no earlier or parallel run can share.
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "raltelio-fs-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(strDir, "sub"))
        Try
            IO.File.WriteAllText(IO.Path.Combine(strDir, "a.txt"), "new")
            IO.File.WriteAllText(IO.Path.Combine(strDir, "b.txt"), "old")
            Assert.Equal({"a.txt", "b.txt"}, objFS.GetFileList(strDir, "*.txt").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
            Assert.Equal({"sub"}, objFS.GetFolderList(strDir).Select(Function(f) IO.Path.GetFileName(f)))

            ' b.txt already exists and the last argument is False, so the copy is refused.
            Assert.False(objFS.CopyFile2("a.txt", "b.txt", strDir, False))
            ' Puts an a.txt into sub first, so the CopyFile below meets an existing target.
            IO.File.Copy(IO.Path.Combine(strDir, "b.txt"), IO.Path.Combine(strDir, "sub", "a.txt"))
            Assert.False(objFS.CopyFile("a.txt", strDir, IO.Path.Combine(strDir, "sub"), False))
            ' The copy succeeds when c.txt does not exist yet.
            Assert.True(objFS.CopyFile2("a.txt", "c.txt", strDir, False))

            ' Without kernel32 the reboot delete cannot be scheduled.
            Assert.False(objFS.DeleteFileForReboot(IO.Path.Combine(strDir, "a.txt")))
        Finally
            ' Deletes the folder recursively even when an assert above fails.
            IO.Directory.Delete(strDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub RestoreWinListsBackupsNewestFirst()
        Using env As New TestEnv()
            ' The write times run against the names: i = 0 gives ExtAdrBook_20261101090000 the
            ' latest time, yet it must be listed last, so the order comes from the stamp in the
            ' name; Other_ must not be listed.
            Dim arrNames() As String = {"ExtAdrBook_20261101090000.txt", "ExtAdrBook_20261215080000.txt", "ExtAdrBook_20261130230000.txt", "Other_20261231000000.txt"}
            For i As Integer = 0 To arrNames.Length - 1
                ' The data folder is stored with backslashes and turned to forward slashes before
                ' the file calls.
                Dim strPath As String = IO.Path.Combine(pstrDataFolder.Replace("\", "/"), arrNames(i))
                IO.File.WriteAllText(strPath, "G0 x")
                IO.File.SetLastWriteTime(strPath, New Date(2026, 1, 1).AddDays(-i))
            Next
            Using frmRestore As New RestoreWin
                frmRestore.Show()
                ' The second column holds the backup's path, reduced here to its file name.
                Dim lstShown As List(Of String) = frmRestore.BackupView.Items.Cast(Of ListViewItem).Select(Function(item) IO.Path.GetFileName(item.SubItems(1).Text)).ToList
                Assert.Equal({"ExtAdrBook_20261215080000.txt", "ExtAdrBook_20261130230000.txt", "ExtAdrBook_20261101090000.txt"}, lstShown)
                Assert.True(frmRestore.BackupView.Items(0).Selected)
            End Using
        End Using
    End Sub
End Class
