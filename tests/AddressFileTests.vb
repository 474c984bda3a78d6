''' <summary>
''' The address file: built from Google, synced both ways, restored from a backup, previewed.
''' </summary>
Public Class AddressFileTests
    Private Shared Function ReadFile(Optional ByVal Path As String = Nothing) As String
        Return IO.File.ReadAllText(If(Path, pstrAddressFileName))
    End Function

    ''' <summary>
    ''' Rewrites the file a second later than it was written, as a user's edit comes.
    ''' </summary>
    Private Shared Sub EditFile(ByVal Edit As Func(Of String, String))
        Threading.Thread.Sleep(1100)
        pclsFS.TextFileWrite(pstrAddressFileName, Edit(ReadFile()), False, clsFileSystem.FILEENCODETYPE.UTF16)
    End Sub

    Private Shared Function Names() As List(Of String)
        ' Each call re-reads the contacts through GetContact and fails the test if that read
        ' fails, so the names reflect Google's state at that moment.
        Assert.True(GetContact())
        Return pobjContactFeed.Cast(Of JObject).Select(Function(p) pclsGC.GetFullName(p)).ToList
    End Function

    Private Shared Function Line(ByVal Name As String, Optional ByVal Text As String = Nothing) As String
        ' Takes the first line whose first comma-separated field is exactly Name. First throws
        ' when no line matches, which also fails the test.
        Return Split(If(Text, ReadFile()), vbCrLf).First(Function(l) l.StartsWith(Name & ","))
    End Function

    Private Shared Function GroupNames() As List(Of String)
        Assert.True(GetGroup())
        Return pobjGroupFeed.Cast(Of JObject).Select(Function(g) CStr(g("name"))).ToList
    End Function

    Private Shared Sub SignInAndBuild()
        GoogleStub.SignIn()
        Dim strError As String = ""
        Assert.True(RefreshAddressFile(0, pbolBookNote3Template, strError, False))
    End Sub

    <Fact>
    Public Sub SignInThenRefreshWritesTheFile()
        ' The ViewItemOpt value is only passed through to the program's configuration; the
        ' assertions below show the column layout it produces.
        Using env As New TestEnv(Conf:={"ViewItemOpt", "4,1,0,2,3,5,7"}), google As New GoogleStub()
            SignInAndBuild()
            Dim arrLines() As String = Split(ReadFile(), vbCrLf)
            ' The file starts with a G0 header line. Contacts in no user group come next, then
            ' each G1 line, whose three tab-separated fields are the name, an empty field and the
            ' group URL, followed by its members.
            Assert.Equal("G0 アドレス帳", arrLines(0))
            Assert.StartsWith("Ken Mori,ken@example.com,", arrLines(1))
            Assert.Equal("G1 Family" & vbTab & vbTab & "https://people.googleapis.com/v1/contactGroups/aa01", arrLines(2))
            Dim arrAoi() As String = Split(arrLines(3), ",")
            ' Columns checked by index: 0 name, 1 mail, 3 phone, 4 reading, 5 empty and 6 the
            ' relation. Column 11, checked next, holds the contact's people URL.
            Assert.Equal({"Aoi Kato", "aoi@example.com", "03-1000-0001", "かとう あおい", "", "Sister"}, {arrAoi(0), arrAoi(1), arrAoi(3), arrAoi(4), arrAoi(5), arrAoi(6)})
            Assert.StartsWith("https://people.googleapis.com/v1/people/", arrAoi(11))
            Assert.Equal("G1 Club" & vbTab & vbTab & "https://people.googleapis.com/v1/contactGroups/bb02", arrLines(4))
            Assert.StartsWith("G1 System Group: My Contacts" & vbTab, arrLines(5))
            ' After the My Contacts line come exactly two non-empty lines, Ken and Aoi, because
            ' the stub adds every contact to myContacts.
            Assert.Equal(2, arrLines.Skip(6).Count(Function(l) l <> ""))
        End Using
    End Sub

    <Fact>
    Public Sub SyncNowPushesTheFileAndTakesGooglesChanges()
        Using env As New TestEnv(), google As New GoogleStub()
            SignInAndBuild()
            ' Team, a new group, is the file's first G1 line.
            EditFile(Function(text) text.Replace("G1 Club" & vbTab, "Nao Ueda,nao@example.com,,,,,,,,,," & vbCrLf & "G1 Club" & vbTab).
                                    Replace("G1 Family" & vbTab, "G1 Team" & vbCrLf & "Mika Sato,mika@example.com" & vbCrLf & "G1 Family" & vbTab))
            Assert.True(Synchronized())

            Dim objNao As JObject = pobjContactFeed.Cast(Of JObject).First(Function(p) pclsGC.GetFullName(p) = "Nao Ueda")
            Assert.Contains("contactGroups/aa01", objNao("memberships").ToString)
            Dim strTeam As String = Split(ReadFile(), vbCrLf).First(Function(l) l.StartsWith("G1 Team" & vbTab))
            ' Field 2 of a group line is its URL. The test strips it to the resource name, which
            ' must start with contactGroups/ once the sync has created the group on Google.
            Dim strTeamID As String = pclsGC.DeleteIDHttp(strTeam.Split(vbTab(0))(2))
            Assert.StartsWith("contactGroups/", strTeamID)
            Dim objMika As JObject = pobjContactFeed.Cast(Of JObject).First(Function(p) pclsGC.GetFullName(p) = "Mika Sato")
            Assert.Contains(strTeamID, objMika("memberships").ToString)
            ' The sync must write the new contacts' resource names back to the end of their lines.
            ' A later sync then matches the lines to those contacts instead of creating them
            ' again.
            Assert.EndsWith(CStr(objNao("resourceName")), Line("Nao Ueda"))
            Assert.EndsWith(CStr(objMika("resourceName")), Line("Mika Sato"))

            Dim objAoi As JObject = pobjContactFeed.Cast(Of JObject).First(Function(p) pclsGC.GetFullName(p) = "Aoi Kato")
            ' The pause keeps Google's updateTime of this change at least a second past the last
            ' sync. The next sync then sees the change and copies the new mail into the file.
            Threading.Thread.Sleep(1100)
            Assert.NotNull(pclsGC.UpdateContact(CStr(objAoi("resourceName")), Nothing, Nothing, "aoi.new@example.com", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
            Assert.True(Synchronized())
            Assert.StartsWith("Aoi Kato,aoi.new@example.com,", Line("Aoi Kato"))

            ' A sync with nothing changed on either side must leave both the text and the last
            ' write time of the file as they were.
            Dim strBefore As String = ReadFile()
            Dim dtBefore As Date = IO.File.GetLastWriteTime(pstrAddressFileName)
            Threading.Thread.Sleep(1100)
            Assert.True(Synchronized())
            Assert.Equal(strBefore, ReadFile())
            Assert.Equal(dtBefore, IO.File.GetLastWriteTime(pstrAddressFileName))
        End Using
    End Sub

    <Fact>
    Public Sub CancelledSyncKeepsTheNewIDsSoTheNextCreatesOnlyTheRest()
        Using env As New TestEnv(), google As New GoogleStub()
            SignInAndBuild()
            ' Twenty new lines give the cancel time to land mid-way. The timer below presses
            ' Cancel as soon as five of them exist on Google.
            Dim arrNew() As String = Enumerable.Range(1, 20).Select(Function(i) "New" & i).ToArray
            EditFile(Function(text) text & String.Concat(arrNew.Select(Function(n) n & "," & n & "@example.com,,,,,,,,,," & vbCrLf)))
            Dim intStart As Integer = GetGoogleContactCount()
            ' The timer ticks only in the sync's own DoEvents; the user cancels once five are created.
            Using objTimer As New Timer With {.Interval = 1}
                AddHandler objTimer.Tick, Sub()
                                              If GetGoogleContactCount() < intStart + 5 Then Exit Sub
                                              objTimer.Stop()
                                              pfrmMainWin.CancelMenu.PerformClick()
                                          End Sub
                objTimer.Start()
                ' A cancelled sync returns False, and the tray icon must get its normal popup menu
                ' back.
                Assert.False(Synchronized())
            End Using
            Assert.Same(pfrmMainWin.PopupMenu, pfrmMainWin.NotifyIcon.ContextMenuStrip)
            Dim lstCreated As List(Of String) = Names().Where(Function(n) arrNew.Contains(n)).OrderBy(Function(n) n).ToList
            ' At least the five seen before cancelling were created, and not all twenty. The next
            ' assertion requires column 11 to be filled for exactly the created names, so the IDs
            ' reached the file even though the sync stopped.
            Assert.InRange(lstCreated.Count, 5, 19)
            Assert.Equal(arrNew.Where(Function(n) Split(Line(n), ",")(11) <> "").OrderBy(Function(n) n), lstCreated)

            Assert.True(Synchronized())
            ' The second sync creates only the lines still without an ID. A duplicate contact
            ' would appear twice in the sorted names and break the equality.
            Assert.Equal(arrNew.OrderBy(Function(n) n), Names().Where(Function(n) arrNew.Contains(n)).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub RestoreFromABackupUndoesGooglesChanges()
        Using env As New TestEnv(), google As New GoogleStub()
            GoogleStub.SignIn()
            ' Rin is made directly on Google in Club (bb02) before the file is built. This checks
            ' that a restore recreates group membership for a contact made outside the file.
            Dim strRin As String = CStr(pclsGC.CreateContact("Rin Abe", "", "rin@example.com", Nothing, Nothing, "", Nothing, Nothing, "", "contactGroups/bb02")("resourceName"))
            Assert.True(RefreshAddressFile(0, pbolBookNote3Template, "", False))
            Threading.Thread.Sleep(1100)
            ' ReMakeAddressFile leaves exactly one ExtAdrBook_*.txt backup in the data folder, and
            ' Single fails the test on zero or several.
            Assert.True(ReMakeAddressFile(0, ""))
            Dim strBackup As String = IO.Directory.GetFiles(pstrDataFolder, "ExtAdrBook_*.txt").Single

            Dim objAoi As JObject = pobjContactFeed.Cast(Of JObject).First(Function(p) pclsGC.GetFullName(p) = "Aoi Kato")
            ' Four changes after the backup: one contact deleted, one contact added, Club deleted
            ' and Extra added. The restore must undo each of them.
            Assert.True(DeleteContacts(CStr(objAoi("resourceName"))))
            Assert.NotNull(pclsGC.CreateContact("Sora Ono", "", "sora@example.com", Nothing, Nothing, "", Nothing, Nothing, "", ""))
            Assert.True(DeleteGroup("contactGroups/bb02"))
            Assert.NotNull(pclsGC.CreateGroup("Extra"))
            Threading.Thread.Sleep(1100)

            Assert.True(RestoreGoogleContacts(strBackup))
            Assert.True(Update2())
            Dim lstGroups As List(Of String) = GroupNames()
            Assert.DoesNotContain("Extra", lstGroups)
            ' Club was deleted on Google, so the restore recreated it under a new resource name.
            ' The test looks it up by name and checks that Rin belongs to it again.
            Dim strClub As String = CStr(pobjGroupFeed.Cast(Of JObject).Single(Function(g) CStr(g("name")) = "Club")("resourceName"))
            Assert.Contains(strClub, pclsGC.Retrieve(strRin)("memberships").ToString)
            Dim lstNames As List(Of String) = Names()
            Assert.Single(lstNames, "Aoi Kato")
            Assert.DoesNotContain("Sora Ono", lstNames)
            Assert.DoesNotContain("Sora Ono", ReadFile())
            ' Aoi comes back as a new contact with a different resource name, and the file's line
            ' for her must end with that new ID.
            Assert.NotEqual(CStr(objAoi("resourceName")), CStr(pobjContactFeed.Cast(Of JObject).First(Function(p) pclsGC.GetFullName(p) = "Aoi Kato")("resourceName")))
            Assert.EndsWith(pclsGC.DeleteIDHttp(Split(Line("Aoi Kato"), ",")(11)), Line("Aoi Kato"))
            Assert.False(IO.File.Exists(pstrOrgDataFilename))
        End Using
    End Sub

    <Fact>
    Public Sub RestoreTakesABackupInShiftJISOrWithoutGroups()
        Using env As New TestEnv(), google As New GoogleStub()
            SignInAndBuild()
            Dim strBackup As String = IO.Path.Combine(pstrDataFolder.Replace("\", "/"), "ExtAdrBook_20261201000000.txt")
            ' A book line's marker character leaves CheckFileCode unable to tell the encoding.
            IO.File.WriteAllText(strBackup, ReadFile() & "G0 " & ChrW(2) & "Sub" & vbTab & "sub.txt" & vbTab & vbCrLf, Text.Encoding.GetEncoding(932))
            Threading.Thread.Sleep(1100)
            Assert.True(RestoreGoogleContacts(strBackup))
            Assert.Contains("G1 Family" & vbTab & vbTab & "HTTPs://", ReadFile())
            Assert.True(Update2())

            ' A UTF-16 backup holding only the header and Ken's line has no group lines. Restoring
            ' it must leave Ken as the only contact and drop Family.
            IO.File.WriteAllText(strBackup, "G0 アドレス帳" & vbCrLf & Line("Ken Mori") & vbCrLf, Text.Encoding.Unicode)
            Threading.Thread.Sleep(1100)
            Assert.True(RestoreGoogleContacts(strBackup))
            Assert.True(Update2())
            Assert.Equal({"Ken Mori"}, Names())
            Assert.DoesNotContain("Family", GroupNames())
        End Using
    End Sub

    <Fact>
    Public Sub PreviewListsGroupsAndTheirRows()
        Using env As New TestEnv(), google As New GoogleStub()
            SignInAndBuild()
            Using frmPreview As New PreViewWin With {.Filename = pstrAddressFileName}
                frmPreview.Show()
                ' The root node's children are the G1 groups in file order. With the root
                ' selected, the list shows only the contacts outside any group.
                Dim objRoot As TreeNode = frmPreview.TreeView.Nodes(0)
                Assert.Equal({"Family", "Club", "System Group: My Contacts"}, objRoot.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                Assert.Equal({"Ken Mori"}, frmPreview.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                ' Selecting a group shows its own rows, with the mail in sub-item 1.
                frmPreview.TreeView.SelectedNode = objRoot.Nodes(0)
                Assert.Equal({"Aoi Kato"}, frmPreview.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                Assert.Equal("aoi@example.com", frmPreview.ListView.Items(0).SubItems(1).Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PreviewTakesShortRowsNestedGroupsAndABook()
        Using env As New TestEnv()
            ' Rows that are short, longer than needed or nested in a G2 group must all load. The
            ' final G0 line, with the marker character, refers to a second book, sub.txt, looked
            ' up in the client's HomeDir.
            pclsFS.TextFileWrite(pstrAddressFileName, String.Join(vbCrLf, "G0 アドレス帳", "Ken Mori,ken@example.com", "Sora Ono,sora@example.com",
                "G1 2024 Trip" & vbTab & vbTab & "t1", "G2 Day1" & vbTab & vbTab & "d1", "Aoi Kato,aoi@example.com,,k3,k4",
                "Mika Sato,mika@example.com,,,,,note,m7,m8", "Nao Ueda,nao@example.com", "G0 " & ChrW(2) & "Sub" & vbTab & "sub.txt" & vbTab) & vbCrLf,
                False, clsFileSystem.FILEENCODETYPE.UTF16)
            IO.File.WriteAllText(IO.Path.Combine(pclsTK.HomeDir, "sub.txt"), "Yui Abe,yui@example.com" & vbCrLf & "Ren Ito,ren@example.com" & vbCrLf)
            Using frmPreview As New PreViewWin With {.Filename = pstrAddressFileName}
                frmPreview.Show()
                Dim Rows As Func(Of String()) = Function() frmPreview.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                Assert.Equal({"Ken Mori", "Sora Ono"}, Rows())
                Dim objTrip As TreeNode = frmPreview.TreeView.Nodes(0).Nodes(0)
                Assert.Equal("Day1", objTrip.Nodes.Cast(Of TreeNode).Single.Text)
                frmPreview.TreeView.SelectedNode = objTrip.Nodes(0)
                Assert.Equal({"Aoi Kato", "Mika Sato", "Nao Ueda"}, Rows())
                Assert.Equal("k4", frmPreview.ListView.Items(0).SubItems(4).Text)
                ' The preview reorders columns. In Mika's row, field 7 (m7) shows in sub-item 6
                ' and field 6 (note) in sub-item 11, while Aoi's field 4 (k4) stays in sub-item 4.
                Assert.Equal({"m7", "note"}, {frmPreview.ListView.Items(1).SubItems(6).Text, frmPreview.ListView.Items(1).SubItems(11).Text})
                ' The book line becomes a second top-level node, and selecting it lists the rows
                ' of sub.txt.
                frmPreview.TreeView.SelectedNode = frmPreview.TreeView.Nodes(1)
                Assert.Equal({"Yui Abe", "Ren Ito"}, Rows())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ALineWithoutNameAndMailFailsTheSync()
        Using env As New TestEnv(), google As New GoogleStub()
            SignInAndBuild()
            Dim dtGroup, dtContact As Date
            Dim strGroup As String = "", strContact As String = ""
            ' The test takes Google's last dates and IDs before the bad line is added. Equal
            ' values afterwards show that the failed sync changed nothing on Google.
            Assert.True(pclsGC.GetGoogleLastDate(dtGroup, dtContact, strGroup, strContact))
            EditFile(Function(text) text & ",,,,,,,03-0000-0000,,,," & vbCrLf)
            Assert.False(Synchronized())
            Dim dtGroup2, dtContact2 As Date
            Dim strGroup2 As String = "", strContact2 As String = ""
            Assert.True(pclsGC.GetGoogleLastDate(dtGroup2, dtContact2, strGroup2, strContact2))
            Assert.Equal({strGroup, strContact, dtContact.ToString("o")}, {strGroup2, strContact2, dtContact2.ToString("o")})
        End Using
    End Sub
End Class
