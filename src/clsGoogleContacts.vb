Option Strict Off
Option Explicit On

Imports System.Net.Http
Imports System.Threading
Imports Google.Apis.Auth.OAuth2
Imports Google.Apis.Auth.OAuth2.Flows
Imports Google.Apis.Util.Store

''' <summary>
''' The Google account: sign-in with Google.Apis.Auth and the People API v1 over HTTP. IDs are
''' taken in either form, the bare resource name or the one AddIDHttp gives. The value GoogleServer
''' of the Conf key, when set, takes the place of Google's hosts for sign-in, token and API.
''' </summary>
Public Class clsGoogleContacts
    Private Const CLIENT_ID As String = "YOUR_CLIENT_ID.apps.googleusercontent.com" '登録したクライアントのID
    Private Const CLIENT_SECRET As String = "YOUR_CLIENT_SECRET"
    Private Const SCOPE As String = "https://www.googleapis.com/auth/contacts"
    Private Const USER_ID As String = "user"
    Private Const ID_PREFIX As String = "https://people.googleapis.com/v1/"
    Public Const PERSON_FIELDS As String = "names,emailAddresses,phoneNumbers,addresses,biographies,memberships,metadata"
    Private Const MY_CONTACTS As String = "contactGroups/myContacts"
    Public Const REGKEY_ACCOUNT As String = "Software\Evdeza\raltelio\GoogleAccount"

    Private mobjCredential As UserCredential = Nothing
    Private ReadOnly mobjHttp As New HttpClient

    ''' <summary>
    ''' "https://" &amp; Host, or the GoogleServer setting when it is set.
    ''' </summary>
    Private Function Server(ByVal Host As String) As String
        Dim strServer As String = ""
        pclsREG.HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
        pclsREG.SubKey = REGKEY_CONF
        pclsREG.GetValue("GoogleServer", "", strServer)
        If strServer = "" Then Return "https://" & Host
        Return strServer.TrimEnd("/"c)
    End Function

    ''' <summary>
    ''' The flow's settings with the sign-in, token and revoke addresses given.
    ''' </summary>
    Private Class FlowInitializer
        Inherits GoogleAuthorizationCodeFlow.Initializer
        Public Sub New(ByVal AuthorizationUrl As String, ByVal TokenUrl As String, ByVal RevokeUrl As String)
            MyBase.New(AuthorizationUrl, TokenUrl, RevokeUrl)
        End Sub
    End Class

    ''' <summary>
    ''' The loopback receiver. Where the shell cannot open a URL (as under Mono), the system's URL
    ''' opener xdg-open is asked, as the library itself does on Linux in its other builds.
    ''' </summary>
    Private Class CodeReceiver
        Inherits LocalServerCodeReceiver
        Protected Overrides Function OpenBrowser(ByVal Url As String) As Boolean
            Try
                If MyBase.OpenBrowser(Url) Then Return True
            Catch ex As Exception
            End Try
            Process.Start("xdg-open", """" & Url & """")
            Return True
        End Function
    End Class

    Private Function CreateFlow() As GoogleAuthorizationCodeFlow
        Dim objInit As New FlowInitializer(Server("accounts.google.com") & "/o/oauth2/v2/auth",
                                         Server("oauth2.googleapis.com") & "/token",
                                         Server("oauth2.googleapis.com") & "/revoke") With {
            .ClientSecrets = New ClientSecrets With {.ClientId = CLIENT_ID, .ClientSecret = CLIENT_SECRET},
            .Scopes = {SCOPE},
            .DataStore = New FileDataStore(pstrDataFolder, True)}
        Return New GoogleAuthorizationCodeFlow(objInit)
    End Function

    ''' <summary>
    ''' Signs in: through the browser when no account is recorded (the stored token is dropped
    ''' first), else with the stored token. The account's address is then recorded.
    ''' </summary>
    Public Function InitObjectNoMessage() As Boolean
        Try
            Dim objFlow As GoogleAuthorizationCodeFlow = CreateFlow()
            If GetGoogleAccount() = "" Then
                objFlow.DataStore.DeleteAsync(Of Responses.TokenResponse)(USER_ID).Wait()
            End If
            Dim objApp As New AuthorizationCodeInstalledApp(objFlow, New CodeReceiver)
            Using cts As New CancellationTokenSource(TimeSpan.FromMinutes(3))
                Dim objTask As Task(Of UserCredential) = Task.Run(Function() objApp.AuthorizeAsync(USER_ID, cts.Token))
                While Not objTask.IsCompleted
                    RequestSleep()
                End While
                mobjCredential = objTask.Result
            End Using

            Dim objMe As JObject = Request("GET", "people/me?personFields=emailAddresses")
            Dim strAccount As String = CStr(objMe?.SelectToken("emailAddresses[0].value"))
            If strAccount = "" Then Return False
            With pclsREG
                .HKEY = clsRegistory.REGTOPKEY.HKEY_CURRENT_USER
                .SubKey = REGKEY_ACCOUNT
                .SetValue("Account", strAccount)
            End With
            Return True
        Catch ex As Exception
            InfoErrorLog("GC:Init(ERR:" & ex.Message & ")")
            mobjCredential = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' "https://people.googleapis.com/v1/" &amp; the resource name; any case of that prefix, or the
    ''' HTTP/HTTPS markers in its place, comes back lower case. "" stays "".
    ''' </summary>
    Public Function AddIDHttp(ByVal ID As String) As String
        If ID = "" Then Return ""
        Return ID_PREFIX & DeleteIDHttp(ID)
    End Function

    ''' <summary>
    ''' The bare resource name, such as "people/c1" or "contactGroups/abc".
    ''' </summary>
    Public Function DeleteIDHttp(ByVal ID As String) As String
        If ID Is Nothing Then Return ""
        If ID.StartsWith(ID_PREFIX, StringComparison.OrdinalIgnoreCase) Then Return ID.Substring(ID_PREFIX.Length)
        Return ID
    End Function

    ''' <summary>
    ''' Sends one People API request. The answer's JSON, or Nothing when the request failed.
    ''' </summary>
    Private Function Request(ByVal Method As String, ByVal Path As String, Optional ByVal Body As JObject = Nothing) As JObject
        Dim strUrl As String = Server("people.googleapis.com") & "/v1/" & Path
        Try
            If mobjCredential Is Nothing Then
                Dim objFlow As GoogleAuthorizationCodeFlow = CreateFlow()
                Dim objToken As Responses.TokenResponse = objFlow.LoadTokenAsync(USER_ID, CancellationToken.None).Result
                If objToken Is Nothing Then
                    InfoErrorLog("GC:" & Method & " " & strUrl & " (no token)")
                    Return Nothing
                End If
                mobjCredential = New UserCredential(objFlow, USER_ID, objToken)
            End If

            Dim strText As String = Nothing
            Dim intStatus As Integer = Task.Run(Async Function()
                                                    Using objReq As New HttpRequestMessage(New HttpMethod(Method), strUrl)
                                                        objReq.Headers.Authorization = New Headers.AuthenticationHeaderValue("Bearer", Await mobjCredential.GetAccessTokenForRequestAsync())
                                                        If Body IsNot Nothing Then
                                                            objReq.Content = New StringContent(Body.ToString(Newtonsoft.Json.Formatting.None), System.Text.Encoding.UTF8, "application/json")
                                                        End If
                                                        Using objRes As HttpResponseMessage = Await mobjHttp.SendAsync(objReq)
                                                            If objRes.IsSuccessStatusCode Then strText = Await objRes.Content.ReadAsStringAsync()
                                                            Return CInt(objRes.StatusCode)
                                                        End Using
                                                    End Using
                                                End Function).Result
            If psttMainConfig.HttpLogOpt Then InfoErrorLog(Method & " " & strUrl & " " & intStatus)
            If strText Is Nothing Then Return Nothing
            If strText.Trim = "" Then Return New JObject
            Using objReader As New Newtonsoft.Json.JsonTextReader(New IO.StringReader(strText)) With {.DateParseHandling = Newtonsoft.Json.DateParseHandling.None}
                Return JObject.Load(objReader)
            End Using
        Catch ex As Exception
            InfoErrorLog("GC:" & Method & " " & strUrl & " (ERR:" & ex.Message & ")")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Every page of a list: the items under Name of each answer. Nothing on failure.
    ''' </summary>
    Public Function GetList(ByVal Path As String, ByVal Name As String) As JArray
        Dim arrResult As New JArray
        Dim strPageToken As String = ""
        Do
            Dim objPage As JObject = Request("GET", Path & If(strPageToken = "", "", "&pageToken=" & Uri.EscapeDataString(strPageToken)))
            If objPage Is Nothing Then Return Nothing
            If objPage(Name) IsNot Nothing Then
                For Each objItem As JToken In objPage(Name)
                    arrResult.Add(objItem)
                Next
            End If
            strPageToken = CStr(objPage("nextPageToken"))
        Loop While strPageToken <> ""
        Return arrResult
    End Function

    ''' <summary>
    ''' The contact, or Nothing when Google does not have it.
    ''' </summary>
    Public Function Retrieve(ByVal ID As String) As JObject
        Return Request("GET", DeleteIDHttp(ID) & "?personFields=" & PERSON_FIELDS)
    End Function

    ''' <summary>
    ''' Entry I of a list field takes Values(I) unless that is Nothing, else keeps the current one;
    ''' empty entries are dropped.
    ''' </summary>
    Private Function MergeValues(ByVal Current As JToken, ByVal Key As String, ByVal ParamArray Values() As String) As JArray
        Dim arrResult As New JArray
        Dim intCurrent As Integer = If(Current Is Nothing, 0, Current.Count)
        For i As Integer = 0 To Math.Max(Values.Length, intCurrent) - 1
            Dim objEntry As JObject = If(i < intCurrent, CType(Current(i).DeepClone, JObject), New JObject)
            If i < Values.Length AndAlso Values(i) IsNot Nothing Then objEntry(Key) = Values(i)
            If CStr(objEntry(Key)) <> "" Then arrResult.Add(objEntry)
        Next
        Return arrResult
    End Function

    ''' <summary>
    ''' Fills Person with the fields whose arguments are not Nothing, over Current (Nothing for a
    ''' new contact), and gives their names for updatePersonFields.
    ''' </summary>
    Private Function SetPerson(ByVal Person As JObject, ByVal Current As JObject, ByVal FullName As String, ByVal KanaName As String,
                               ByVal Mail1 As String, ByVal Mail2 As String, ByVal Mail3 As String,
                               ByVal Phone1 As String, ByVal Phone2 As String, ByVal Phone3 As String,
                               ByVal Address As String, ByVal GroupID As String) As String
        Dim lstFields As New List(Of String)
        If FullName IsNot Nothing Or KanaName IsNot Nothing Then
            Dim objName As New JObject
            objName("unstructuredName") = If(FullName, GetFullName(Current))
            objName("phoneticFullName") = If(KanaName, CStr(Current?.SelectToken("names[0].phoneticFullName")))
            Person("names") = New JArray(objName)
            lstFields.Add("names")
        End If
        If Mail1 IsNot Nothing Or Mail2 IsNot Nothing Or Mail3 IsNot Nothing Then
            Person("emailAddresses") = MergeValues(Current?("emailAddresses"), "value", Mail1, Mail2, Mail3)
            lstFields.Add("emailAddresses")
        End If
        If Phone1 IsNot Nothing Or Phone2 IsNot Nothing Or Phone3 IsNot Nothing Then
            Person("phoneNumbers") = MergeValues(Current?("phoneNumbers"), "value", Phone1, Phone2, Phone3)
            lstFields.Add("phoneNumbers")
        End If
        If Address IsNot Nothing Then
            Person("addresses") = MergeValues(Nothing, "formattedValue", Address)
            lstFields.Add("addresses")
        End If
        If GroupID IsNot Nothing Then
            ' The contact's user group becomes GroupID; its system groups, myContacts at least, stay.
            Dim lstGroups As New List(Of String)
            If GroupID <> "" Then lstGroups.Add(DeleteIDHttp(GroupID))
            If Current IsNot Nothing AndAlso Current("memberships") IsNot Nothing Then
                If pobjGroupFeed Is Nothing Then GetGroup()
                For Each objMember As JToken In Current("memberships")
                    Dim strGroup As String = CStr(objMember.SelectToken("contactGroupMembership.contactGroupResourceName"))
                    Dim objGroup As JToken = pobjGroupFeed?.FirstOrDefault(Function(g) CStr(g("resourceName")) = strGroup)
                    If objGroup IsNot Nothing AndAlso CStr(objGroup("groupType")) = "SYSTEM_CONTACT_GROUP" AndAlso Not lstGroups.Contains(strGroup) Then lstGroups.Add(strGroup)
                Next
            End If
            If Not lstGroups.Contains(MY_CONTACTS) Then lstGroups.Add(MY_CONTACTS)
            Person("memberships") = New JArray(lstGroups.Select(Function(g) New JObject(New JProperty("contactGroupMembership", New JObject(New JProperty("contactGroupResourceName", g))))))
            lstFields.Add("memberships")
        End If
        Return String.Join(",", lstFields)
    End Function

    ''' <summary>
    ''' The contact's name as CreateContact writes it, or Google's display name.
    ''' </summary>
    Public Function GetFullName(ByVal Person As JObject) As String
        If Person Is Nothing Then Return ""
        Return If(CStr(Person.SelectToken("names[0].unstructuredName")), CStr(Person.SelectToken("names[0].displayName")))
    End Function

    ''' <summary>
    ''' Creates a contact in GroupID ("" for none) and gives it as Google stored it.
    ''' </summary>
    Public Function CreateContact(ByVal FullName As String, ByVal KanaName As String, ByVal Mail1 As String, ByVal Mail2 As String, ByVal Mail3 As String,
                                  ByVal Phone1 As String, ByVal Phone2 As String, ByVal Phone3 As String, ByVal Address As String, ByVal GroupID As String) As JObject
        Dim objPerson As New JObject
        SetPerson(objPerson, Nothing, FullName, KanaName, Mail1, Mail2, Mail3, Phone1, Phone2, Phone3, Address, GroupID)
        Return Request("POST", "people:createContact?personFields=" & PERSON_FIELDS, objPerson)
    End Function

    ''' <summary>
    ''' Changes the fields whose arguments are not Nothing; the others stay as Google has them.
    ''' </summary>
    Public Function UpdateContact(ByVal ID As String, ByVal FullName As String, ByVal KanaName As String, ByVal Mail1 As String, ByVal Mail2 As String, ByVal Mail3 As String,
                                  ByVal Phone1 As String, ByVal Phone2 As String, ByVal Phone3 As String, ByVal Address As String, ByVal GroupID As String) As JObject
        Dim objCurrent As JObject = Retrieve(ID)
        If objCurrent Is Nothing Then Return Nothing
        Dim objPerson As New JObject(New JProperty("etag", objCurrent("etag")))
        Dim strFields As String = SetPerson(objPerson, objCurrent, FullName, KanaName, Mail1, Mail2, Mail3, Phone1, Phone2, Phone3, Address, GroupID)
        If strFields = "" Then Return objCurrent
        Return Request("PATCH", DeleteIDHttp(ID) & ":updateContact?updatePersonFields=" & strFields & "&personFields=" & PERSON_FIELDS, objPerson)
    End Function

    ''' <summary>
    ''' The new group's ID, or Nothing on failure.
    ''' </summary>
    Public Function CreateGroup(ByVal Title As String) As String
        Dim objGroup As JObject = Request("POST", "contactGroups", New JObject(New JProperty("contactGroup", New JObject(New JProperty("name", Title)))))
        If objGroup Is Nothing Then Return Nothing
        Return AddIDHttp(CStr(objGroup("resourceName")))
    End Function

    Public Function UpdateGroup(ByVal ID As String, ByVal Title As String) As JObject
        Dim objCurrent As JObject = Request("GET", DeleteIDHttp(ID))
        If objCurrent Is Nothing Then Return Nothing
        Dim objGroup As New JObject(New JProperty("name", Title), New JProperty("etag", objCurrent("etag")))
        Return Request("PUT", DeleteIDHttp(ID), New JObject(New JProperty("contactGroup", objGroup)))
    End Function

    Public Function DeleteGroup(ByVal ID As String) As Boolean
        Return Request("DELETE", DeleteIDHttp(ID)) IsNot Nothing
    End Function

    Public Function DeleteContacts(ByVal ID As String) As Boolean
        Return Request("DELETE", DeleteIDHttp(ID) & ":deleteContact") IsNot Nothing
    End Function

    ''' <summary>
    ''' The newest updateTime of the groups and of the contacts, and for each a value that changes
    ''' when one is added or deleted (their resource names, hashed).
    ''' </summary>
    Public Function GetGoogleLastDate(ByRef GroupDate As DateTime, ByRef ContactDate As DateTime, ByRef GroupValue As String, ByRef ContactValue As String) As Boolean
        Dim arrGroups As JArray = GetList("contactGroups?pageSize=1000", "contactGroups")
        Dim arrContacts As JArray = GetList("people/me/connections?personFields=metadata&pageSize=1000", "connections")
        If arrGroups Is Nothing Or arrContacts Is Nothing Then Return False
        GetGoogleLastDate(arrGroups, arrContacts, GroupDate, ContactDate, GroupValue, ContactValue)
        Return True
    End Function

    ''' <summary>
    ''' The same values for groups and contacts already fetched.
    ''' </summary>
    Public Sub GetGoogleLastDate(ByVal Groups As JArray, ByVal Contacts As JArray, ByRef GroupDate As DateTime, ByRef ContactDate As DateTime, ByRef GroupValue As String, ByRef ContactValue As String)
        GroupDate = LastDate(Groups, "metadata.updateTime")
        ContactDate = LastDate(Contacts, "metadata.sources[*].updateTime")
        GroupValue = NamesValue(Groups)
        ContactValue = NamesValue(Contacts)
    End Sub

    Private Function LastDate(ByVal Items As JArray, ByVal Path As String) As DateTime
        Dim dtResult As DateTime = Nothing
        For Each objTime As JToken In Items.SelectTokens("[*]." & Path)
            Dim dtTime As DateTime = DateTime.Parse(CStr(objTime), Globalization.CultureInfo.InvariantCulture)
            If dtTime > dtResult Then dtResult = dtTime
        Next
        Return dtResult
    End Function

    Private Function NamesValue(ByVal Items As JArray) As String
        Dim strNames As String = String.Join(vbLf, Items.Select(Function(i) CStr(i("resourceName"))).OrderBy(Function(n) n, StringComparer.Ordinal))
        Using objMD5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Return Items.Count & ":" & BitConverter.ToString(objMD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(strNames))).Replace("-", "")
        End Using
    End Function

    ''' <summary>
    ''' The number of contacts, -1 on error.
    ''' </summary>
    Public Function GetContactCount() As Integer
        Dim objPage As JObject = Request("GET", "people/me/connections?personFields=metadata&pageSize=1")
        If objPage Is Nothing Then Return -1
        Return CInt(If(objPage("totalItems"), 0))
    End Function
End Class
