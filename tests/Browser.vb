' A signed-in user's browser session on the page as the test stack serves it (HOSTDISCOVERY_URL), and the test
' database (HOSTDISCOVERY_DB), reset to tests/data.sql for each test.
Public Class Browser
    Private Shared ReadOnly Url As String = Environment.GetEnvironmentVariable("HOSTDISCOVERY_URL") & "hosts/hostdiscovery.aspx"
    Private ReadOnly client As HttpClient
    Public Response As HttpResponseMessage
    Public Html As String

    Public Sub New(user As String)
        client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
        client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Basic", Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(user & ":" & user)))
        Read(client.GetAsync(Url).Result)
    End Sub

    Private Sub Read(response As HttpResponseMessage)
        Me.Response = response
        Html = response.Content.ReadAsStringAsync().Result
    End Sub

    ' Posts the form back as a browser does: its hidden fields, the event's target and argument, and the given fields.
    Public Sub PostBack(target As String, argument As String, ParamArray fields() As String)
        Dim form = Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Read(client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
    End Sub

    ' Clicks the link whose markup the pattern finds; {0} in it stands for the link's __doPostBack call.
    Public Sub Click(pattern As String)
        Dim link = Regex.Match(Html, String.Format(pattern, "__doPostBack\(&#39;([^&]+)&#39;,&#39;([^&]*)&#39;\)"))
        Assert.True(link.Success, pattern)
        PostBack(link.Groups(1).Value, link.Groups(2).Value)
    End Sub

    Public Function Rows() As Integer
        Return Regex.Matches(Html, "data-text=""Delete""").Count
    End Function

    Public Shared Function Sql(query As String) As String
        Dim sqlite = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("sqlite3", {Environment.GetEnvironmentVariable("HOSTDISCOVERY_DB"), query}) With {.RedirectStandardOutput = True})
        Dim output = sqlite.StandardOutput.ReadToEnd()
        sqlite.WaitForExit()
        Return output.Trim()
    End Function
End Class
