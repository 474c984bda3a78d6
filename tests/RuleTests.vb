Imports System.Reflection

''' <summary>
''' The rules the sync rests on: what SetFileContactParam marks for update, how LineSave replaces a
''' line, and how IsUpdate tells a change.
''' </summary>
Public Class RuleTests
    Private Shared Function CallModule(ByVal Name As String, ByVal Args() As Object) As Object
        ' basGoogleContacts is a module whose members here are not public, so they are found as
        ' non-public static methods and called by reflection.
        Dim objMethod As MethodInfo = GetType(ContactParam).Assembly.GetType("raltelio.basGoogleContacts").GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Static)
        Return objMethod.Invoke(Nothing, Args)
    End Function

    Private Shared Sub WriteFile(ByVal ParamArray Lines() As String)
        pclsFS.TextFileWrite(pstrAddressFileName, String.Join(vbCrLf, Lines) & vbCrLf, False, clsFileSystem.FILEENCODETYPE.UTF16)
    End Sub

    ''' <summary>
    ''' SetFileContactParam on the address file: the contacts, the groups and the update bits.
    ''' </summary>
    Private Shared Function Parse(ByRef Contacts() As ContactParam, ByRef Groups() As CPG) As Integer
        ' Invoke writes the ByRef results back into this array, so the contacts, the groups and
        ' the update bits are read from slots 1 to 3 after the call.
        Dim arrArgs() As Object = {pstrAddressFileName, Nothing, Nothing, 0}
        CallModule("SetFileContactParam", arrArgs)
        Contacts = CType(arrArgs(1), ContactParam())
        Groups = CType(arrArgs(2), CPG())
        Return CInt(arrArgs(3))
    End Function

    <Fact>
    Public Sub SetFileContactParamMarksWhatTheSyncMustSend()
        Using env As New TestEnv()
            Dim arrContacts() As ContactParam = Nothing
            Dim arrGroups() As CPG = Nothing
            WriteFile("G0 アドレス帳",
                      "Ann,ann@example.com,,,,,,,,,,https://people.googleapis.com/v1/people/c1",
                      "G1 Fam" & vbTab & vbTab & "https://people.googleapis.com/v1/contactGroups/f1",
                      "Ann,ann@example.com,,,,,,,,,,https://people.googleapis.com/v1/people/C1")
            ' The two Ann lines have IDs that differ only in case and become one contact in both
            ' the root group ("") and Fam; nothing is marked, so the result is 0.
            Assert.Equal(0, Parse(arrContacts, arrGroups))
            Assert.Single(arrContacts)
            Assert.Equal({"", "https://people.googleapis.com/v1/contactGroups/f1"}, arrContacts(0).Group.Select(Function(g) g.ID))

            WriteFile("G0 アドレス帳",
                      "G1 Fam" & vbTab & vbTab & "https://people.googleapis.com/v1/contactGroups/f1",
                      "Ann,ann@example.com,,,,,,,,,,HTTPS://people.googleapis.com/v1/people/c1",
                      "G1 Old" & vbTab & "s1" & vbTab & "HTTPs://people.googleapis.com/v1/contactGroups/o1",
                      "G1 New",
                      "Bob,bob@example.com,,kana,,,note,,,,,")
            ' 1 Or 2 Or 8 Or 16 is 27; the file now has an upper-case ID scheme, a group with sort
            ' info and a mixed-case ID, a group without an ID, and a contact without an ID.
            Assert.Equal(1 Or 2 Or 8 Or 16, Parse(arrContacts, arrGroups))
            Assert.Equal({"Fam", "Old", "New"}, arrGroups.Select(Function(g) g.Title))
            Assert.Equal("s1", arrGroups(1).SortInfo)
            Dim objBob As ContactParam = arrContacts.Single(Function(c) c.FullName = "Bob")
            Assert.Equal({"", "kana", "note"}, {objBob.ID, objBob.KanaName, objBob.Note})
            ' Bob follows "G1 New", and New sits at index 2 of arrGroups, counting from zero.
            Assert.Equal(2, objBob.Group(0).No)
        End Using
    End Sub

    <Fact>
    Public Sub LineSaveReplacesTheFirstMatchingLine()
        Using env As New TestEnv()
            ' The file holds "a" twice and one empty line.
            WriteFile("a", "b", "a", "", "c")
            CallModule("LineSave", {"a", "z"})
            ' Only the first "a" becomes "z"; the second stays, and the empty line is gone from
            ' the rewritten file.
            Assert.Equal("z" & vbCrLf & "b" & vbCrLf & "a" & vbCrLf & "c" & vbCrLf, IO.File.ReadAllText(pstrAddressFileName))
            CallModule("LineSave", {"missing", "q"})
            ' A line that is not found leaves the content as it was.
            Assert.Equal("z" & vbCrLf & "b" & vbCrLf & "a" & vbCrLf & "c" & vbCrLf, IO.File.ReadAllText(pstrAddressFileName))
        End Using
    End Sub

    <Fact>
    Public Sub IsUpdateTellsAChangedFileAndAFailedCheck()
        Using env As New TestEnv(), google As New GoogleStub()
            GoogleStub.SignIn()
            Dim strError As String = ""
            Assert.True(RefreshAddressFile(0, False, strError, False))
            Dim arrArgs() As Object = {basGoogleContacts.IUMode.ForFile, False, ""}
            Assert.False(CBool(CallModule("IsUpdate", arrArgs)))
            ' Moving the write time a minute ahead is enough for the file check to report a
            ' change, while slot 1, the failure flag, stays False.
            IO.File.SetLastWriteTime(pstrAddressFileName, Now.AddMinutes(1))
            Assert.True(CBool(CallModule("IsUpdate", arrArgs)))
            Assert.False(CBool(arrArgs(1)))

            google.Dispose()
            arrArgs = {basGoogleContacts.IUMode.ForGoogle, False, ""}
            Assert.False(CBool(CallModule("IsUpdate", arrArgs)))
            Assert.True(CBool(arrArgs(1)))
            Assert.NotEqual("", arrArgs(2))
            Assert.False(Synchronized())
        End Using
    End Sub
End Class
