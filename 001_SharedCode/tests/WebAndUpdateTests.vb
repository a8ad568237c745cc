''' <summary>
''' Tests the update-agent and web helpers. UpdateAgentUtilTests checks version arithmetic,
''' registration and line-by-line list parsing without a server. WebTests starts a stub cluster
''' server on a free port for each test, with an updates folder listing two versions of App. Dispose
''' stops the server, so each test reads pages, headers and version lists over real HTTP.
''' </summary>
Public Class UpdateAgentUtilTests
    <Fact>
    Public Sub CalculateLongReadsMajorMinorAndTheWholeBuild()
        ' The parts combine as major×1000000 + minor×1000 + build, so 1, 2 and 345 give 1002345. A
        ' two-part version throws.
        Assert.Equal(1002345, UpdateAgentUtil.calculateLong("1.2.345"))
        Assert.True(UpdateAgentUtil.calculateLong("1.0.99") < UpdateAgentUtil.calculateLong("1.0.100"))
        Assert.ThrowsAny(Of Exception)(Function() UpdateAgentUtil.calculateLong("1.2"))
    End Sub

    <Fact>
    Public Sub PatchIsNeededOnlyWithinTheSameMajorVersion()
        ' A patch is needed only when the major part matches and the candidate is newer.
        Assert.True(UpdateAgentUtil.isPatchNeeded("2.1.9", "2.1.10"))
        Assert.False(UpdateAgentUtil.isPatchNeeded("2.1.9", "3.0.0"))
        Assert.False(UpdateAgentUtil.isPatchNeeded("2.1.9", "2.1.9"))
    End Sub

    <Fact>
    Public Sub RegistersVersionAndDirectory()
        UpdateAgentUtil.registerApplication("TestApp", "3.2.1")
        Assert.Equal("3.2.1", UpdateAgentUtil.getInstallationVersion("TestApp"))
        Assert.True(File.Exists(Path.Combine(UpdateAgentUtil.getInstallationDirectory("TestApp"), "SharedCode.dll")))
    End Sub

    <Fact>
    Public Sub ReadsOneLineAnItem()
        Dim listed As Byte() = Text.Encoding.ASCII.GetBytes("1.0.0" & vbCrLf & vbCrLf & "1.0.1")
        ' A blank line still becomes an item, so three lines give three items. Collection counts
        ' from 1, so items(3) is the last one.
        Dim items As Collection = UpdateAgentUtil.getCollection(New MemoryStream(listed))
        Assert.Equal(3, items.Count)
        Assert.Equal("1.0.1", items(3))
        Assert.Equal(New Object() {"1.0.0", "", "1.0.1"}, UpdateAgentUtil.getArrayList(New MemoryStream(listed)).ToArray())
    End Sub
End Class

''' <summary>
''' Against the stand-in cluster (stubs/TransServer), started for each test.
''' </summary>
Public Class WebTests
    Implements IDisposable

    Private ReadOnly server As TransServer.StubServer

    Public Sub New()
        Dim data As String = Path.Combine(Path.GetTempPath(), "web" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(data, "updates"))
        File.WriteAllText(Path.Combine(data, "updates", "App.txt"), "1.0.0" & vbLf & "1.2.0" & vbLf)
        server = TransServer.StubServer.StartOnFreePort(data)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
    End Sub

    <Fact>
    Public Sub ReadsAPageAndAHeader()
        Assert.Equal("1.0.0" & vbLf & "1.2.0" & vbLf, WebUtil.GetHTTPPage(server.ClusterURL & "cluster.jsp?appComponent=updateAgent&file=App.txt"))
        Assert.EndsWith("/transcription-1.2/hello", WebUtil.GetHTTPHeader(server.ClusterURL & "cluster.jsp?current.service=transcription-1.2", "service.url"))
        Assert.Null(WebUtil.GetHTTPHeader(server.ClusterURL & "cluster.jsp?current.service=none", "service.url"))
        Assert.Throws(Of Net.WebException)(Function() WebUtil.GetHTTPPage(server.ClusterURL & "missing"))
    End Sub

    <Fact>
    Public Sub ExtractsTheServerPart()
        ' The scheme, host and port are kept, and everything from the first path slash is dropped.
        ' Text with no slash comes back whole.
        Assert.Equal("http://host:8080", WebUtil.ExtractServerFromURL("http://host:8080/cluster/cluster.jsp"))
        Assert.Equal("host", WebUtil.ExtractServerFromURL("host"))
        Assert.Equal("localhost:8650", WebUtil.ExtractServerFromURL("localhost:8650/cluster/cluster.jsp"))
        Assert.Equal("localhost:8650", WebUtil.ExtractServerFromURL("localhost:8650/"))
    End Sub

    <Fact>
    Public Sub GetFileFromWebNeedsTheValidHeader()
        ' The served list is 12 bytes: two six-character lines, each ending in LF.
        Assert.Equal(12, FileUtil.GetFileFromWeb(server.ClusterURL & "cluster.jsp?appComponent=updateAgent&file=App.txt").Length)
        ' Each refused download must let its connection go, or the third waits for a free one.
        For attempt As Integer = 1 To 3
            Assert.Throws(Of Exception)(Function() FileUtil.GetFileFromWeb(server.ClusterURL & "cluster.jsp?appComponent=updateAgent&file=Other.txt", 5000))
        Next
    End Sub

    <Fact>
    Public Sub PatchIsAvailableOnlyForANewerListedVersion()
        ' 1.1.0 is older than the newest listed 1.2.0, so a patch is available; at 1.2.0 there is
        ' none.
        Assert.True(UpdateAgentUtil.isPatchAvailable("App", "1.1.0", server.ClusterURL))
        Assert.False(UpdateAgentUtil.isPatchAvailable("App", "1.2.0", server.ClusterURL))
    End Sub
End Class
