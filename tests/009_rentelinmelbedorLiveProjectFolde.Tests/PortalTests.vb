Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' IClassFixture gives all tests here one shared PortalFixture, so one site and one host; files a
''' test writes, such as project 50, the extra login or a saved layout, stay for the tests after it.
''' </summary>
Public Class PortalTests
    Implements IClassFixture(Of PortalFixture)

    Private ReadOnly Portal As PortalFixture
    ''' <summary>
    ''' The login control's field names carry the names of all its naming containers as a prefix.
    ''' </summary>
    Private Const LoginField As String = "ctl00$ContentPlaceHolder$WebPartZone1$wpPortalAuthentication1$ctlLogin$"

    Public Sub New(ByVal portal As PortalFixture)
        Me.Portal = portal
    End Sub

    <Fact>
    Public Sub LoginFormLeadsToOverview()
        Dim b As Browser = Portal.Client()
        Dim page As String = b.Get("/Default.aspx")
        ' Hidden fields come from the fetched page; the button's name and value tell the server
        ' which button was pressed.
        page = b.Post(page, New Dictionary(Of String, String) From {
            {LoginField & "UserName", "anna@test"}, {LoginField & "Password", "pw1"}, {LoginField & "LoginButton", "Log In"}})
        ' The login redirect has been followed, so Url is the overview.
        Assert.EndsWith("/MyOverview.aspx", b.Url)
        Assert.Contains("Willkommen anna@test", page)
    End Sub

    <Fact>
    Public Sub UrlLoginLeadsToOverviewAndWrongPasswordStays()
        Dim b As Browser = Portal.Client()
        ' A wrong password leaves the user on Default.aspx with the login form shown again.
        Dim page As String = b.Get("/Default.aspx?LoginUsername=anna@test&LoginPassword=falsch")
        Assert.Contains("/Default.aspx", b.Url)
        Assert.Contains(LoginField & "UserName", page)
        b.Get("/Default.aspx?LoginUsername=anna@test&LoginPassword=pw1")
        Assert.EndsWith("/MyOverview.aspx", b.Url)
    End Sub

    <Fact>
    Public Sub LogoutEndsTheSession()
        Dim b As Browser = Portal.Client("bert@test", "pw2")
        Assert.Contains("Willkommen bert@test", b.Get("/MyOverview.aspx"))
        ' After logout the overview sends the client back to Default.aspx, which shows the session
        ' is gone.
        b.Get("/MyOverview.aspx?action=logout")
        Assert.EndsWith("/Default.aspx", b.Url)
        Dim page As String = b.Get("/MyOverview.aspx")
        Assert.EndsWith("/Default.aspx", b.Url)
        Assert.DoesNotContain("Willkommen", page)
    End Sub

    <Fact>
    Public Sub OverviewShowsSixPartsWithStateColoursAndPages()
        Dim b As Browser = Portal.Client("anna@test", "pw1")
        Dim page As String = b.Get("/MyOverview.aspx")
        For Each title As String In {"Meine Projekte", "Meine Jobs", "Meine laufenden Projekte", "Meine laufenden Jobs", "Meine Aufgaben", "Geplant als Ressource"}
            Assert.Contains(title, page)
        Next
        Assert.Contains("#0000FF repeat-x", page) ' ProjectState.2
        Assert.Contains("#FD0000 repeat-x", page) ' JobState.3 = -65536 * 3
        ' Twelve jobs at ten per page: Job 10 ends the first page and Job 11 opens the second.
        Assert.Contains("Job 10", page)
        Assert.DoesNotContain("Job 11", page)
        ' Page$2 is the argument a grid paging link posts.
        page = b.PostBack(page, "ctl00$ContentPlaceHolder$WebPartZone1$wpMyJobs1$GridView1", "Page$2")
        Assert.Contains("Job 11", page)
        ' The brackets match only a cell whose whole text is Job 3, which belongs to page one.
        Assert.DoesNotContain(">Job 3<", page)
    End Sub

    <Fact>
    Public Sub NewMarkersShowEntriesChangedSinceTheLastLogin()
        Dim page As String = Portal.Client("anna@test", "pw1").Get("/MyOverview.aspx")
        ' Job 1's LastUpdateDate lies far ahead of any login, so only it gets the marker.
        Assert.Contains("Job 1 <img src=""/Images/new.jpg"" />", page)
        Assert.DoesNotContain("Job 2 <img", page)
    End Sub

    <Fact>
    Public Sub ProjectPageShowsSevenPartsFilteredByAcl()
        ' Stromplan is a task of the login's own list, not of project 500, so it must not show on
        ' the project page.
        Dim page As String = Portal.Client("anna@test", "pw1").Get("/Project.aspx?project=500")
        Assert.Contains("Projekt 500 - Halle", page)
        For Each text As String In {"Jobs", "Ressourcen", "Projekt", "Aufgaben", "Material", "Termine", "Dokumente", "Karl", "Podest", "Abnahme", "Anfahrt", "Geheim.txt", "Kabel verlegen"}
            Assert.Contains(text, page)
        Next
        Assert.DoesNotContain("Stromplan", page)
        ' Address 2 may view the project and Plan A.txt but none of the parts limited to address
        ' 1.
        page = Portal.Client("bert@test", "pw2").Get("/Project.aspx?project=500")
        Assert.Contains("Plan A.txt", page)
        For Each text As String In {"Geheim.txt", "Karl", "Podest", "Abnahme", "Anfahrt", "J-01", "Kabel verlegen"}
            Assert.DoesNotContain(text, page)
        Next
    End Sub

    <Fact>
    Public Sub ProjectNumberPrefixOpensItsOwnFileWithBarsOnTheirDays()
        ' Saving a changed copy as project 50 checks that asking for 50 opens that file and not
        ' project 500, whose number starts with 50.
        Dim project As XElement = XElement.Load(Path.Combine(Portal.Site, "App_Data/Projects/500,IdProject=5.xml"))
        project.Element("Number").Value = "50"
        project.Element("Caption").Value = "Zelt"
        Dim job As XElement = project.Element("Jobs").Element("Job")
        job.Descendants("ResourceFunction").First().Value = "Ton\Licht"
        ' The copy J-02 starts two days before J-01 and ends later, so the chart begins two days
        ' earlier, and J-01's three days from start to end inclusive give its colspan of 3.
        Dim longer As New XElement(job)
        longer.Element("Number").Value = "J-02"
        longer.Element("StartDate").Value = "2019-12-30T00:00:00"
        longer.Element("EndDate").Value = "2020-01-05T00:00:00"
        job.AddAfterSelf(longer)
        Portal.Write("Projects/50,IdProject=9.xml", project)
        Dim page As String = Portal.Client("anna@test", "pw1").Get("/Project.aspx?project=50")
        Assert.Contains("Projekt 50 - Zelt", page)
        ' J-01 starts on the chart's third day, so two blank day columns come before its bar.
        Assert.Contains("\u003ctd colspan=\""2\""\u003e\u003c\/td\u003e\u003ctd colspan=\""3\""", page)
        ' The page's chart data is JSON-escaped, so the single backslash in the resource function
        ' appears as two.
        Assert.Contains("Ton\\Licht", page)
    End Sub

    <Fact>
    Public Sub RunningPartsKeepEntriesEndingLaterToday()
        ' Login 2's file is copied as address 4 under a new name; the password stays that of login
        ' 2, which the client below uses.
        Dim login As XElement = XElement.Load(Path.Combine(Portal.Site, "App_Data/Logins/bert@test,IdAddress=2.xml"))
        login.Element("Address").Element("IdAddress").Value = "4"
        login.Element("Address").Element("Loginname").Value = "dora@test"
        For Each ends As XElement In login.Element("MyProjects").Descendants("EndDate").Concat(login.Element("MyJobs").Descendants("EndDate"))
            ' The sortable "s" format gives the last second of today, so each project and job ends
            ' later today.
            ends.Value = Today.AddDays(1).AddSeconds(-1).ToString("s")
        Next
        Portal.Write("Logins/dora@test,IdAddress=4.xml", login)
        Dim running As String = Portal.Client("dora@test", "pw2").Get("/MyOverview.aspx")
        ' Cutting at the running projects grid keeps the matches to that part and those after it.
        running = running.Substring(running.IndexOf("wpMyRunningProjects1_GridView1"))
        Assert.Contains(">Halle ", running)
        Assert.Contains(">Job 1 ", running)
    End Sub

    <Fact>
    Public Sub ProjectWithoutViewRightShowsTheError()
        Dim b As Browser = Portal.Client("bert@test", "pw2")
        ' No view right and an unknown project give the same plain error text.
        Assert.Equal("An Error occured reading project data." & vbCrLf, b.Get("/Project.aspx?project=501"))
        Assert.Equal("An Error occured reading project data." & vbCrLf, b.Get("/Project.aspx?project=999"))
    End Sub

    <Fact>
    Public Sub DownloadsAttachmentsByLinkAndFriendlyUrl()
        Dim b As Browser = Portal.Client("anna@test", "pw1")
        Dim page As String = b.Get("/Project.aspx?project=500")
        ' The href HTML-encodes its &, so the link is decoded before it is requested.
        Dim link As String = Net.WebUtility.HtmlDecode(Regex.Match(page, "href=""([^""]*file=Plan[^""]*)""").Groups(1).Value)
        Assert.Equal("Plan der Halle", b.Get(link))
        Assert.Equal("nur Anna", b.Get("/project/500/Geheim.txt"))
    End Sub

    <Fact>
    Public Sub DownloadIsRefusedOutsideTheFolderOrWithoutAcl()
        Dim anna As Browser = Portal.Client("anna@test", "pw1")
        ' The escaped ../ reaches for project 501's file through project 500; its text must not
        ' come back.
        Assert.DoesNotContain("aus Projekt 501", anna.Get("/Project.aspx?project=500&file=" & Uri.EscapeDataString("../501/Fremd.txt")))
        ' A missing file gives the project page instead.
        Assert.Contains("Projekt 500 - Halle", anna.Get("/Project.aspx?project=500&file=Fehlt.txt"))
        Dim bert As Browser = Portal.Client("bert@test", "pw2")
        ' Address 2 has no ACL on Geheim.txt.
        Assert.DoesNotContain("nur Anna", bert.Get("/project/500/Geheim.txt"))
    End Sub

    <Fact>
    Public Sub CustomizeModeKeepsTheUsersLayout()
        Dim b As Browser = Portal.Client("carl@test", "pw3")
        ' The postbacks that follow close wpMyJobs1 in zone 1 and move wpMyRunningProjects1 down
        ' in zone 2.
        Dim page As String = b.Get("/MyOverview.aspx?view=2")
        page = b.PostBack(page, "ctl00$ContentPlaceHolder$WebPartZone1", "close:wpMyJobs1")
        page = b.PostBack(page, "ctl00$ContentPlaceHolder$WebPartZone2", "down:wpMyRunningProjects1")
        ' The layout is saved to a personalization file named after the login.
        Assert.True(File.Exists(Path.Combine(Portal.Site, "App_Data/Personalization_Data/Personalization_carl@test,IdAddress=3.xml")))
        ' A new client, thus a new session, still gets the saved layout: no jobs part, and running
        ' jobs above running projects.
        page = Portal.Client("carl@test", "pw3").Get("/MyOverview.aspx")
        Assert.DoesNotContain("Meine Jobs", page)
        Assert.True(page.IndexOf("Meine laufenden Jobs") < page.IndexOf("Meine laufenden Projekte"))
        page = b.Get("/MyOverview.aspx?view=2")
        ' Adding wpMyJobs1 from the catalog into zone 1 brings its part back.
        b.PostBack(page, "ctl00$ContentPlaceHolder$CatalogZone1", "add:ctl00$ContentPlaceHolder$WebPartZone1/wpMyJobs1")
        Assert.Contains("Meine Jobs", b.Get("/MyOverview.aspx"))
    End Sub
End Class
