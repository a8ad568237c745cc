''' <summary>
''' Checks registry reads with and without fallbacks under a key that is new for each instance. Also
''' runs LogFile and LogEntry against a file in a new temporary folder, then reads the file back to
''' see what was written, what the level filtered out, and what Clean and Delete leave.
''' </summary>
Public Class RegistryUtilTests
    Private ReadOnly key As String = "SOFTWARE\IxneLia\Tests\" & Guid.NewGuid().ToString("N")

    <Fact>
    Public Sub SetsAndGetsWithDefaults()
        RegistryUtil.SetValue(key, "Name", "value")
        Assert.Equal("value", RegistryUtil.GetValue(key, "Name"))
        Assert.Equal("", RegistryUtil.GetValue(key, "Missing"))
        ' Read with LocalMachine access, both a key path that was never written and the value just
        ' stored as an empty string return the fallback.
        Assert.Equal("fallback", RegistryUtil.GetValue(key & "\none", "Name", "fallback", RegistryUtil.AccessType.LocalMachine))
        RegistryUtil.SetValue(key, "Empty", "")
        Assert.Equal("fallback", RegistryUtil.GetValue(key, "Empty", "fallback", RegistryUtil.AccessType.LocalMachine))
    End Sub
End Class

Public Class LogFileTests
    Private ReadOnly logPath As String = Path.Combine(Path.GetTempPath(), "log" & Guid.NewGuid().ToString("N"), "logfile.txt")
    Private ReadOnly log As LogFile

    Public Sub New()
        ' LogFile's constructor creates the folder from a Windows path.
        log = New LogFile(logPath.Replace("/", "\"))
        ' Setting path back to the Path.Combine result makes the log write to the same string that
        ' the test later reads.
        log.path = logPath
    End Sub

    <Fact>
    Public Sub WritesEssentialAlwaysAndVerboseOnlyInVerboseMode()
        Threading.Thread.CurrentThread.Name = If(Threading.Thread.CurrentThread.Name, "tester")
        log.logEvent("first", LogFile.LogLevel.Essential)
        log.logEvent("hidden", LogFile.LogLevel.Verbose)
        log.Level = LogFile.LogLevel.Verbose
        log.logEvent("shown", LogFile.LogLevel.Verbose)
        log.Level = LogFile.LogLevel.Essential
        Dim lines As String() = File.ReadAllLines(logPath)
        Assert.Matches("^\d\d/\d\d/\d{4} \d\d:\d\d:\d\d [AP]M \[" & Threading.Thread.CurrentThread.Name & "\] - first$", lines(0))
        Assert.EndsWith("LOG MODE CHANCED TO VERBOSE", lines(1))
        Assert.EndsWith("- shown", lines(2))
        Assert.EndsWith("LOG MODE CHANCED TO ESSENTIAL", lines(3))
        ' The Verbose message logged before the switch is dropped, and each Level change writes
        ' its own marker line.
        Assert.Equal(4, lines.Length)
    End Sub

    <Fact>
    Public Sub LogEntryAddsElapsedTimeAtItsLevel()
        Dim entry As New LogEntry(log, "import ")
        entry.Append("done")
        entry.Flush()
        ' At the entry's default level, Flush writes nothing and does not even create the file.
        Assert.False(File.Exists(logPath))
        entry.LogLevel = LogFile.LogLevel.Essential
        entry.Flush(" again")
        Assert.Matches("- import done again\[\d\d:\d\d:\d\d[.\d]*\]$", File.ReadAllText(logPath).TrimEnd())
    End Sub

    <Fact>
    Public Sub CleanKeepsTheTailAndDeleteRemovesTheFile()
        File.WriteAllText(logPath, "HEAD" & New String("x"c, 40000) & "TAIL")
        log.Clean()
        Dim kept As String = File.ReadAllText(logPath)
        ' Clean keeps only the last 30000 of the 40008 characters.
        Assert.Equal(30000, kept.Length)
        Assert.EndsWith("TAIL", kept)
        Assert.False(File.Exists(logPath & ".archive"))
        log.Delete()
        Assert.False(File.Exists(logPath))
    End Sub
End Class
