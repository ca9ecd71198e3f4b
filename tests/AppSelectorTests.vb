''' <summary>
''' Talks HTTP to the site that "bash run.sh test" serves. Each test puts back the data file it found,
''' and the licence test removes its licence file.
''' </summary>
Public Class AppSelectorTests
    Implements IDisposable

    ''' <summary>
    ''' The site's port comes from the PORT environment variable, or 8080 when it is unset.
    ''' </summary>
    Private Shared ReadOnly Site As New Uri("http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PORT"), "8080") & "/")
    ''' <summary>
    ''' Climbs from the test assembly's folder to the served site's App_Data, so the tests read and
    ''' edit the same files the site uses.
    ''' </summary>
    Private Shared ReadOnly AppData As String = Path.GetFullPath(Path.Combine(New Uri(GetType(AppSelectorTests).Assembly.CodeBase).LocalPath, "../../../../../src/App_Data"))
    ''' <summary>
    ''' xUnit makes a new instance for each test and disposes it afterwards, so Dispose undoes each
    ''' test's edits to the data file.
    ''' </summary>
    Private ReadOnly SavedData As Byte() = File.ReadAllBytes(Path.Combine(AppData, "AppData.xml"))

    Public Sub Dispose() Implements IDisposable.Dispose
        File.WriteAllBytes(Path.Combine(AppData, "AppData.xml"), SavedData)
    End Sub

    ''' <summary>
    ''' Each client has its own cookie handler and so its own session. The test accounts use their
    ''' user name as the password. The redirect to AppSelector.aspx is followed, so a success status
    ''' means that page loaded.
    ''' </summary>
    Private Shared Function SignIn(userName As String) As HttpClient
        Dim client As New HttpClient With {.BaseAddress = Site}
        Dim form As New Dictionary(Of String, String) From {{"UserName", userName}, {"Password", userName}}
        Assert.True(client.PostAsync("Login.aspx", New FormUrlEncodedContent(form)).Result.IsSuccessStatusCode)
        Return client
    End Function

    Private Shared Function GetPage(client As HttpClient, Optional query As String = "") As String
        Return client.GetStringAsync("AppSelector.aspx" & query).Result
    End Function

    ''' <summary>Clicks a server button of the page: the __doPostBack that its onclick renders.</summary>
    Private Shared Function PostBack(client As HttpClient, page As String, button As String, Optional list As String = "", Optional value As String = "") As String
        ' __EVENTTARGET names the button, as the rendered __doPostBack would, and the list and
        ' value pair stands for the posted dropdown selection.
        Dim form As New Dictionary(Of String, String) From {{"__EVENTTARGET", button}, {"__EVENTARGUMENT", ""}, {list, value}}
        ' The view state and event validation fields must be sent back from the previous page.
        ' Without them the postback fails validation, and the lists, which are filled only on the
        ' first request, come back empty.
        For Each field As Match In Regex.Matches(page, "id=""(__VIEWSTATE|__EVENTVALIDATION)"" value=""([^""]*)""")
            form(field.Groups(1).Value) = field.Groups(2).Value
        Next
        Return client.PostAsync("AppSelector.aspx", New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub OpensForTheSignedInUser()
        Dim page As String = GetPage(SignIn("admin"), "?Module=W'P")
        ' The real name from the session appears twice in the page.
        Assert.Equal(2, Regex.Matches(page, "<span class=""TextBold"">John Smith</span>").Count)
        Assert.Contains("<span class=""TextNormal"">Ward Nurse</span>", page)
        Assert.Contains("SaveLocalStorage('IdleTimoutMinutes', '20');", page)
        Assert.Contains("if ('W\u0027P' == 'WP')", page)
        ' A plain GET registers no save message.
        Assert.DoesNotContain(".show();//", page)
        ' A user with no defaults sees the first hospital; the menu has a link for each module.
        page = GetPage(SignIn("guest"))
        Assert.Contains("<span class=""TextBold"">Guest</span>", page)
        ' guest has no saved defaults, so the header shows the first hospital.
        Assert.Contains("<h1 id=""lblHospital"" class=""HospName"">City General Hospital</h1>", page)
        ' The pattern matches only module entries, whose Name attribute is followed by Link.
        For Each link As Match In Regex.Matches(File.ReadAllText(Path.Combine(AppData, "AppData.xml")), "Name=""([^""]*)"" Link=""([^""]*)""")
            Assert.Contains("<a href=""" & link.Groups(2).Value & """>" & link.Groups(1).Value & "</a>", page)
        Next
        ' A Module value that looks like markup is refused by request validation.
        Assert.Equal(500, CInt(SignIn("admin").GetAsync("AppSelector.aspx?Module=<b>").Result.StatusCode))
    End Sub

    <Fact>
    Public Sub SavesTheDefaultHospital()
        Dim client As HttpClient = SignIn("guest")
        ' Selecting Id 3 changes the header in the same response, because PreRender runs after the
        ' click.
        Dim page As String = PostBack(client, GetPage(client), "btnSaveHospital", "cmbDefaultHospital", "3")
        Assert.Contains("$('#divSaveMessage').show();", page)
        Assert.Contains(">Hillcrest Clinic</h1>", page)
        ' A fresh sign-in starts a new session, so the selection must come from the saved file.
        page = GetPage(SignIn("guest"))
        Assert.Contains("<option selected=""selected"" value=""3"">", page)
        Assert.Contains(">Hillcrest Clinic</h1>", page)
        ' A save that fails shows its message instead: here the data file has lost its UserDefaults.
        Dim dataFile As String = Path.Combine(AppData, "AppData.xml")
        ' Removes the UserDefaults element whether it is empty or not. Singleline lets .*? span
        ' lines, and SaveUserDefault then throws.
        File.WriteAllText(dataFile, Regex.Replace(File.ReadAllText(dataFile), "<UserDefaults( />|>.*?</UserDefaults>)", "", RegexOptions.Singleline))
        page = PostBack(client, GetPage(client), "btnSaveHospital", "cmbDefaultHospital", "2")
        ' The error script carries some non-empty message, whatever its text.
        Assert.Matches("\$\('#divErrorMessage'\)\.text\('.+'\)\.show\(\);", page)
        Assert.DoesNotContain("$('#divSaveMessage').show();", page)
    End Sub

    <Fact>
    Public Sub SavesTheDefaultModule()
        Dim client As HttpClient = SignIn("guest")
        ' Saves module IP and checks that a new session sees it preselected.
        Assert.Contains("$('#divSaveMessage').show();", PostBack(client, GetPage(client), "btnSave", "cmbModules", "IP"))
        Assert.Contains("<option selected=""selected"" value=""IP"">", GetPage(SignIn("guest")))
    End Sub

    <Fact>
    Public Sub ShowsTheKeptLicenseUntilRefreshed()
        Dim licenseFile As String = Path.Combine(AppData, "License.xml")
        Dim client As HttpClient = SignIn("admin")
        Try
            File.WriteAllText(licenseFile, "<License><Info>Licensed to</Info><Company>Acme</Company><SerialNumber>S-1</SerialNumber></License>")
            ' The refresh loads the new file into the Shared licence that every request uses.
            Dim page As String = PostBack(client, GetPage(client), "btnRefreshLicense")
            Assert.Contains("<label id=""lblLicenseCompany"" class=""EnableSelection"" style=""cursor: text;font-weight: bold;color: #616161;"">Acme</label>", page)
            Assert.Contains(">S-1</label>", page)
            File.WriteAllText(licenseFile, "<License><Info>Licensed to</Info><Company>Zenith</Company><SerialNumber>S-2</SerialNumber></License>")
            ' A plain GET still shows S-1, because the file changed but the kept licence was not
            ' read again.
            page = GetPage(client)
            Assert.Contains(">S-1</label>", page)
            Assert.Contains(">S-2</label>", PostBack(client, page, "btnRefreshLicense"))
        Finally
            ' The file is deleted in Finally so that later tests start with no licence file.
            File.Delete(licenseFile)
        End Try
        ' With the file gone, the refresh sets the licence to Nothing and the labels are emptied.
        Assert.DoesNotContain(">S-2</label>", PostBack(client, GetPage(client), "btnRefreshLicense"))
    End Sub

End Class
