Option Strict On

' Stand-in for Google's servers, for running and testing the program on a machine that cannot
' reach them: "GoogleServer.exe PORT SEED.json" serves on http://127.0.0.1:PORT/
'   /o/oauth2/v2/auth   the sign-in page: answers at once with a redirect to redirect_uri carrying
'                       a code (no consent screen)
'   /token              the token endpoint (authorization_code and refresh_token grants)
'   /v1/...             the People API v1 calls the program makes, on the bearer tokens issued here
' The contacts and groups live in memory, seeded from SEED.json ("account", "contactGroups" and
' "connections" in the People API's own form); the system groups myContacts and starred are always
' there. Adds, changes and deletes are real, with new etags and updateTimes, and memberships kept.

Public Module Program
    Private mstrAccount As String = ""
    Private ReadOnly mlstPeople As New List(Of JObject)
    Private ReadOnly mlstGroups As New List(Of JObject)
    Private ReadOnly mlstCodes As New HashSet(Of String)
    Private ReadOnly mlstAccessTokens As New HashSet(Of String)
    Private ReadOnly mlstRefreshTokens As New HashSet(Of String)
    Private mintNextId As Integer = 1
    Private mdtLastTime As DateTime = DateTime.MinValue

    Private Const MY_CONTACTS As String = "contactGroups/myContacts"

    Public Function Main(ByVal Args() As String) As Integer
        If Args.Length <> 2 Then
            Console.Error.WriteLine("usage: GoogleServer.exe PORT SEED.json")
            Return 2
        End If
        Seed(ParseJson(IO.File.ReadAllText(Args(1))))

        Dim objListener As New Net.HttpListener
        objListener.Prefixes.Add("http://127.0.0.1:" & Args(0) & "/")
        objListener.Start()
        Console.WriteLine("listening on http://127.0.0.1:" & Args(0) & "/")
        Do
            Dim objContext As Net.HttpListenerContext = objListener.GetContext()
            Try
                Handle(objContext)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString)
                Reply(objContext, 500, ApiError(500, "INTERNAL", ex.Message))
            End Try
        Loop
    End Function

    Private Function ParseJson(ByVal Text As String) As JObject
        Using objReader As New Newtonsoft.Json.JsonTextReader(New IO.StringReader(Text)) With {.DateParseHandling = Newtonsoft.Json.DateParseHandling.None}
            Return JObject.Load(objReader)
        End Using
    End Function

    Private Sub Seed(ByVal Data As JObject)
        mstrAccount = CStr(Data("account"))
        ' Only these two system groups exist in this stub. Google's contactGroups list also holds
        ' other system groups, such as family, friends and coworkers.
        AddGroup(MY_CONTACTS, "myContacts", "My Contacts", "SYSTEM_CONTACT_GROUP")
        AddGroup("contactGroups/starred", "starred", "Starred", "SYSTEM_CONTACT_GROUP")
        For Each objGroup As JToken In If(Data("contactGroups"), New JArray)
            AddGroup(CStr(objGroup("resourceName")), CStr(objGroup("name")), CStr(objGroup("name")), "USER_CONTACT_GROUP")
        Next
        For Each objPerson As JToken In If(Data("connections"), New JArray)
            AddPerson(CType(objPerson, JObject))
        Next
    End Sub

    Private Function NewId() As String
        mintNextId += 1
        Return Guid.NewGuid.ToString("N").Substring(0, 12) & mintNextId.ToString("x")
    End Function

    ''' <summary>
    ''' A time later than any given before, in the form Google writes.
    ''' </summary>
    Private Function NewTime() As String
        Dim dtNow As DateTime = DateTime.UtcNow
        If dtNow <= mdtLastTime Then dtNow = mdtLastTime.AddTicks(10)
        mdtLastTime = dtNow
        Return dtNow.ToString("yyyy-MM-dd'T'HH:mm:ss.ffffff'Z'")
    End Function

    Private Function AddGroup(ByVal ResourceName As String, ByVal Name As String, ByVal FormattedName As String, ByVal GroupType As String) As JObject
        Dim objGroup As New JObject(New JProperty("resourceName", If(ResourceName, "contactGroups/" & NewId())),
                                    New JProperty("groupType", GroupType),
                                    New JProperty("name", Name),
                                    New JProperty("formattedName", FormattedName))
        TouchGroup(objGroup)
        mlstGroups.Add(objGroup)
        Return objGroup
    End Function

    Private Sub TouchGroup(ByVal Group As JObject)
        Group("etag") = NewId()
        Group("metadata") = New JObject(New JProperty("updateTime", NewTime()))
    End Sub

    ''' <summary>
    ''' Stores a new contact; every contact is in myContacts.
    ''' </summary>
    Private Function AddPerson(ByVal Person As JObject) As JObject
        Dim strId As String = "c" & NewId()
        Person("resourceName") = "people/" & strId
        If Not Groups(Person).Contains(MY_CONTACTS) Then
            If Person("memberships") Is Nothing Then Person("memberships") = New JArray
            CType(Person("memberships"), JArray).Add(Membership(MY_CONTACTS))
        End If
        TouchPerson(Person)
        mlstPeople.Add(Person)
        Return Person
    End Function

    Private Sub TouchPerson(ByVal Person As JObject)
        Person("etag") = NewId()
        Person("metadata") = New JObject(New JProperty("sources", New JArray(
            New JObject(New JProperty("type", "CONTACT"), New JProperty("id", CStr(Person("resourceName")).Substring(7)),
                        New JProperty("etag", Person("etag")), New JProperty("updateTime", NewTime())))))
    End Sub

    Private Function Membership(ByVal GroupName As String) As JObject
        Return New JObject(New JProperty("contactGroupMembership", New JObject(New JProperty("contactGroupResourceName", GroupName))))
    End Function

    Private Function Groups(ByVal Person As JObject) As List(Of String)
        Return Person.SelectTokens("memberships[*].contactGroupMembership.contactGroupResourceName").Select(Function(g) CStr(g)).ToList
    End Function

    ''' <summary>
    ''' The contact with only the fields personFields asks for, as the API answers.
    ''' </summary>
    Private Function PersonView(ByVal Person As JObject, ByVal PersonFields As String) As JObject
        Dim objView As New JObject(New JProperty("resourceName", Person("resourceName")), New JProperty("etag", Person("etag")))
        ' When personFields is absent or empty, this stub answers with only resourceName and etag.
        ' Google instead rejects a people get or a connections list that names no personFields.
        For Each strField As String In If(PersonFields, "").Split(","c)
            If Person(strField) IsNot Nothing Then objView(strField) = Person(strField).DeepClone
        Next
        If Person("names") IsNot Nothing AndAlso objView("names") IsNot Nothing Then
            ' displayName is copied from the stored unstructuredName, so a name without one gets a
            ' null displayName. Google composes displayName itself on the server.
            For Each objName As JObject In objView("names")
                objName("displayName") = objName("unstructuredName")
            Next
        End If
        Return objView
    End Function

    Private Function GroupView(ByVal Group As JObject) As JObject
        Dim objView As JObject = CType(Group.DeepClone, JObject)
        objView("memberCount") = mlstPeople.Where(Function(p) Groups(p).Contains(CStr(Group("resourceName")))).Count
        Return objView
    End Function

    Private Function ApiError(ByVal Code As Integer, ByVal Status As String, ByVal Message As String) As JObject
        Return New JObject(New JProperty("error", New JObject(New JProperty("code", Code), New JProperty("message", Message), New JProperty("status", Status))))
    End Function

    Private Sub Reply(ByVal Context As Net.HttpListenerContext, ByVal Status As Integer, ByVal Body As JObject)
        Dim bytBody() As Byte = Text.Encoding.UTF8.GetBytes(Body.ToString)
        Context.Response.StatusCode = Status
        Context.Response.ContentType = "application/json; charset=UTF-8"
        Context.Response.ContentLength64 = bytBody.Length
        Context.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
        Context.Response.Close()
    End Sub

    ''' <summary>
    ''' The fields of an application/x-www-form-urlencoded body.
    ''' </summary>
    Private Function ParseForm(ByVal Body As String) As Dictionary(Of String, String)
        Dim dicForm As New Dictionary(Of String, String)
        For Each strPair As String In Body.Split("&"c)
            Dim intEq As Integer = strPair.IndexOf("="c)
            If intEq > 0 Then dicForm(Uri.UnescapeDataString(strPair.Substring(0, intEq).Replace("+", " "))) = Uri.UnescapeDataString(strPair.Substring(intEq + 1).Replace("+", " "))
        Next
        Return dicForm
    End Function

    ''' <summary>
    ''' A page of Items from the offset pageToken gives, pageSize long (100 when not given).
    ''' </summary>
    Private Function Page(ByVal Query As Specialized.NameValueCollection, ByVal Name As String, ByVal Items As List(Of JObject)) As JObject
        Dim intStart As Integer = If(Query("pageToken") Is Nothing, 0, CInt(Query("pageToken")))
        Dim intSize As Integer = If(Query("pageSize") Is Nothing, 100, Math.Min(CInt(Query("pageSize")), 1000))
        Dim objPage As New JObject(New JProperty(Name, New JArray(Items.Skip(intStart).Take(intSize))),
                                   New JProperty("totalItems", Items.Count))
        ' The page token is the plain offset of the next item, where Google's tokens are opaque
        ' strings. A token that is not a number makes CInt throw, and Main answers 500 rather than
        ' Google's 400.
        If intStart + intSize < Items.Count Then objPage("nextPageToken") = CStr(intStart + intSize)
        Return objPage
    End Function

    Private Sub Handle(ByVal Context As Net.HttpListenerContext)
        Dim objRequest As Net.HttpListenerRequest = Context.Request
        Dim strPath As String = Uri.UnescapeDataString(objRequest.Url.AbsolutePath)
        Dim objQuery As Specialized.NameValueCollection = objRequest.QueryString
        Dim strBody As String
        Using objBodyReader As New IO.StreamReader(objRequest.InputStream, Text.Encoding.UTF8)
            strBody = objBodyReader.ReadToEnd
        End Using
        Console.WriteLine(objRequest.HttpMethod & " " & objRequest.Url.PathAndQuery)

        ' Every query parameter except redirect_uri, state and scope is ignored. client_id and
        ' response_type go unchecked, and redirect_uri is not matched against registered URIs as
        ' Google matches it.
        If strPath = "/o/oauth2/v2/auth" Then
            Dim strCode As String = NewId()
            mlstCodes.Add(strCode)
            Context.Response.Redirect(objQuery("redirect_uri") & "?code=" & strCode & "&state=" & Uri.EscapeDataString(If(objQuery("state"), "")) & "&scope=" & Uri.EscapeDataString(If(objQuery("scope"), "")))
            Context.Response.Close()
            Return
        End If

        If strPath = "/token" Then
            Dim dicForm As Dictionary(Of String, String) = ParseForm(strBody)
            Dim strRefresh As String = Nothing
            ' A code works only once, as at Google, but the client_id, client_secret and
            ' redirect_uri of the token request are never compared with those of the sign-in.
            If dicForm.ContainsKey("code") AndAlso mlstCodes.Remove(dicForm("code")) Then
                strRefresh = NewId()
                mlstRefreshTokens.Add(strRefresh)
            ElseIf dicForm.ContainsKey("refresh_token") AndAlso mlstRefreshTokens.Contains(dicForm("refresh_token")) Then
                strRefresh = dicForm("refresh_token")
            Else
                Reply(Context, 400, New JObject(New JProperty("error", "invalid_grant")))
                Return
            End If
            ' Access and refresh tokens here never expire and are never revoked, even though
            ' expires_in tells the client 3599 seconds. The scope returned is always contacts,
            ' whatever the sign-in asked for.
            Dim strAccess As String = NewId()
            mlstAccessTokens.Add(strAccess)
            Reply(Context, 200, New JObject(New JProperty("access_token", strAccess), New JProperty("expires_in", 3599),
                                            New JProperty("refresh_token", strRefresh), New JProperty("token_type", "Bearer"),
                                            New JProperty("scope", "https://www.googleapis.com/auth/contacts")))
            Return
        End If

        Dim strAuth As String = If(objRequest.Headers("Authorization"), "")
        If Not strAuth.StartsWith("Bearer ") OrElse Not mlstAccessTokens.Contains(strAuth.Substring(7)) Then
            Reply(Context, 401, ApiError(401, "UNAUTHENTICATED", "Request had invalid authentication credentials."))
            Return
        End If
        Dim objBody As JObject = If(strBody.Trim = "", New JObject, ParseJson(strBody))
        Dim intStatus As Integer = 200
        Dim objResult As JObject = People(objRequest.HttpMethod, strPath, objQuery, objBody, intStatus)
        Reply(Context, intStatus, objResult)
    End Sub

    ''' <summary>
    ''' The People API v1 calls. Status receives the HTTP status of the answer.
    ''' </summary>
    Private Function People(ByVal Method As String, ByVal Path As String, ByVal Query As Specialized.NameValueCollection, ByVal Body As JObject, ByRef Status As Integer) As JObject
        Dim strFields As String = Query("personFields")
        Dim strName As String = Path.Substring(4)
        Dim strAction As String = ""
        If strName.Contains(":") Then
            strAction = strName.Substring(strName.IndexOf(":"c) + 1)
            strName = strName.Substring(0, strName.IndexOf(":"c))
        End If

        If Method = "GET" And strName = "people/me" Then
            Return New JObject(New JProperty("resourceName", "people/me"), New JProperty("etag", "me"),
                               New JProperty("emailAddresses", New JArray(New JObject(New JProperty("value", mstrAccount)))))
        End If
        If Method = "GET" And strName = "people/me/connections" Then
            Return Page(Query, "connections", mlstPeople.Select(Function(p) PersonView(p, strFields)).ToList)
        End If
        If Method = "POST" And strName = "people" And strAction = "createContact" Then
            Return PersonView(AddPerson(CType(Body.DeepClone, JObject)), strFields)
        End If
        If Method = "GET" And strName = "contactGroups" Then
            Return Page(Query, "contactGroups", mlstGroups.Select(Function(g) GroupView(g)).ToList)
        End If
        If Method = "POST" And strName = "contactGroups" Then
            Dim strTitle As String = CStr(Body.SelectToken("contactGroup.name"))
            If strTitle = "" Then Status = 400 : Return ApiError(400, "INVALID_ARGUMENT", "Contact group name is empty.")
            If mlstGroups.Any(Function(g) CStr(g("name")) = strTitle) Then Status = 409 : Return ApiError(409, "ALREADY_EXISTS", "Contact group name already exists.")
            Return GroupView(AddGroup(Nothing, strTitle, strTitle, "USER_CONTACT_GROUP"))
        End If

        Dim objPerson As JObject = mlstPeople.FirstOrDefault(Function(p) CStr(p("resourceName")) = strName)
        Dim objGroup As JObject = mlstGroups.FirstOrDefault(Function(g) CStr(g("resourceName")) = strName)

        If objPerson IsNot Nothing Then
            Select Case Method & ":" & strAction
                Case "GET:"
                    Return PersonView(objPerson, strFields)
                Case "PATCH:updateContact"
                    If CStr(Body("etag")) <> CStr(objPerson("etag")) Then
                        Status = 400
                        Return ApiError(400, "FAILED_PRECONDITION", "Request person.etag is different than the current person.etag.")
                    End If
                    For Each strField As String In If(Query("updatePersonFields"), "").Split(","c)
                        If Body(strField) Is Nothing Then objPerson.Remove(strField) Else objPerson(strField) = Body(strField).DeepClone
                    Next
                    TouchPerson(objPerson)
                    Return PersonView(objPerson, strFields)
                Case "DELETE:deleteContact"
                    mlstPeople.Remove(objPerson)
                    Return New JObject
            End Select
        End If

        If objGroup IsNot Nothing Then
            Select Case Method
                Case "GET"
                    Return GroupView(objGroup)
                Case "PUT"
                    If CStr(Body.SelectToken("contactGroup.etag")) <> CStr(objGroup("etag")) Then
                        Status = 400
                        Return ApiError(400, "FAILED_PRECONDITION", "Request contactGroup.etag is different than the current etag.")
                    End If
                    objGroup("name") = Body.SelectToken("contactGroup.name")
                    objGroup("formattedName") = Body.SelectToken("contactGroup.name")
                    TouchGroup(objGroup)
                    Return GroupView(objGroup)
                Case "DELETE"
                    If CStr(objGroup("groupType")) <> "USER_CONTACT_GROUP" Then
                        Status = 400
                        Return ApiError(400, "FAILED_PRECONDITION", "System contact groups cannot be deleted.")
                    End If
                    mlstGroups.Remove(objGroup)
                    For Each objMember As JObject In mlstPeople.ToList
                        Dim objLink As JToken = objMember.SelectTokens("memberships[*]").FirstOrDefault(Function(m) CStr(m.SelectToken("contactGroupMembership.contactGroupResourceName")) = strName)
                        If objLink IsNot Nothing Then
                            If Query("deleteContacts") = "true" Then
                                mlstPeople.Remove(objMember)
                            Else
                                objLink.Remove()
                                TouchPerson(objMember)
                            End If
                        End If
                    Next
                    Return New JObject
            End Select
        End If

        Status = 404
        Return ApiError(404, "NOT_FOUND", "Requested entity was not found.")
    End Function
End Module
