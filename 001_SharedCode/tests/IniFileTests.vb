''' <summary>
''' Writes keys into two sections of an IniFile in a new temporary folder and reads them back.
''' </summary>
Public Class IniFileTests
    <Fact>
    Public Sub RoundTripThroughTwoSections()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ini" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' Callers build paths with backslashes, as Handlers does with "config\<name>.ini".
        Dim ini As New IniFile(folder & "\program.ini")
        ' setIniParameter returns True even though neither the file nor the section exists yet.
        Assert.True(ini.setIniParameter("Cluster", "TransClusterURL", "http://localhost/a"))
        ini.writeIniParameter("Handlers", "HandlerList", "one,two")
        ini.writeIniParameter("Cluster", "Other", "x")
        Assert.Equal("http://localhost/a", ini.getIniParameter("Cluster", "TransClusterURL"))
        Assert.Equal("one,two", ini.getIniParameter("Handlers", "HandlerList"))
        Assert.Null(ini.getIniParameter("Handlers", "Missing"))
        ' Setting a key to Nothing removes only that key. Reads then return Nothing for it, while
        ' another key in the same section keeps its value.
        Assert.True(ini.setIniParameter("Cluster", "TransClusterURL", Nothing))
        Assert.Null(ini.getIniParameter("Cluster", "TransClusterURL"))
        Assert.Equal("x", ini.getIniParameter("Cluster", "Other"))
    End Sub
End Class

Public Class NativeStandInTests
    <Fact>
    Public Sub SaveMemoryHandsBackFreeMemory()
        Assert.NotEqual(0, Misc.SaveMemory())
    End Sub

    <Fact>
    Public Sub IconsComeInTheAskedSize()
        Assert.Equal(16, ExtractIcon.GetIcon("report.txt").Width)
        Assert.Equal(32, ExtractIcon.GetIcon("report.txt", ExtractIcon.IconType.LargeIcon).Height)
        Assert.Equal(16, ExtractIcon.ShellIcon(3).Width)
        Assert.Equal(32, ExtractIcon.ShellIcon(3, True).Width)
    End Sub
End Class
