Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>A copy of the portal with test data, served by the web host stand-in on a loopback port.</summary>
Public Class PortalFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture serves a copy under its own GUID-named temp folder, removed in Dispose.
    ''' </summary>
    Public ReadOnly Site As String = Path.Combine(Path.GetTempPath(), "lpf-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly BaseUrl As String
    Private ReadOnly Host As WebHost.Server

    ''' <summary>
    ''' Finds the repository root by walking up from the test output folder to Program.sln, copies
    ''' the site's files into Site, writes the App_Data test data, then starts the web host on a
    ''' free loopback port; BaseUrl is set only once the host runs.
    ''' </summary>
    Public Sub New()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "Program.sln"))
            ' Trimming the trailing '/' makes GetDirectoryName climb one level instead of just
            ' dropping the slash.
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Dim src As String = Path.Combine(root, "009_rentelinmelbedorLiveProjectFolde", "src")
        For Each f As String In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            ' The +1 skips the separator after src.
            Dim rel As String = f.Substring(src.Length + 1)
            ' Build output, the source App_Data (rebuilt by WriteData) and .vb sources are left
            ' out.
            If rel.StartsWith("obj/") OrElse rel.StartsWith("App_Data/") OrElse f.EndsWith(".vb") Then Continue For
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Site, rel)))
            File.Copy(f, Path.Combine(Site, rel))
        Next
        WriteData()
        ' Port 0 has the system pick a free port; the probe is stopped so the host can bind it.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Host = WebHost.Server.Start(Site, port)
        BaseUrl = "http://127.0.0.1:" & port
    End Sub

    ''' <summary>
    ''' Writes a file below the site's App_Data, creating its folders; an XElement is saved as XML,
    ''' any other content as text through CStr.
    ''' </summary>
    Public Sub Write(ByVal rel As String, ByVal content As Object)
        Dim p As String = Path.Combine(Site, "App_Data", rel)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        If TypeOf content Is XElement Then CType(content, XElement).Save(p) Else File.WriteAllText(p, CStr(content))
    End Sub

    ''' <summary>
    ''' One ACL element per address id, each granting View.
    ''' </summary>
    Private Shared Function Acl(ByVal ParamArray ids() As Integer) As XElement()
        Return ids.Select(Function(i) <ACL><IdAddress><%= i %></IdAddress><View>true</View></ACL>).ToArray()
    End Function

    ''' <summary>
    ''' Builds job n with a two-digit number J-nn, a start on day n of the same month and an end far
    ''' in the future; updated becomes its LastUpdateDate text.
    ''' </summary>
    Private Shared Function Job(ByVal n As Integer, ByVal state As Integer, ByVal updated As String) As XElement
        Return <Job><IdJob><%= n %></IdJob><Number>J-<%= n.ToString("00") %></Number><ProjectNumber>500</ProjectNumber>
                   <Caption>Job <%= n %></Caption><StartDate>2020-01-<%= n.ToString("00") %>T00:00:00</StartDate>
                   <EndDate>2099-01-01T00:00:00</EndDate><IdJobState><%= state %></IdJobState><LastUpdateDate><%= updated %></LastUpdateDate></Job>
    End Function

    ''' <summary>
    ''' Writes one login file named after the login name and address id, with a password built from
    ''' the id, project 500 as accessible and own project, the given number of jobs, one task and
    ''' one resource assignment.
    ''' </summary>
    Private Sub WriteLogin(ByVal id As Integer, ByVal name As String, ByVal jobs As Integer)
        ' Job n gets state 1 + n Mod 3, so states cycle 2, 3, 1 for n = 1, 2, 3; only job 1 gets a
        ' LastUpdateDate far in the future, so only it counts as changed since the last login.
        Write("Logins/" & name & ",IdAddress=" & id & ".xml",
            <Login><Address><IdAddress><%= id %></IdAddress><Password>pw<%= id %></Password><Loginname><%= name %></Loginname></Address>
                <AccessableProjects><Project><Number>500</Number><Caption>Halle</Caption></Project></AccessableProjects>
                <MyProjects><Project><Number>500</Number><Caption>Halle</Caption><StartDate>2020-01-01T00:00:00</StartDate>
                    <EndDate>2099-01-01T00:00:00</EndDate><IdProjectState>2</IdProjectState><LastUpdateDate>2020-01-01T00:00:00</LastUpdateDate></Project></MyProjects>
                <MyJobs><%= Enumerable.Range(1, jobs).Select(Function(n) Job(n, 1 + n Mod 3, If(n = 1, "2030-01-01T00:00:00", "2020-01-01T00:00:00"))) %></MyJobs>
                <MyTasks><Task><Caption>Stromplan</Caption><ToDoDate>2020-02-01T00:00:00</ToDoDate><LastUpdateDate>2020-01-01T00:00:00</LastUpdateDate></Task></MyTasks>
                <MyResourceAssignments><ResourceAssignment><ProjectNumber>500</ProjectNumber><Job>Aufbau</Job><StartDate>2020-01-01T00:00:00</StartDate>
                    <EndDate>2020-01-02T00:00:00</EndDate><ResourceFunction>Techniker</ResourceFunction></ResourceAssignment></MyResourceAssignments>
            </Login>)
    End Sub

    ''' <summary>
    ''' Writes the settings, three logins, project 500 with its nested parts and three attachments,
    ''' project 501, and the attachment files.
    ''' </summary>
    Private Sub WriteData()
        ' State colours are ARGB integers: -65536 × n gives FFFF0000, FFFE0000 and FFFD0000 for n
        ' = 1, 2, 3, so JobState.3 renders as #FD0000; -16776961 is FF0000FF, rendered as #0000FF.
        Write("Settings.xml", <Settings><Properties>
                                  <%= Enumerable.Range(1, 3).Select(Function(n) <WebProperty><Name>JobState.<%= n %>.Color</Name><Value><%= -65536 * n %></Value></WebProperty>) %>
                                  <WebProperty><Name>ProjectState.2.Color</Name><Value>-16776961</Value></WebProperty>
                                  <WebProperty><Name>ProjectRTF.Custom1</Name><Value>Anfahrt</Value></WebProperty>
                              </Properties></Settings>)
        ' Twelve jobs for the first login fill more than one page of the jobs grid; the other
        ' logins get a single job.
        WriteLogin(1, "anna@test", 12)
        WriteLogin(2, "bert@test", 1)
        WriteLogin(3, "carl@test", 1)
        ' All three logins may view project 500, but its RTF, job, allocation, group, task and
        ' appointment lists grant address 1 only; Plan A.txt is shared with address 2, and the
        ' third attachment's name leads into project 501's folder.
        Write("Projects/500,IdProject=5.xml",
            <Project><ACLs><%= Acl(1, 2, 3) %></ACLs><Number>500</Number><Caption>Halle</Caption><Customer>Stadt</Customer>
                <ACLsRTF><%= Acl(1) %></ACLsRTF><RTF><Custom1>Tor 3</Custom1></RTF>
                <Jobs><Job><ACLs><%= Acl(1) %></ACLs><Number>J-01</Number><Caption>Aufbau</Caption><StartDate>2020-01-01T00:00:00</StartDate>
                    <EndDate>2020-01-03T00:00:00</EndDate><IdJobState>1</IdJobState>
                    <ACLsRessourceFunctionAllocations><%= Acl(1) %></ACLsRessourceFunctionAllocations>
                    <ResourceFunctionAllocations><ResourceFunctionAllocation><Quantity>1</Quantity><StartDate>2020-01-01T00:00:00</StartDate>
                        <EndDate>2020-01-02T00:00:00</EndDate><ResourceFunction>Techniker</ResourceFunction>
                        <ResourceAllocations><ResourceAllocation><Displayname>Karl</Displayname><IdResourceAllocationState>1</IdResourceAllocationState></ResourceAllocation></ResourceAllocations>
                    </ResourceFunctionAllocation></ResourceFunctionAllocations>
                    <ACLsGroups><%= Acl(1) %></ACLsGroups><Groups><Group><caption>Bühne</caption><Categories><Category><Caption>Podeste</Caption>
                        <Subcategories><Subcategory><Caption>2x1</Caption><Items><Item><Caption>Podest</Caption><Quantity>24</Quantity></Item></Items></Subcategory></Subcategories>
                    </Category></Categories></Group></Groups>
                    <ACLsTasks><%= Acl(1) %></ACLsTasks><Tasks><Task><Caption>Kabel verlegen</Caption><ToDoDate>2020-01-02T00:00:00</ToDoDate></Task></Tasks>
                    <ACLsJobAppointments><%= Acl(1) %></ACLsJobAppointments><JobAppointments><JobAppointment><Caption>Abnahme</Caption>
                        <StartDate>2020-01-03T10:00:00</StartDate><EndDate>2020-01-03T11:00:00</EndDate></JobAppointment></JobAppointments>
                </Job></Jobs>
                <Attachments>
                    <Attachment><ACLs><%= Acl(1, 2) %></ACLs><Filename>Plan A.txt</Filename></Attachment>
                    <Attachment><ACLs><%= Acl(1) %></ACLs><Filename>Geheim.txt</Filename></Attachment>
                    <Attachment><ACLs><%= Acl(1) %></ACLs><Filename>../501/Fremd.txt</Filename></Attachment>
                </Attachments>
            </Project>)
        Write("Projects/500/Plan A.txt", "Plan der Halle")
        Write("Projects/500/Geheim.txt", "nur Anna")
        ' Project 501 is visible to address 1 alone, so address 2 gets the error text for it.
        Write("Projects/501,IdProject=6.xml", <Project><ACLs><%= Acl(1) %></ACLs><Number>501</Number><Caption>Messe</Caption></Project>)
        Write("Projects/501/Fremd.txt", "aus Projekt 501")
    End Sub

    ''' <summary>A browser-like client (cookies, redirects) logged in through the URL.</summary>
    Public Function Client(Optional ByVal user As String = Nothing, Optional ByVal password As String = Nothing) As Browser
        ' Logging in through the query string leaves the session cookie in the Browser's
        ' container; without a user the client stays logged out.
        Dim b As New Browser(BaseUrl)
        If user IsNot Nothing Then b.Get("/Default.aspx?LoginUsername=" & user & "&LoginPassword=" & password)
        Return b
    End Function

    ''' <summary>
    ''' The host is stopped before the folder it serves is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Stop()
        Directory.Delete(Site, True)
    End Sub
End Class

''' <summary>
''' Wraps one HttpClient whose own cookie container holds the session, so each Browser acts as a
''' separate user; Url keeps the address of the last response, after redirects.
''' </summary>
Public Class Browser
    Public ReadOnly Http As HttpClient
    Public Url As String

    Public Sub New(ByVal baseUrl As String)
        ' HttpClientHandler follows redirects by default, which the tests rely on when checking
        ' where a login or logout lands.
        Http = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(baseUrl)}
    End Sub

    Public Function [Get](ByVal path As String) As String
        Return Send(New HttpRequestMessage(HttpMethod.Get, path))
    End Function

    ''' <summary>Posts the page's form back as the browser would: its hidden fields plus the given ones.</summary>
    Public Function Post(ByVal page As String, ByVal fields As Dictionary(Of String, String)) As String
        Dim form As New Dictionary(Of String, String)
        ' Only hidden inputs rendered with exactly this attribute order and quoting are picked up;
        ' their values are HTML-decoded because the page encodes them.
        For Each m As Match In Regex.Matches(page, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = Net.WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' Given fields override hidden ones of the same name.
        For Each f In fields
            form(f.Key) = f.Value
        Next
        ' The action is relative, so it is resolved against Url; Post therefore needs an earlier
        ' request on this Browser that set Url.
        Dim action As String = Net.WebUtility.HtmlDecode(Regex.Match(page, "<form method=""post"" action=""([^""]*)""").Groups(1).Value)
        Return Send(New HttpRequestMessage(HttpMethod.Post, New Uri(New Uri(Url), action)) With {.Content = New FormUrlEncodedContent(form)})
    End Function

    ''' <summary>
    ''' Sets __EVENTTARGET and __EVENTARGUMENT as the page's postback script would, turning a grid
    ''' page link or a web part verb into a form post.
    ''' </summary>
    Public Function PostBack(ByVal page As String, ByVal target As String, ByVal argument As String) As String
        Return Post(page, New Dictionary(Of String, String) From {{"__EVENTTARGET", target}, {"__EVENTARGUMENT", argument}})
    End Function

    Private Function Send(ByVal request As HttpRequestMessage) As String
        ' Blocks on the task; after redirects RequestMessage is the final request, so Url ends up
        ' at the page actually shown.
        Dim response As HttpResponseMessage = Http.SendAsync(request).Result
        Url = response.RequestMessage.RequestUri.ToString()
        Return response.Content.ReadAsStringAsync().Result
    End Function
End Class
