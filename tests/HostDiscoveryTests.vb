<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The jobs of the Host Discovery Jobs page, through the page as it is served. In tests/data.sql admin holds the
' Host Permissions feature and permissions on jobs 1 and 2, not on job 3; guest holds nothing.
Public Class HostDiscoveryTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so data.sql is replayed before every one; the
    ''' assembly attribute keeps the tests serial because they all share one database file.
    ''' </summary>
    Public Sub New()
        Browser.Sql(IO.File.ReadAllText(IO.Path.Combine(AppContext.BaseDirectory, "data.sql")))
    End Sub

    <Fact>
    Public Sub ListShowsTheJobsAndMarksThoseWithoutPermission()
        Dim page As New Browser("admin")
        ' Job 2 (Linux Hosts) must show its cells in this order, with a progress image before
        ' 00:00:40 and, at the end, a yes.png image followed by a no.png image.
        Assert.Matches(">Linux Hosts</a>\s*</td><td>Hosts in DNS</td><td[^>]*>Active Directory</td><td[^>]*>Branch Office</td><td>03:00</td><td>Weekly</td><td[^>]*><img [^>]*src=""../images/progress.gif""[^\n]*\n[^\n]*00:00:40</td><td[^>]*><img [^>]*src=""/images/yes.png""[^\n]*\n[^\n]*src=""/images/no.png""", page.Html)
        Assert.Matches("href=""javascript:__doPostBack\([^)]*\)"">Windows Servers</a>\s*</td>", page.Html)
        Assert.Matches("<a id=""[^""]*"" class=""aspNetDisabled stLink_Disabled"" style=""cursor:default;color:gray;"">Workstations</a>\s*<img id=""[^""]*PermissionsImage", page.Html)
        ' Menu item values begin with the job ID and ¿, so this asserts that no menu item of job 3
        ' has a click handler.
        Assert.DoesNotMatch("data-value=""3¿[^""]*"" onclick", page.Html)
    End Sub

    <Fact>
    Public Sub DeleteRemovesThatJobOnly()
        Dim page As New Browser("admin")
        page.Click("data-text=""Delete"" data-value=""1¿[^>]*{0}")
        Assert.Equal("2" & vbLf & "3", Browser.Sql("SELECT DiscoveryJobID FROM HostDiscoveryJobs ORDER BY 1"))
        Assert.DoesNotContain("Windows Servers", page.Html)
    End Sub

    <Fact>
    Public Sub RunDiscoveryJobNowMarksThatJobOnly()
        Dim page As New Browser("admin")
        page.Click("data-text=""Run Discovery Job Now"" data-value=""2¿[^>]*{0}")
        ' sqlite3 prints one row per line with columns joined by |, so job 2 is the only job that
        ' may read RunNow 1.
        Assert.Equal("1|0" & vbLf & "2|1" & vbLf & "3|0", Browser.Sql("SELECT DiscoveryJobID, RunNow FROM HostDiscoveryJobs ORDER BY 1"))
    End Sub

    <Fact>
    Public Sub ToggleStatusFlipsThatJobOnly()
        Dim page As New Browser("admin")
        page.Click("data-text=""Toggle Status - Enabled or Disabled"" data-value=""2¿[^>]*{0}")
        ' Only job 2 is clicked, yet all three jobs must end up enabled, and no no.png image may
        ' remain on the page.
        Assert.Equal("1|1" & vbLf & "2|1" & vbLf & "3|1", Browser.Sql("SELECT DiscoveryJobID, Enabled FROM HostDiscoveryJobs ORDER BY 1"))
        Assert.DoesNotContain("/images/no.png", page.Html)
    End Sub

    <Theory>
    <InlineData("data-text=""View Permissions"" data-value=""2¿[^>]*{0}", "discoverypermissions.aspx?DiscoveryJobID=2&JobName=Linux+Hosts")>
    <InlineData("data-text=""View Discovery Job History"" data-value=""2¿[^>]*{0}", "/passwords/discovery/viewhistory.aspx?DiscoveryJobID=2&JobName=Linux+Hosts&JobType=Hosts")>
    <InlineData("{0}"">Linux Hosts</a>", "edithostjob.aspx?DiscoveryJobID=2")>
    <InlineData("{0}"">Add Discovery Job</a>", "addhostjob.aspx")>
    <InlineData("{0}"">Return to Hosts Home</a>", "default.aspx")>
    Public Sub LinksRedirectToTheirPages(link As String, location As String)
        Dim page As New Browser("admin")
        page.Click(link)
        ' Browser does not follow redirects, so the 302 and its Location header are checked as the
        ' server sent them.
        Assert.Equal(HttpStatusCode.Found, page.Response.StatusCode)
        Assert.EndsWith(location, page.Response.Headers.Location.ToString())
    End Sub

    ' Another session of the same user has saved 20 before the grid layout action is picked.
    <Theory>
    <InlineData("10", 10)>
    <InlineData("0", 25)>
    <InlineData("Save", 25)>
    Public Sub GridLayoutActionSetsThePageSizeOfLaterSessions(value As String, rows As Integer)
        ' The recursive query adds jobs 4 to 25, which gives 25 jobs; the saved 30 under an empty
        ' screen resolution lets the first page show all of them. Picking "10" shows 10 rows, "0"
        ' turns paging off, and "Save" keeps 25 rows, not the 20 that the other session wrote.
        Browser.Sql("WITH RECURSIVE n(i) AS (SELECT 4 UNION ALL SELECT i + 1 FROM n WHERE i < 25) INSERT INTO HostDiscoveryJobs (DiscoveryJobID, JobName) SELECT i, 'Job ' || i FROM n; INSERT INTO GridSettings VALUES ('admin', 'HostsDiscoveryJobs', '', '30')")
        Dim page As New Browser("admin")
        Browser.Sql("UPDATE GridSettings SET Value = '20'")
        page.PostBack("GridActionsComboBox", "", "GridActionsComboBox", value)
        Assert.Equal(rows, page.Rows())
        Assert.Equal(rows, New Browser("admin").Rows())
    End Sub

    <Fact>
    Public Sub TimerTickShowsChangesToTheJobs()
        Dim page As New Browser("admin")
        Browser.Sql("INSERT INTO HostDiscoveryJobs (DiscoveryJobID, JobName) VALUES (4, 'Mail Servers')")
        ' Timer1's postback must re-read the jobs, so the row inserted after the page loaded has
        ' to appear.
        page.PostBack("Timer1", "")
        Assert.Contains(">Mail Servers</a>", page.Html)
    End Sub

    <Fact>
    Public Sub AddDiscoveryJobIsDisabledWithoutTheHostPermissionsFeature()
        Dim page As New Browser("guest")
        Assert.Contains("<a id=""AddButton"" title=""You can not been given access to this feature."" class=""aspNetDisabled stLink_Disabled"">", page.Html)
    End Sub

End Class
