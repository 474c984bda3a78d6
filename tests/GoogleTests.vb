''' <summary>
''' The Google client against the Google stand-in.
''' </summary>
Public Class GoogleTests
    ''' <summary>
    ''' Reloads the contact feed through GetContact before each lookup, so contacts made or changed
    ''' earlier in the same test are found; FirstOrDefault yields Nothing when no full name matches
    ''' exactly.
    ''' </summary>
    Private Shared Function FindContact(ByVal Name As String) As JObject
        Assert.True(GetContact())
        Return pobjContactFeed.Cast(Of JObject).FirstOrDefault(Function(p) pclsGC.GetFullName(p) = Name)
    End Function

    <Fact>
    Public Sub SignInGivesTheAccount()
        Using env As New TestEnv(), google As New GoogleStub()
            ' Before SignIn no account is set, so the account reads back as an empty string.
            Assert.Equal("", GetGoogleAccount())
            GoogleStub.SignIn()
            Assert.Equal("test.user@example.com", GetGoogleAccount())
            Assert.True(CallCheck())
        End Using
    End Sub

    <Fact>
    Public Sub CreateContactsGivesBackEveryFieldAndTheGroup()
        Using env As New TestEnv(), google As New GoogleStub()
            GoogleStub.SignIn()
            ' Every field is filled, with three mail addresses and three phone numbers, so the
            ' round trip below checks each one; the group is given as the short resource name,
            ' which AddIDHttp turns into a full ID.
            Dim objNew As New ContactParam With {.FullName = "Yui Ito", .KanaName = "いとう ゆい", .MailAddress = "yui@example.com",
                .MailAddress2 = "yui2@example.com", .MailAddress3 = "yui3@example.com", .PhoneNo = "1", .PhoneNo2 = "2", .PhoneNo3 = "3",
                .Address = "Osaka, Japan", .Group = {New CPG With {.ID = pclsGC.AddIDHttp("contactGroups/bb02")}}}
            Assert.True(CreateContacts(objNew))

            Dim objBack As ContactParam = Nothing
            ' Reads the new contact back by its resourceName, through Retrieve rather than the
            ' feed, and SetContactParam fills objBack from it.
            SetContactParam(pclsGC.Retrieve(CStr(FindContact("Yui Ito")("resourceName"))), objBack)
            Assert.Equal({"Yui Ito", "いとう ゆい", "yui@example.com", "yui2@example.com", "yui3@example.com", "1", "2", "3", "Osaka, Japan"},
                         {objBack.FullName, objBack.KanaName, objBack.MailAddress, objBack.MailAddress2, objBack.MailAddress3, objBack.PhoneNo, objBack.PhoneNo2, objBack.PhoneNo3, objBack.Address})
            Assert.StartsWith("https://people.googleapis.com/v1/people/", objBack.ID)
            Assert.Equal("https://people.googleapis.com/v1/contactGroups/bb02", objBack.Group(0).ID)
            Assert.Equal("Club", objBack.Group(0).Title)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateContacts2ChangesOnlyWhatChanged()
        Using env As New TestEnv(), google As New GoogleStub()
            GoogleStub.SignIn()
            Assert.True(GetGroup())
            Dim objBefore As ContactParam = Nothing
            SetContactParam(FindContact("Aoi Kato"), objBefore)
            Dim objChanged As ContactParam = objBefore
            objChanged.PhoneNo = "03-9999-0000"
            ' Replaces the first five characters, "https", with "HTTPS", so UpdateContacts2 must
            ' still match the contact when the ID differs only in the case of its scheme.
            objChanged.ID = "HTTPS" & objBefore.ID.Substring(5)
            Assert.True(UpdateContacts2(objChanged))

            Dim objAfter As ContactParam = Nothing
            SetContactParam(FindContact("Aoi Kato"), objAfter)
            Assert.Equal("03-9999-0000", objAfter.PhoneNo)
            ' Only the phone number may change; the name, kana, mail, note and first group must
            ' all stay as they were.
            Assert.Equal({objBefore.FullName, objBefore.KanaName, objBefore.MailAddress, objBefore.Note, objBefore.Group(0).ID},
                         {objAfter.FullName, objAfter.KanaName, objAfter.MailAddress, objAfter.Note, objAfter.Group(0).ID})
            Assert.NotEqual(objBefore.UpDate, objAfter.UpDate)
        End Using
    End Sub

    <Fact>
    Public Sub CreateContactsWithoutNameAndMailCreatesNothing()
        Using env As New TestEnv(), google As New GoogleStub()
            GoogleStub.SignIn()
            Dim intCount As Integer = GetGoogleContactCount()
            Assert.False(CreateContacts(New ContactParam With {.PhoneNo = "5"}))
            Assert.NotEqual("", pstrErrorMessage)
            Assert.Equal(intCount, GetGoogleContactCount())
        End Using
    End Sub

    <Fact>
    Public Sub GetGoogleLastDateChangesOnAddAndDelete()
        Using env As New TestEnv(), google As New GoogleStub()
            GoogleStub.SignIn()
            Dim dtGroup, dtContact As Date
            Dim strGroup As String = "", strContact As String = ""
            ' Takes the first group and contact stamps as the baseline for the two changes below.
            Assert.True(pclsGC.GetGoogleLastDate(dtGroup, dtContact, strGroup, strContact))

            Dim objNew As JObject = pclsGC.CreateContact("Ren Abe", "", "ren@example.com", Nothing, Nothing, "", Nothing, Nothing, "", "")
            Dim dtGroup2, dtContact2 As Date
            Dim strGroup2 As String = "", strContact2 As String = ""
            Assert.True(pclsGC.GetGoogleLastDate(dtGroup2, dtContact2, strGroup2, strContact2))
            ' Adding a contact must change the contact stamp string and move its date later, but
            ' leave the group stamp as it was.
            Assert.NotEqual(strContact, strContact2)
            Assert.True(dtContact2 > dtContact)
            Assert.Equal(strGroup, strGroup2)

            Assert.True(DeleteContacts(CStr(objNew("resourceName"))))
            Dim dtGroup3, dtContact3 As Date
            Dim strGroup3 As String = "", strContact3 As String = ""
            Assert.True(pclsGC.GetGoogleLastDate(dtGroup3, dtContact3, strGroup3, strContact3))
            Assert.NotEqual(strContact2, strContact3)
            ' After the contact is deleted, the contact stamp must differ from the stamp taken
            ' after the add and equal the baseline again.
            Assert.Equal(strContact, strContact3)
        End Using
    End Sub
End Class
